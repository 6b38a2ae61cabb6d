' Keeps a tree node's caption in step with parameter changes on the device or TCP adapter it
' represents. The constructors store the typed device or port parameter device in WithEvents
' fields, which hooks the two ParamUploaded handlers. Each handler then rewrites Text only when
' the changed parameter affects what the node shows.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Namespace Classes

    Public Class DaldatorDiscoverTreeNode : Inherits DiscoverTreeNode
        Friend WithEvents DaldatorDevice As DaldatorDevice
        Friend WithEvents DaldatorTcpPortParamDevice As DaldatorTcpPortParamDevice

        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub New(port As IPORT)
            MyBase.new(port)
            ' The cast throws if the port's ParamDevice is of another type; a Nothing value leaves
            ' the handler unhooked.
            Me.DaldatorTcpPortParamDevice = CType(port.ParamDevice, DaldatorTcpPortParamDevice)
        End Sub
        Public Sub New(device As IDevice)
            MyBase.New(device)
            Me.DaldatorDevice = Me.Device
        End Sub
        Public Sub New(device_sensor As IDevice, nSensor As Integer)
            MyBase.New(device_sensor, nSensor)
            Me.DaldatorDevice = Me.Device
        End Sub
        Public Sub New(param As IPARAM, nSensor As Integer)
            MyBase.New(param, nSensor)
            Me.DaldatorDevice = Me.Device
        End Sub

        Private Sub DaldatorTcpPortParamDevice_ParamUploaded(sender As Object, e As ParamLoadEventArgs) Handles DaldatorTcpPortParamDevice.ParamUploaded
            Text = Port.DisplayText
        End Sub

        Private Sub DaldatorDevice_ParamUploaded(sender As Object, e As ParamLoadEventArgs) Handles DaldatorDevice.ParamUploaded

            ' Events for other sensors are ignored, and parameter nodes keep their text.
            If e.Param.Sensornumber <> Me.SelectedSensornumber Then Return

            If IsParam Then Return

            If IsDevice Then
                ' A device node for sensor 0 refreshes on label, address or baud rate changes. A
                ' node for a sensor above 0 refreshes only on label changes and shows the label's
                ' display text.
                If Me.SelectedSensornumber = 0 Then
                    If e.Param Is DaldatorDevice.DeviceLabel OrElse e.Param Is DaldatorDevice.DeviceAddress_ga OrElse e.Param Is DaldatorDevice.DeviceBaudrate_br Then
                        Text = Device.DisplayText
                    End If
                ElseIf Me.SelectedSensornumber > 0 Then
                    If e.Param Is DaldatorDevice.DeviceLabel Then
                        Text = DaldatorDevice.DeviceLabel.ParamValueToDisplayText
                    End If
                End If
            End If
        End Sub

    End Class

End Namespace
