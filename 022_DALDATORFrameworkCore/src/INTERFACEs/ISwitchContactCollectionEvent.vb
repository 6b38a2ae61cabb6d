' Declares the contact-edited notification as a delegate, an event with sender, and an On method
' taking SwitchContactEventArgs.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs

  Public Interface ISwitchContactCollectionEvent
    Delegate Sub OnSwitchContactEdittedDelegate(e As SwitchContactEventArgs)
    Event _ESwitchContactEditted(sender As Object, e As SwitchContactEventArgs)
    Sub OnSwitchContactEditted(e As SwitchContactEventArgs)

  End Interface

End Namespace
