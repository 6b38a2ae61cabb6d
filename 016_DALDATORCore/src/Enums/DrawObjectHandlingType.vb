Namespace Enums
''' <summary>
''' Describes the Current State of Handle.
''' </summary>
''' <remarks></remarks>
Public Enum DrawObjectHandlingType
    ''' <summary>
    ''' Created is 0, and later members are numbered by position.
    ''' </summary>
    Created
    Move
    Moved
    Resize
    Resized
    Copy
    Paste
    Deleted
    DoubleClick
    Paint
    Load
    Save
    [Select]
    Unselect
    MoveToFront
    MoveToBack
    Proprties
End Enum
End Namespace
