' Declares the camera-related event surface that a grabber control must expose. It merges bitmap,
' grabber and frame-record events and adds live video, frame buffer lifecycle, frame rate, GType
' list, discovery, USB adding, process connection and monitor window events. Most events pair with
' an On* method through which an implementer raises them. A delegate with the same signature
' exists for each of those On* methods, so a method can be wrapped and passed on as a callback.
' The monitor events are the exception: they have no On* method and no delegate.
Namespace INTERFACEs
''' <summary>
''' Enthält alle Events der Grabber-Komponente, die mit der Kamera in Beziehung stehen.
''' </summary>
Public Interface IGrabberControlEvents
    Inherits IBitmapExEvent
    Inherits IGrabberEvents
    Inherits IFrameRecordEvent

#Region "Events"
    ''' <summary>
    ''' Begin and end of live video are separate events with their own On* raisers. This lets a
    ''' subscriber bracket the whole live phase.
    ''' </summary>
    Event _ELiveVideoBegin(ByVal sender As Object, ByVal e As EventArgs.LiveVideoBeginEventArgs)
    Sub OnLiveVideoBegin(e As EventArgs.LiveVideoBeginEventArgs)

    Event _ELiveVideoEnd(ByVal sender As Object, ByVal e As EventArgs.LiveVideoBeginEventArgs)
    Sub OnLiveVideoEnd(e As EventArgs.LiveVideoBeginEventArgs)

    ''' <summary>
    ''' Frame events carry a FrameBufferEventArgs. Subscribers to the buffer created, available,
    ''' deleting and deleted events all receive the same argument type.
    ''' </summary>
    Event _EFrameAvailable(ByVal sender As Object, ByVal e As EventArgs.FrameBufferEventArgs)
    Sub OnFrameAvailable(e As EventArgs.FrameBufferEventArgs)

    Event _EFrameBufferCreated(ByVal sender As Object, ByVal e As EventArgs.FrameBufferEventArgs)
    Sub OnFrameBufferCreated(e As EventArgs.FrameBufferEventArgs)

    Event _EFrameBufferDeleting(ByVal sender As Object, ByVal e As EventArgs.FrameBufferEventArgs)
    Sub OnFrameBufferDeleting(e As EventArgs.FrameBufferEventArgs)

    Event _EFrameBufferDeleted(ByVal sender As Object, ByVal e As EventArgs.FrameBufferEventArgs)
    Sub OnFrameBufferDeleted(e As EventArgs.FrameBufferEventArgs)

    ''' <summary>
    ''' The frame rate change carries only plain EventArgs. A subscriber has to read the new rate
    ''' from the sender.
    ''' </summary>
    Event _EFrameRateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub OnFrameRateChanged(e As System.EventArgs)

    ''' <summary>
    ''' Tritt so oft auf, wie der GType gewechselt wurde. 
    ''' </summary>
    Event _EGTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Tritt am Anfang des Ladens von der verfügbaren Arrays der GTypes auf.
    ''' </summary>
    Event _EGTypesLoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' This closes the bracket opened by _EGTypesLoadBegin. It has no summary of its own.
    ''' </summary>
    Event _EGTypesLoadEnd(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Tritt auf, nachdem alle GTypes gelöscht wurden.
    ''' </summary>
    Event _EGTypesDeleted(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' These raisers belong to the GType events above. They are declared apart from their events,
    ''' unlike the frame and video pairs.
    ''' </summary>
    Sub OnGTypeChanged(e As System.EventArgs)
    Sub OnGTypesLoadBegin(e As System.EventArgs)
    Sub OnGTypesLoadEnd(e As System.EventArgs)
    Sub OnGTypesDeleted(e As System.EventArgs)


    ''' <summary>
    ''' Discovery, USB adding and new-process connection each come as a Begin/End pair of plain
    ''' EventArgs events. Their raisers follow further down.
    ''' </summary>
    Event _EDiscoverAllBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _EDiscoverAllEnd(ByVal sender As Object, ByVal e As System.EventArgs)

    Event _EUSBsAddBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _EUSBsAddEnd(ByVal sender As Object, ByVal e As System.EventArgs)

    Event _EConnectingNewProcessBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _EConnectingNewProcessEnd(ByVal sender As Object, ByVal e As System.EventArgs)


    Sub OnDiscoverAllBegin(e As System.EventArgs)
    Sub OnDiscoverAllEnd(e As System.EventArgs)

    Sub OnUSBsAddBegin(e As System.EventArgs)
    Sub OnUSBsAddEnd(e As System.EventArgs)

    Sub OnConnectingNewProcessBegin(e As System.EventArgs)
    Sub OnConnectingNewProcessEnd(e As System.EventArgs)

    ''' <summary>
    ''' Monitor showing and shown events have neither an On* method nor a delegate in this
    ''' interface.
    ''' </summary>
    Event _MonitorShowing(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _MonitorShown(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' These use the Windows Forms closing and closed argument types. FormClosingEventArgs has a
    ''' Cancel flag that lets a handler stop the close.
    ''' </summary>
    Event _MonitorClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    Event _MonitorClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

#End Region

#Region "Delegates"
    ''' <summary>
    ''' Each delegate repeats the signature of the On* method of the same name. This includes the
    ''' LiveVideoBeginEventArgs parameter used for both live video begin and end.
    ''' </summary>
    Delegate Sub OnConnectingNewProcessBeginDelegate(e As System.EventArgs)
    Delegate Sub OnConnectingNewProcessEndDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverAllBeginDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverAllEndDelegate(e As System.EventArgs)
    Delegate Sub OnFrameAvailableDelegate(e As EventArgs.FrameBufferEventArgs)
    Delegate Sub OnFrameBufferCreatedDelegate(e As EventArgs.FrameBufferEventArgs)
    Delegate Sub OnFrameBufferDeletedDelegate(e As EventArgs.FrameBufferEventArgs)
    Delegate Sub OnFrameBufferDeletingDelegate(e As EventArgs.FrameBufferEventArgs)
    Delegate Sub OnFrameRateChangedDelegate(e As System.EventArgs)
    Delegate Sub OnGTypeChangedDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesDeletedDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesLoadBeginDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesLoadEndDelegate(e As System.EventArgs)
    Delegate Sub OnLiveVideoBeginDelegate(e As EventArgs.LiveVideoBeginEventArgs)
    Delegate Sub OnLiveVideoEndDelegate(e As EventArgs.LiveVideoBeginEventArgs)
    Delegate Sub OnUSBsAddBeginDelegate(e As System.EventArgs)
    Delegate Sub OnUSBsAddEndDelegate(e As System.EventArgs)
#End Region

End Interface
End Namespace
