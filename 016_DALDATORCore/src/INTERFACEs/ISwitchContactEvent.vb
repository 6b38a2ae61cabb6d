' Declares three change notifications, for threshold, color and name. Each comes as an event, a
' delegate matching its On method, and the On method itself. The On method takes only
' SwitchContactEventArgs, so whoever raises the event supplies the sender.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Events

Namespace INTERFACEs
Public Interface ISwitchContactEvent

    Event _EThresholdChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)
    Delegate Sub OnThresholdChangedDelegate(ByVal e As SwitchContactEventArgs)
    Sub OnThresholdChanged(ByVal e As SwitchContactEventArgs)
    Event _EColorChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)
    Delegate Sub OnColorChangedDelegate(ByVal e As SwitchContactEventArgs)
    Sub OnColorChanged(ByVal e As SwitchContactEventArgs)
    Event _ENameChanged(ByVal sender As Object, ByVal e As SwitchContactEventArgs)
    Delegate Sub OnNameChangedDelegate(ByVal e As SwitchContactEventArgs)
    Sub OnNameChanged(ByVal e As SwitchContactEventArgs)


End Interface
End Namespace
