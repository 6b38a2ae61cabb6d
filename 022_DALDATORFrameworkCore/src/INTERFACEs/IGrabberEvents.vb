' Declares the lifecycle events of a grabber: discover begin and end, found, initialized, input
' video norm changed, run, stop, unplugged, lost and disposed. Each event has three parts: a
' delegate type, an Event taking sender and argument, and an On method taking only the argument.
' Only the found event carries GrabberFoundEventArgs; every other event carries plain
' System.EventArgs, so handlers must read any state from the sender.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface IGrabberEvents

#Region "Events"

#Region "Delegates"

    Delegate Sub OnDiscoverBeginDelegate(e As System.EventArgs)
    Delegate Sub OnFoundDelegate(e As GrabberFoundEventArgs)
    Delegate Sub OnInitializedDelegate(e As System.EventArgs)
    Delegate Sub OnInputVideoNormChangedDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverEndDelegate(e As System.EventArgs)
    Delegate Sub OnRunDelegate(e As System.EventArgs)
    Delegate Sub OnStopDelegate(e As System.EventArgs)
    Delegate Sub OnUnplugedDelegate(e As System.EventArgs)
    Delegate Sub OnLostDelegate(e As System.EventArgs)
    Delegate Sub OnDisposedDelegate(e As System.EventArgs)

#End Region

#Region "Declaration"
    Event _EDiscoverBegin(sender As Object, e As System.EventArgs)
    Sub OnDiscoverBegin(e As System.EventArgs)
    Event _EFound(sender As Object, e As GrabberFoundEventArgs)
    Sub OnFound(e As GrabberFoundEventArgs)
    Event _EInitialized(sender As Object, e As System.EventArgs)
    Sub OnInitialized(e As System.EventArgs)
    Event _EInputVideoNormChanged(sender As Object, e As System.EventArgs)
    Sub OnInputVideoNormChanged(e As System.EventArgs)
    Event _EDiscoverEnd(sender As Object, e As System.EventArgs)
    Sub OnDiscoverEnd(e As System.EventArgs)
    Event _ERun(sender As Object, e As System.EventArgs)
    Sub OnRun(e As System.EventArgs)
    Event _EStop(sender As Object, e As System.EventArgs)
    Sub OnStop(e As System.EventArgs)
    Event _EUnpluged(sender As Object, e As System.EventArgs)
    Sub OnUnpluged(e As System.EventArgs)
    Event _ELost(sender As Object, e As System.EventArgs)
    Sub OnLost(e As System.EventArgs)
    Event _EDisposed(sender As Object, e As System.EventArgs)
    Sub OnDisposed(e As System.EventArgs)

#End Region

#End Region

End Interface
End Namespace
