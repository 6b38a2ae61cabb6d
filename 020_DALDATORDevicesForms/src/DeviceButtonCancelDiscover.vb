Namespace DALDATOR.Devices.Forms
  ''' <summary>
  ''' Discover button preset to the Cancel task.
  ''' </summary>
  Public Class DeviceButtonCancelDiscover
    Inherits DeviceButtonDiscover
    Public Sub New()
      MyBase.New(DeviceButtonDiscoverTask.Cancel, Nothing)
    End Sub
    Public Sub New(ByVal py As Py)
      MyBase.New(py, DeviceButtonDiscoverTask.Cancel, Nothing)
    End Sub
  End Class
End Namespace
