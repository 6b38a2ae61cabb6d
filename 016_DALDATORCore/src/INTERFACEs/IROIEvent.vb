' Adds to the ROI monitor collection events two notifications: temperature data available and help
' tool created.
Namespace INTERFACEs
Public Interface IROIEvent
    Inherits IRoiMonitorCollectionEvent

#Region "Events"
    Event _ETempDataAvailable(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _EHelpToolCreated(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

End Interface
End Namespace
