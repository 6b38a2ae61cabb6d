' Derives from the threshold display control and adds one behaviour: each ReadParameterCompleted
' event is passed on to Helper_QueueReadParameterProperty, with the control itself as the sender.
Imports DALDATOR.API.Parameter
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterDisplayWithThresholdsDAQ
    Inherits DeviceParameterDisplayWithThresholds
    Public Sub New()

    End Sub


    Public Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)
    End Sub

    Private Sub DeviceParameterDisplayWithThresholds_ReadParameterCompleted(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.ReadParameterCompleted

        Helper_QueueReadParameterProperty(Me, e)

    End Sub
End Class
End Namespace
