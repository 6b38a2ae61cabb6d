' Declares the events a grabber control raises. It combines the bitmap, grabber and frame-record
' events with its own events for live video, the frame-buffer lifecycle, frame rate, grabber-type
' loading, discovery, USB adding, connecting a new process and the monitor form. Most events come
' as three parts: a delegate type, an Event taking sender and argument, and an On method taking
' only the argument. This matches the common .NET pattern in which the On method raises the event.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface IGrabberControlEvents
    Inherits IBitmapExEvent, IGrabberEvents, IFrameRecordEvent

#Region "Events"

#Region "Delegates"
    Delegate Sub OnLiveVideoBeginDelegate(e As LiveVideoBeginEventArgs)
    ''' <summary>
    ''' The end delegate and _ELiveVideoEnd both carry LiveVideoBeginEventArgs, the same argument
    ''' type as the begin event.
    ''' </summary>
    Delegate Sub OnLiveVideoEndDelegate(e As LiveVideoBeginEventArgs)
    Delegate Sub OnFrameAvailableDelegate(e As FrameBufferEventArgs)
    Delegate Sub OnFrameBufferCreatedDelegate(e As FrameBufferEventArgs)
    Delegate Sub OnFrameBufferDeletingDelegate(e As FrameBufferEventArgs)
    Delegate Sub OnFrameBufferDeletedDelegate(e As FrameBufferEventArgs)
    Delegate Sub OnFrameRateChangedDelegate(e As System.EventArgs)
    Delegate Sub OnGTypeChangedDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesLoadBeginDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesLoadEndDelegate(e As System.EventArgs)
    Delegate Sub OnGTypesDeletedDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverAllBeginDelegate(e As System.EventArgs)
    Delegate Sub OnDiscoverAllEndDelegate(e As System.EventArgs)
    Delegate Sub OnUSBsAddBeginDelegate(e As System.EventArgs)
    Delegate Sub OnUSBsAddEndDelegate(e As System.EventArgs)
    Delegate Sub OnConnectingNewProcessBeginDelegate(e As System.EventArgs)
    Delegate Sub OnConnectingNewProcessEndDelegate(e As System.EventArgs)

#End Region

#Region "Declaration"

    Event _ELiveVideoBegin(sender As Object, e As LiveVideoBeginEventArgs)
    Sub OnLiveVideoBegin(e As LiveVideoBeginEventArgs)
    Event _ELiveVideoEnd(sender As Object, e As LiveVideoBeginEventArgs)
    Sub OnLiveVideoEnd(e As LiveVideoBeginEventArgs)

    Event _EFrameAvailable(sender As Object, e As FrameBufferEventArgs)
    Sub OnFrameAvailable(e As FrameBufferEventArgs)
    Event _EFrameBufferCreated(sender As Object, e As FrameBufferEventArgs)
    Sub OnFrameBufferCreated(e As FrameBufferEventArgs)
    ''' <summary>
    ''' Deleting and Deleted are distinct events with the same FrameBufferEventArgs, so handlers
    ''' tell the two stages apart only by which event fired.
    ''' </summary>
    Event _EFrameBufferDeleting(sender As Object, e As FrameBufferEventArgs)
    Sub OnFrameBufferDeleting(e As FrameBufferEventArgs)
    Event _EFrameBufferDeleted(sender As Object, e As FrameBufferEventArgs)
    Sub OnFrameBufferDeleted(e As FrameBufferEventArgs)
    Event _EFrameRateChanged(sender As Object, e As System.EventArgs)
    Sub OnFrameRateChanged(e As System.EventArgs)

    ''' <summary>
    ''' The grabber-type events carry plain System.EventArgs with no data, so any changed value has
    ''' to be read from the control itself, for example through gType.
    ''' </summary>
    Event _EGTypeChanged(sender As Object, e As System.EventArgs)
    Event _EGTypesLoadBegin(sender As Object, e As System.EventArgs)
    Event _EGTypesLoadEnd(sender As Object, e As System.EventArgs)
    Event _EGTypesDeleted(sender As Object, e As System.EventArgs)
    Sub OnGTypeChanged(e As System.EventArgs)
    Sub OnGTypesLoadBegin(e As System.EventArgs)
    Sub OnGTypesLoadEnd(e As System.EventArgs)
    Sub OnGTypesDeleted(e As System.EventArgs)

    Event _EDiscoverAllBegin(sender As Object, e As System.EventArgs)
    Event _EDiscoverAllEnd(sender As Object, e As System.EventArgs)
    Event _EUSBsAddBegin(sender As Object, e As System.EventArgs)
    Event _EUSBsAddEnd(sender As Object, e As System.EventArgs)
    Event _EConnectingNewProcessBegin(sender As Object, e As System.EventArgs)
    Event _EConnectingNewProcessEnd(sender As Object, e As System.EventArgs)
    Sub OnDiscoverAllBegin(e As System.EventArgs)
    Sub OnDiscoverAllEnd(e As System.EventArgs)
    Sub OnUSBsAddBegin(e As System.EventArgs)
    Sub OnUSBsAddEnd(e As System.EventArgs)
    Sub OnConnectingNewProcessBegin(e As System.EventArgs)
    Sub OnConnectingNewProcessEnd(e As System.EventArgs)

    ''' <summary>
    ''' Unlike the events above, the four monitor events have no delegate type or On method in this
    ''' contract.
    ''' </summary>
    Event _MonitorShowing(sender As Object, e As System.EventArgs)
    Event _MonitorShown(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' FormClosingEventArgs has a Cancel property a handler can set; _MonitorClosed uses
    ''' FormClosedEventArgs instead.
    ''' </summary>
    Event _MonitorClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
    Event _MonitorClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
#End Region

#End Region

End Interface
End Namespace
