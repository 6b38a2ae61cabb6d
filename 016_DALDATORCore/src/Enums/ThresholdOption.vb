Namespace Enums
''' <summary>
''' Threshold option of a thermal frame.
''' </summary>
Public Enum ThresholdOption
    None = 0
End Enum
End Namespace
