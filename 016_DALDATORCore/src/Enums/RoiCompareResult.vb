Namespace Enums
''' <summary>
''' Result of comparing a ROI with a temperature or another ROI.
''' </summary>
Public Enum RoiCompareResult
    None = 0
End Enum
End Namespace
