' Each task is a distinct power of two, so tasks combine with Or, for example Discover Or Gui
' gives 66, and None is 0.
Namespace Enums
Public Enum SdkLogTask
    None = 0
    Misc = 1
    Discover = 2
    PortWriteLine = 4
    PortReadBurst = 8
    ParamMaskSetState = 16
    adc600Test = 32
    Gui = 64
End Enum
End Namespace
