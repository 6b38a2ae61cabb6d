Namespace Enums
''' <summary>
''' Output calculation mode of a ROI.
''' </summary>
Public Enum RoiOutputCalMode
    None = 0
End Enum
End Namespace
