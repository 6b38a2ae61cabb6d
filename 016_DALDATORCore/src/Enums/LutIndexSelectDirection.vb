Namespace Enums
''' <summary>
''' Indicates if the Increment order goes up to the bottom or vice-versa
''' </summary>
''' <remarks></remarks>
Public Enum LutIndexSelectDirection
    None 'if the program uses none index selection -need to be use for T400, cause in this dll, and firmware no indexes where used, but the stream is based on index programmings
    ''' <summary>
    ''' UpDown is 1 and DownUp is 2. None stays 0.
    ''' </summary>
    UpDown
    DownUp
End Enum
End Namespace
