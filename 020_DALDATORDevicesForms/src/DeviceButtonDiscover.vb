' Abstract button tied to one discovery task that is fixed at construction. RunFunction sends
' Cancel, Run or Skip to the matching discovery method on the presentation. IsEnabled returns the
' matching IsVisibleForDiscover flag, so a button is enabled exactly when the presentation offers
' its action. Without a presentation the button does nothing and reports itself disabled.
Namespace DALDATOR.Devices.Forms
Partial Public MustInherit Class DeviceButtonDiscover : Inherits DeviceButton(Of Settings.DevicePresentationSettings)
    Private _task As DeviceButtonDiscoverTask
    Public Sub New(ByVal task As DeviceButtonDiscoverTask, ByVal img As Bitmap)
        MyBase.New()
        ctr_2(task, img)
    End Sub
    Public Sub New(ByVal py As Py, ByVal task As DeviceButtonDiscoverTask, ByVal img As Bitmap)
        MyBase.New(py)
        ctr_2(task, img)
    End Sub
    ''' <summary>
    ''' Both constructors end here after base construction; it is overridable so subclasses can
    ''' extend the setup.
    ''' </summary>
    Protected Overridable Sub ctr_2(ByVal task As DeviceButtonDiscoverTask, ByVal img As Bitmap)
        _task = task
        Me.Image = img
    End Sub

    Protected Overrides Sub RunFunction(ByVal settings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
        If Presentation IsNot Nothing Then
            If _task = DeviceButtonDiscoverTask.Cancel Then
                Presentation.DiscoverCancel()
            ElseIf _task = DeviceButtonDiscoverTask.Run Then
                Presentation.DiscoverAsync()
            ElseIf _task = DeviceButtonDiscoverTask.Skip Then
                Presentation.DiscoverSkip()
            Else
                ' A task value outside the three enum members throws, here and in IsEnabled.
                Throw New NotImplementedException
            End If
        End If
    End Sub

    Protected Overrides ReadOnly Property IsEnabled() As Boolean
        Get
            If Presentation Is Nothing Then Return False
            If _task = DeviceButtonDiscoverTask.Cancel Then
                Return Presentation.IsVisibleForDiscoverCancel
            ElseIf _task = DeviceButtonDiscoverTask.Run Then
                Return Presentation.IsVisibleForDiscoverRun
            ElseIf _task = DeviceButtonDiscoverTask.Skip Then
                Return Presentation.IsVisibleForDiscoverSkip
            Else
                Throw New NotImplementedException
            End If
        End Get
    End Property

End Class
End Namespace
