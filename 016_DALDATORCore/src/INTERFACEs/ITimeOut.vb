' Timeout contract split into calls, state and events, with ITimeOut combining them and wrapping
' another ITimeOut through SetTimeOutImpl and TimeOutImpl. A timeout is configured by SetTimeOut
' or a Start overload, is reported through IsRunning, and is checked by Exceed, TimeOutExceeded or
' Progress. Ignore and the ByRef vIgnore arguments let a caller waive an exceeded timeout. Four
' events, each carrying TimeOutEventArgs, cover the begin, exceeding, exceeded and ignored stages.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    Public Interface ITimeOut
        Inherits ITimeOutFunction, ITimeOutProperty, ITimeOutEvents, IDisposable

        Sub SetTimeOutImpl(ByVal vTimeOutImpl As ITimeOut)
        ReadOnly Property TimeOutImpl() As ITimeOut

    End Interface

    Public Interface ITimeOutFunction

        Sub SetTimeOut(ByVal vTimeOut As Integer)

        Function Start() As Object
        Function Start(ByVal vTimeOut As Integer) As Object
        ''' <summary>
        ''' vIgnore is ByRef, so the implementation can change it and the caller sees the new value
        ''' after the call; the same holds for Exceed and Progress.
        ''' </summary>
        Function Start(ByVal vTimeOut As Integer, _
                        ByRef vIgnore As Boolean) As Object

        ''' <summary>
        ''' Wenn vIgnore True ist, dann wird Exceed explizit ignoriert. Entweder Exceedingevent
        ''' wird unterdrückt oder vom Exceedevent wird auch True zurückgegeben
        ''' </summary>
        Function Exceed(ByRef vIgnore As Boolean) As Boolean

        Sub Ignore()

        Function TimeOutExceeded() As Boolean

        Function Progress(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Boolean

    End Interface

    Public Interface ITimeOutProperty

        ReadOnly Property TimeOut() As Integer
        ReadOnly Property IsRunning() As Boolean

        ReadOnly Property Maximum() As Integer


        ReadOnly Property value() As Integer

    End Interface

    Public Interface ITimeOutEvents

        Event _ETimeOutExceedBegin( _
            ByVal sender As Object, _
            ByVal e As TimeOutEventArgs _
        )
        Sub OnTimeOutExceedBegin(ByVal e As TimeOutEventArgs)

        Event _ETimeOutExceeding( _
            ByVal sender As Object, _
            ByVal e As TimeOutEventArgs _
        )
        Sub OnTimeOutExceeding(ByVal e As TimeOutEventArgs)

        Event _ETimeOutExceeded( _
            ByVal sender As Object, _
            ByVal e As TimeOutEventArgs _
        )

        Sub OnTimeOutExceeded( _
            ByVal e As TimeOutEventArgs _
        )


        Event _ETimeOutIgnored( _
            ByVal sender As Object, _
            ByVal e As TimeOutEventArgs _
        )
        Sub OnTimeOutIgnored(ByVal e As TimeOutEventArgs)

        ''' <summary>
        ''' Each delegate matches the signature of one On* method above, so it can wrap that method.
        ''' </summary>
        Delegate Sub OnTimeOutExceedBeginDelegate(ByVal e As TimeOutEventArgs)
        Delegate Sub OnTimeOutExceededDelegate(ByVal e As TimeOutEventArgs)
        Delegate Sub OnTimeOutExceedingDelegate(ByVal e As TimeOutEventArgs)
        Delegate Sub OnTimeOutIgnoredDelegate(ByVal e As TimeOutEventArgs)

    End Interface

End Namespace
