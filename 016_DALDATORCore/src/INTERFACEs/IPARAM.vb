' Core parameter contract: loading, sending a protocol string, binding to an IDevice, reading and
' writing a value and a Range, and setting the parameter's group and name.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Obsolete.INTERFACEs

Namespace INTERFACEs
    Public Interface IPARAM
        Inherits IPARAMEvent, IPARAMProperty, IDisposable

        Sub Load()

        Function Send(vProtocol As String) As Obsolete.INTERFACEs.IProtocol
        Sub SetDeviceImpl(ByVal vDeviceImpl As IDevice)

        'Default-Parameters
        Function ReadValue() As Object
        Sub WriteValue(ByVal value As Object)
        Function ReadRange() As Range
        Sub WriteRange(ByVal value As Range)

        Sub SetParamGroup(value As ParamGroup)
        Sub SetParamName(ByVal value As ParamName)

    End Interface
End Namespace
