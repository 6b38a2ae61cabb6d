Namespace Enums
''' <summary>
''' The draw area's active tool compared against the paint-control cursor: a tool above it
''' (a drawing tool) freezes the zoom.
''' </summary>
Public Enum ActiveTool
    PaintControlCursor = 0
End Enum
End Namespace
