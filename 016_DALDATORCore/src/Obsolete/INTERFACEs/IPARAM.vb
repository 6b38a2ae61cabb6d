' Represents one device parameter in the obsolete model. It is bound to its device through
' SetDeviceImpl, loads itself and sends protocol strings. It reads or writes either a single
' Object value or a Range, and is tagged with a ParamGroup and a ParamName.
Namespace Obsolete.INTERFACEs
    Public Interface IPARAM
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPARAMEvent
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPARAMProperty
        Inherits IDisposable

        Sub Load()
        Function Send(ByVal vProtocol As String) As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol

        Sub SetDeviceImpl(ByVal vDeviceImpl As DALDATOR.Core.Obsolete.INTERFACEs.IDevice)

        Function ReadValue() As Object
        Sub WriteValue(ByVal value As Object)
        Function ReadRange() As DALDATOR.Core.Structures.Range
        Sub WriteRange(ByVal value As DALDATOR.Core.Structures.Range)

        Sub SetParamGroup(ByVal value As Enums.ParamGroup)
        Sub SetParamName(ByVal value As Enums.ParamName)

    End Interface
End Namespace
