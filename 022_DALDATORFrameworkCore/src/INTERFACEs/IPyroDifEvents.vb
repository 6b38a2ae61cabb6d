' Declares created and disposed events, each with a public On method and a delegate type of the
' same signature, so the raisers can also be invoked through a delegate.
Namespace INTERFACEs
    Public Interface IPyroDifEvents

        Event _ENewInstanceCreated(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnNewInstanceCreated(ByVal e As System.EventArgs)

        Event _EDisposed(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnDisposed(ByVal e As System.EventArgs)

        Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
        Delegate Sub OnNewInstanceCreatedDelegate(ByVal e As System.EventArgs)

    End Interface
End Namespace
