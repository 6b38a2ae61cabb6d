' Declares the basic grabber lifecycle events: discovery, finding a device, initialisation, video
' norm changes, run, stop, unplug, loss and disposal. Each event comes with an On* raiser and a
' delegate of matching signature. IGrabberControlEvents inherits all of these.
Imports DALDATOR.Core.INTERFACEs
Namespace INTERFACEs
Public Interface IGrabberEvents

#Region "Events"

    Event _EDiscoverBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnDiscoverBegin(e As System.EventArgs)

    ''' <summary>
    ''' This is the only event here with a specific argument type, GrabberFoundEventArgs. The others
    ''' pass plain EventArgs.
    ''' </summary>
    Event _EFound(ByVal sender As Object, ByVal e As EventArgs.GrabberFoundEventArgs)
    Sub OnFound(e As EventArgs.GrabberFoundEventArgs)

    Event _EInitialized(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnInitialized(e As System.EventArgs)

    Event _EInputVideoNormChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnInputVideoNormChanged(e As System.EventArgs)

    Event _EDiscoverEnd(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnDiscoverEnd(e As System.EventArgs)

    Event _ERun(ByVal sender As Object, e As System.EventArgs)
    Sub OnRun(e As System.EventArgs)

    Event _EStop(ByVal sender As Object, e As System.EventArgs)
    Sub OnStop(e As System.EventArgs)

    ''' <summary>
    ''' Unplug and loss are separate events. A subscriber can tell the two cases apart even though
    ''' both carry plain EventArgs.
    ''' </summary>
    Event _EUnpluged(ByVal sender As Object, e As System.EventArgs)
    Sub OnUnpluged(e As System.EventArgs)

    Event _ELost(ByVal sender As Object, e As System.EventArgs)
    Sub OnLost(e As System.EventArgs)

    Event _EDisposed(ByVal sender As Object, e As System.EventArgs)
    Sub OnDisposed(e As System.EventArgs)

#End Region

#Region "Delegates"
    ''' <summary>
    ''' These delegates mirror the On* methods one to one, in alphabetical order.
    ''' </summary>
    Delegate Sub OnDiscoverBeginDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverEndDelegate(e As System.EventArgs)
    Delegate Sub OnDisposedDelegate(e As System.EventArgs)
    Delegate Sub OnFoundDelegate(e As EventArgs.GrabberFoundEventArgs)
    Delegate Sub OnInitializedDelegate(e As System.EventArgs)
    Delegate Sub OnInputVideoNormChangedDelegate(e As System.EventArgs)
    Delegate Sub OnLostDelegate(e As System.EventArgs)
    Delegate Sub OnRunDelegate(e As System.EventArgs)
    Delegate Sub OnStopDelegate(e As System.EventArgs)
    Delegate Sub OnUnplugedDelegate(e As System.EventArgs)
#End Region

End Interface
End Namespace
