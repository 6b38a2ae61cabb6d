Namespace Enums
''' <summary>
''' Compare type of a ROI digital output.
''' </summary>
Public Enum RoiCompareType
    None = 0
End Enum
End Namespace
