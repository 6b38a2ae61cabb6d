' Two sources for a switch point: Temp is 0 and Tint is 1.
Namespace Enums
Public Enum SwitchPointSource
    Temp
    Tint
End Enum
End Namespace
