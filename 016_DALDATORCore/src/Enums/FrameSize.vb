Namespace Enums
Public Enum FrameSize

    ''' <summary>
    ''' f320x240 is 0. The values follow position, not pixel dimensions.
    ''' </summary>
    f320x240
    f640x240
    f640x480
    f720x240
    f720x480


    'cFrameSize._320x240 => Good True
    'is used for Thermo-camera
    'cFrameSize._640x240 => Good True
    'cFrameSize._640x480 => Good True
    'cFrameSize._720x240 => This frame-size is used by ARGUS-System for Pyrometer and Verification frame
End Enum
End Namespace
