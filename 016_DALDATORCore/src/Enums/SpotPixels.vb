Namespace Enums
''' <summary>
''' Pixels of a spot drawn on a frame buffer.
''' </summary>
Public Enum SpotPixels
    None = 0
End Enum
End Namespace
