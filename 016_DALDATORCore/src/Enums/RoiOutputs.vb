Namespace Enums
''' <summary>
''' Temperature source of a ROI.
''' </summary>
Public Enum RoiOutputs
    None = 0
End Enum
End Namespace
