' Discover button preset to the Skip task; both constructors pass Nothing as the base class's last
' argument.
Imports DALDATOR.Devices
Imports DALDATOR.Devices.Core

Namespace DALDATOR.Devices.Forms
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
