Namespace Enums
''' <summary>
''' Label source of a ROI.
''' </summary>
Public Enum RoiLabelSource
    None = 0
End Enum
End Namespace
