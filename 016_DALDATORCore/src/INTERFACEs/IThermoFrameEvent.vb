' Declares the freeze-change event, its On* method and a delegate matching that method, so
' OnFreezedChanged can be passed as a callback.
Namespace INTERFACEs
    Public Interface IThermoFrameEvent
        Event _EFreezedChanged( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        )

        Sub OnFreezedChanged( _
            ByVal e As System.EventArgs _
        )

        Delegate Sub OnFreezedChangedDelegate(ByVal e As System.EventArgs)

    End Interface
End Namespace
