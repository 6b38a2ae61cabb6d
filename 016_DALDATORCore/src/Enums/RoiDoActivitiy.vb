Namespace Enums
''' <summary>
''' Activity of a ROI digital output.
''' </summary>
Public Enum RoiDoActivitiy
    None = 0
End Enum
End Namespace
