' Declares one edit event, a delegate whose signature matches OnSwitchContactEditted, and that
' method, which takes only the event data.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface ISwitchContactCollectionEvent

    Event _ESwitchContactEditted(ByVal sender As Object, ByVal e As SwitchContactEventArgs)
    Delegate Sub OnSwitchContactEdittedDelegate(ByVal e As SwitchContactEventArgs)
    Sub OnSwitchContactEditted(ByVal e As SwitchContactEventArgs)

End Interface
End Namespace
