Namespace Enums
Public Enum MaskMode
    None
    ''' <summary>
    ''' Represents a Mask which Borders are drawed with specific Color
    ''' </summary>
    ''' <remarks></remarks>
    Frame
    ''' <summary>
    ''' Filled is 2. None is 0, so an unset mask has no mode.
    ''' </summary>
    Filled
End Enum
End Namespace
