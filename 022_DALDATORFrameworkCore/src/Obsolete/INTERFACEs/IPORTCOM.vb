' COM port contract that opens with the stored settings, with a port name, or with a name and baud
' rate. The same values can also be set without opening.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Obsolete.Enums

Namespace Obsolete.INTERFACEs

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Interface IPORTCOM : Inherits IPORT, IPORTCOMProperty

        Sub Open()
        Sub Open(ByVal vPortName As String)
        Sub Open(ByVal vPortName As String, ByVal vBaudRate As Integer)
        Sub SetSettings(ByVal vPortName As String, ByVal BaudRate As Integer)
        Sub SetPortName(ByVal value As String)
        Sub SetBaudrate(ByVal value As Integer)
    End Interface

End Namespace
