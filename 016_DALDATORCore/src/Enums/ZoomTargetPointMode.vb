Namespace Enums
''' <summary>
''' Target point of a frame zoom.
''' </summary>
Public Enum ZoomTargetPointMode
    None = 0
End Enum
End Namespace
