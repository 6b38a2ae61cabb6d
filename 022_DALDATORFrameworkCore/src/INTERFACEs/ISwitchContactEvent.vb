' Declares a contract for raising threshold, color and name change notifications, each built from
' a delegate type, an event and an On method that all take SwitchContactEventArgs.
Namespace INTERFACEs

  Public Interface ISwitchContactEvent

    'Handlers
    Delegate Sub OnThresholdChangedDelegate(e As EventArgs.SwitchContactEventArgs)
    Event _EThresholdChanged(sender As Object, e As EventArgs.SwitchContactEventArgs)
    ''' <summary>
    ''' The delegate above matches this method's signature, not the event's, since it takes no
    ''' sender.
    ''' </summary>
    Sub OnThresholdChanged(e As EventArgs.SwitchContactEventArgs)

    Delegate Sub OnColorChangedDelegate(e As EventArgs.SwitchContactEventArgs)
    Event _EColorChanged(sender As Object, e As EventArgs.SwitchContactEventArgs)
    Sub OnColorChanged(e As EventArgs.SwitchContactEventArgs)


    Delegate Sub OnNameChangedDelegate(e As EventArgs.SwitchContactEventArgs)
    Event _ENameChanged(sender As Object, e As EventArgs.SwitchContactEventArgs)
    Sub OnNameChanged(e As EventArgs.SwitchContactEventArgs)


  End Interface

End Namespace
