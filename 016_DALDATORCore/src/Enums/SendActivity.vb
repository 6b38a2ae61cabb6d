Namespace Enums
''' <summary>
''' What a port is doing: nothing, reading or writing.
''' </summary>
Public Enum SendActivity
    None = 0
    Read
    Write
End Enum
End Namespace
