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
    ''' <summary>
    ''' Names the comment viewer reads for the types the draw area raises: an object created,
    ''' resized (edited) or deleted.
    ''' </summary>
    Create = Created
    [Edit] = Resized
    Remove = Deleted
    EditMoveSelectionToFront = 20
    EditMoveSelectionToBack
    EditShowPropertie
    EditCopy
End Enum
End Namespace
