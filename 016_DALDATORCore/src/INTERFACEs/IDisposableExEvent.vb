' Disposal notification: an event, an OnDisposed method and a delegate matching that method.
Namespace INTERFACEs

    Public Interface IDisposableExEvent
        Event _EDisposed(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnDisposed(ByVal e As System.EventArgs)
        Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
    End Interface
End Namespace
