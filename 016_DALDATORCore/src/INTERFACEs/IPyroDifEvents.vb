' Instance-created and disposed notifications, each with an event carrying plain EventArgs, an On
' Sub to raise it, and a delegate matching that Sub.
Namespace INTERFACEs
Public Interface IPyroDifEvents

#Region "Events"
    Event _ENewInstanceCreated(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnNewInstanceCreated(ByVal e As System.EventArgs)
    Event _EDisposed(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnDisposed(ByVal e As System.EventArgs)
#End Region

    Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
    Delegate Sub OnNewInstanceCreatedDelegate(ByVal e As System.EventArgs)
End Interface
End Namespace
