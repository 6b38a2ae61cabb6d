' Adds two plain notifications to the ROI monitor collection events: temperature data available
' and help tool created.
Imports System.Windows.Forms

Namespace INTERFACEs
    Public Interface IROIEvent
        Inherits IRoiMonitorCollectionEvent

        Event _ETempDataAvailable(ByVal sender As Object, ByVal e As System.EventArgs)
        Event _EHelpToolCreated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Interface
End Namespace
