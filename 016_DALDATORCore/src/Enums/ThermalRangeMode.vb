Namespace Enums
''' <summary>
''' Range mode of a thermal imaging control.
''' </summary>
Public Enum ThermalRangeMode
    None = 0
End Enum
End Namespace
