' Four timeout stages, begin, exceeding, exceeded and ignored, each declared as an event with its
' On* method and a matching delegate, all carrying TimeOutEventArgs.
Namespace INTERFACEs

    Public Interface ITimeOutEvents

        ''' <summary>
        ''' EventArgs here names this library's EventArgs container, which is why IUser3ColorPalette
        ''' writes System.EventArgs in full.
        ''' </summary>
        Event _ETimeOutExceedBegin(ByVal sender As Object, ByVal e As EventArgs.TimeOutEventArgs)
        Sub OnTimeOutExceedBegin(ByVal e As EventArgs.TimeOutEventArgs)
        Event _ETimeOutExceeding(ByVal sender As Object, ByVal e As EventArgs.TimeOutEventArgs)
        Sub OnTimeOutExceeding(ByVal e As EventArgs.TimeOutEventArgs)
        Event _ETimeOutExceeded(ByVal sender As Object, ByVal e As EventArgs.TimeOutEventArgs)
        Sub OnTimeOutExceeded(ByVal e As EventArgs.TimeOutEventArgs)
        Event _ETimeOutIgnored(ByVal sender As Object, ByVal e As EventArgs.TimeOutEventArgs)
        Sub OnTimeOutIgnored(ByVal e As EventArgs.TimeOutEventArgs)

        ''' <summary>
        ''' These delegates take only the arguments, matching the On* subs so each sub can be called
        ''' through a delegate.
        ''' </summary>
        Delegate Sub OnTimeOutExceedBeginDelegate(ByVal e As EventArgs.TimeOutEventArgs)
        Delegate Sub OnTimeOutExceededDelegate(ByVal e As EventArgs.TimeOutEventArgs)
        Delegate Sub OnTimeOutExceedingDelegate(ByVal e As EventArgs.TimeOutEventArgs)
        Delegate Sub OnTimeOutIgnoredDelegate(ByVal e As EventArgs.TimeOutEventArgs)

    End Interface

End Namespace
