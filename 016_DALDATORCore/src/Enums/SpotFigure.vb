Namespace Enums
''' <summary>
''' Shape of a spot.
''' </summary>
Public Enum SpotFigure
    Rect
End Enum
End Namespace
