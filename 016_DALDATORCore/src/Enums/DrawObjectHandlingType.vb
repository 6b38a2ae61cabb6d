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
    Create
    [Edit]
    Remove
    EditMoveSelectionToFront
    EditMoveSelectionToBack
    EditShowPropertie
    EditCopy
End Enum
End Namespace
