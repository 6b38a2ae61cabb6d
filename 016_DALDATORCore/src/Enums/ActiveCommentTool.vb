Namespace Enums
''' <summary>
''' The active comment tool compared against unknown (no tool): a tool above it, the pointer of
''' Edit on included, is a comment tool.
''' </summary>
Public Enum ActiveCommentTool
    unknown = DrawToolType.None
End Enum
End Namespace
