Namespace Enums
Public Enum DrawSelectionMode
    ''' <summary>
    ''' None is 0, the value of an unset mode.
    ''' </summary>
    None
    NetSelection
    Move
    [Size]
    Copy
End Enum
End Namespace
