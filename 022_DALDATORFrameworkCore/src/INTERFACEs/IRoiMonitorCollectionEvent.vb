' Declares four ROI monitor notifications, showing, shown, closing and closed, each with its own
' delegate type over RoiMonitorEventArgs.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
  Public Interface IRoiMonitorCollectionEvent

    'Handlers
    Delegate Sub _RoiMonitorShowingEventHandler(sender As Object, e As RoiMonitorEventArgs)
    ''' <summary>
    ''' Every delegate here has the sender-plus-arguments shape, so a handler can tell which object
    ''' raised the notification.
    ''' </summary>
    Event _RoiMonitorShowing As _RoiMonitorShowingEventHandler

    Delegate Sub _RoiMonitorShownEventHandler(sender As Object, e As RoiMonitorEventArgs)
    Event _RoiMonitorShown As _RoiMonitorShownEventHandler

    Delegate Sub _RoiMonitorClosingEventHandler(sender As Object, e As RoiMonitorEventArgs)
    Event _RoiMonitorClosing As _RoiMonitorClosingEventHandler

    Delegate Sub _RoiMonitorClosedEventHandler(sender As Object, e As RoiMonitorEventArgs)
    Event _RoiMonitorClosed As _RoiMonitorClosedEventHandler


  End Interface
End Namespace
