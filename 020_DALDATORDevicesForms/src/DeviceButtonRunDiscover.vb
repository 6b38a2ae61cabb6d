Namespace DALDATOR.Devices.Forms
  ''' <summary>
  ''' Discover button preset to the Run task.
  ''' </summary>
  Public Class DeviceButtonRunDiscover
    Inherits DeviceButtonDiscover
    Public Sub New()
      MyBase.New(DeviceButtonDiscoverTask.Run, Nothing)
    End Sub
    Public Sub New(ByVal py As Py)
      MyBase.New(py, DeviceButtonDiscoverTask.Run, Nothing)
    End Sub
  End Class
End Namespace
