Namespace Enums
''' <summary>
''' Scaling relation of a ROI listing.
''' </summary>
Public Enum RoiScalingDispalyRelation
    None = 0
End Enum
End Namespace
