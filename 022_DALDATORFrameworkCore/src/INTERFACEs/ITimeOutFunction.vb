' Timeout operations: set a timeout or pass one to Start, test whether it was exceeded, mark it
' ignored, and report progress against a given timeout.
Namespace INTERFACEs

    Public Interface ITimeOutFunction

        Sub SetTimeOut(ByVal vTimeOut As Integer)
        Function Start() As Object
        Function Start(ByVal vTimeOut As Integer) As Object
        ''' <summary>
        ''' vIgnore is ByRef, so the implementation can write the ignore decision back into the
        ''' caller's variable; Exceed and Progress use the same pattern.
        ''' </summary>
        Function Start(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Object
        Function Exceed(ByRef vIgnore As Boolean) As Boolean
        Sub Ignore()
        Function TimeOutExceeded() As Boolean
        Function Progress(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Boolean

    End Interface

End Namespace
