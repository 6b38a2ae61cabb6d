Namespace Enums
''' <summary>
''' Flag word an .i12 file keeps in device 2's address field: 0 for none, negative codes for what the second channel holds.
''' </summary>
Public Enum i12Channel2Flag
    None = 0
    [Off] = 0
    ccAVR = -1
    ccSLU = -2
    ccPI6000 = -3
    PI6000 = -3
    PI6000_ABY = -3
    RT = -4
    GT = -5
    FF = -6
    ReflectoMeter = -7
    SignalIntensity = -8
    Tint = -9
End Enum
End Namespace
