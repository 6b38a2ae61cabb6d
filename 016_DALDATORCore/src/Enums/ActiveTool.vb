Namespace Enums
''' <summary>
''' The draw area's active tool compared against the paint-control cursor (no tool): a tool above
''' it (the pointer of Edit on or a drawing tool) freezes the zoom.
''' </summary>
Public Enum ActiveTool
    PaintControlCursor = DrawToolType.None
End Enum
End Namespace
