' A device presentation for tab controls that adds only constructors. Both pass Nothing as the
' first base argument, one also passes a Py, and both forward the optional tool settings.
Option Strict On
Imports DALDATOR.Devices
Imports DALDATOR.Devices.Forms


Namespace DALDATOR.Devices.Forms
    Public Class DeviceTabControlPresentation
        Inherits DevicePresentation

        Public Sub New(Optional toolsettings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings = Nothing)
            MyBase.New(Nothing, Nothing, toolsettings)
        End Sub

        Public Sub New(ByVal py As Py, Optional toolsettings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings = Nothing)
            MyBase.New(Nothing, py, toolsettings)
        End Sub
    End Class

End Namespace
