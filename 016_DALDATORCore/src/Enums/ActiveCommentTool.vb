Namespace Enums
''' <summary>
''' The active comment tool compared against unknown: a tool above it is a comment tool.
''' </summary>
Public Enum ActiveCommentTool
    unknown = 0
End Enum
End Namespace
