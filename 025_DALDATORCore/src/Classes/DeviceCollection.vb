' Named list of IDevice instances, such as those passed to GetDiscoverSubPorts; adds nothing to
' List(Of T).
Namespace Classes
Public Class DeviceCollection
    Inherits List(Of DALDATOR.Core.INTERFACEs.IDevice)
End Class
End Namespace
