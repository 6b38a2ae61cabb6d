' Four monitor lifecycle events that implementers raise for subscribers, each carrying
' RoiMonitorEventArgs.
Namespace INTERFACEs
Public Interface IRoiMonitorCollectionEvent
#Region "Events"
    ''' <summary>
    ''' Showing/Shown and Closing/Closed pairs, all carrying RoiMonitorEventArgs.
    ''' </summary>
    Event _RoiMonitorShowing(ByVal sender As Object, ByVal e As EventArgs.RoiMonitorEventArgs)
    Event _RoiMonitorShown(ByVal sender As Object, ByVal e As EventArgs.RoiMonitorEventArgs)
    ''' <summary>
    ''' Nothing in the interface enforces raising Closing before Closed; each implementer decides
    ''' that order.
    ''' </summary>
    Event _RoiMonitorClosing(ByVal sender As Object, ByVal e As EventArgs.RoiMonitorEventArgs)
    Event _RoiMonitorClosed(ByVal sender As Object, ByVal e As EventArgs.RoiMonitorEventArgs)
#End Region
End Interface
End Namespace
