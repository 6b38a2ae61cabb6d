' Declares the enabled-change event, its On* method and a delegate with that method's signature.
Namespace INTERFACEs
    Public Interface IThermalLongRangeEvent

        Event _EEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Sub OnEnabledChanged(ByVal e As System.EventArgs)

        Delegate Sub OnEnabledChangedDelegate(ByVal e As System.EventArgs)
    End Interface
End Namespace
