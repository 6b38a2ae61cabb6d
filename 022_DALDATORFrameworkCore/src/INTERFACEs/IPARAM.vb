' Combines parameter events, properties and IDisposable with operations to load, send a protocol
' string, attach a device, and read or write an Object value and a Range.
Namespace INTERFACEs

Public Interface IPARAM
  Inherits IPARAMEvent, IPARAMProperty, IDisposable

  Sub Load()
  Function Send(ByVal vProtocol As String) As Core.Obsolete.INTERFACEs.IProtocol
  Sub SetDeviceImpl(ByVal vDeviceImpl As IDevice)
  Function ReadValue() As Object
  Sub WriteValue(ByVal value As Object)
  Function ReadRange() As Core.Structures.Range
  Sub WriteRange(ByVal value As Core.Structures.Range)
  Sub SetParamGroup(ByVal value As Core.Enums.ParamGroup)
  Sub SetParamName(ByVal value As Core.Enums.ParamName)

End Interface
End Namespace
