Namespace Enums
''' <summary>
''' Indicates how the user want to read data
''' </summary>
''' <remarks></remarks>
Public Enum OsiOpenMode
    ''' <summary>
    ''' None is 0, so an unset mode selects no source.
    ''' </summary>
    None
    Online
    Offline
    Demo
    History
End Enum
End Namespace
