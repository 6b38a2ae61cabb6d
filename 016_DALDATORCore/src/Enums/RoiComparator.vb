Namespace Enums
''' <summary>
''' Comparator of a ROI hysteresis.
''' </summary>
Public Enum RoiComparator
    None = 0
End Enum
End Namespace
