Namespace Enums
''' <summary>
''' Resullt Of The Files Requested From FileRequest
''' </summary>
''' <remarks></remarks>
Public Enum FileRequestResult

    ''' <summary>
    ''' File(s) selected
    ''' </summary>
    ''' <remarks></remarks>
    Ok = -1
    ''' <summary>
    ''' Requested aborted due by User
    ''' </summary>
    ''' <remarks>Indicates that the Choose was aborted</remarks>
    UserCanceled = 0
End Enum
End Namespace
