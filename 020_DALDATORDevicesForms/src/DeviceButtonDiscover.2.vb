' Discovery buttons that act on a device presentation. Each button is fixed at construction to one
' task: Cancel, Run or Skip. Both the button's action and its enabled state branch on that task
' and call the matching members of Presentation. Both constructors end in ctr_2, which stores the
' task and the image.
Namespace DALDATOR.Devices.Forms
Public MustInherit Class DeviceButtonDiscover
    Inherits DeviceButton(Of Settings.DevicePresentationSettings)

    Public Sub New(ByVal task As DeviceButtonDiscoverTask, ByVal img As System.Drawing.Bitmap)
        MyBase.New()
        ctr_2(task, img)
    End Sub
    Public Sub New(ByVal py As Py, ByVal task As DeviceButtonDiscoverTask, ByVal img As System.Drawing.Bitmap)
        MyBase.New(py)
        ctr_2(task, img)
    End Sub
    ''' <summary>
    ''' Both constructors call this after the base constructor runs. A subclass can override it to
    ''' add setup, but it must still assign the task and the image.
    ''' </summary>
    Protected Overridable Sub ctr_2(ByVal task As DeviceButtonDiscoverTask, ByVal img As System.Drawing.Bitmap)
        _task = task
        Me.Image = img
    End Sub
    Private _task As DeviceButtonDiscoverTask
    ''' <summary>
    ''' Does nothing when no presentation is attached. Run starts discovery asynchronously. A task
    ''' value outside the three handled cases throws.
    ''' </summary>
    Protected Overrides Sub RunFunction(ByVal settings As Settings.DevicePresentationSettings)
        If Presentation Is Nothing Then Exit Sub
        If _task = DeviceButtonDiscoverTask.Cancel Then
            Presentation.DiscoverCancel()
        ElseIf _task = DeviceButtonDiscoverTask.Run Then
            Presentation.DiscoverAsync()
        ElseIf _task = DeviceButtonDiscoverTask.Skip Then
            Presentation.DiscoverSkip()
        Else
            Throw New NotImplementedException
        End If
    End Sub
    ''' <summary>
    ''' False when no presentation is attached. Otherwise it returns the presentation's visibility
    ''' flag for this button's task.
    ''' </summary>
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

''' <summary>
''' A Skip-task button with no image, since both constructors pass Nothing as the bitmap.
''' </summary>
Public Class DeviceButtonSkipDiscover
    Inherits DeviceButtonDiscover

    Public Sub New()
        MyBase.New(DeviceButtonDiscoverTask.Skip, Nothing)
    End Sub
    Public Sub New(ByVal py As Py)
        MyBase.New(py, DeviceButtonDiscoverTask.Skip, Nothing)
    End Sub

End Class
End Namespace
