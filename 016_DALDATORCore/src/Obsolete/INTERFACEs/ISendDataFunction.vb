' Setters for the outgoing side of a protocol. Protocol string, address, command, AddINF, activity
' and send date can be set one by one, copied from another IProtocol, or filled from a protocol
' string, optionally with AddINF given as text or as a position.
Namespace Obsolete.INTERFACEs
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Interface ISendDataFunction
        Sub ResetSendData()
        Overloads Sub SetSendData(ByVal vProtocol As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)
        Overloads Sub CopySendData(ByVal vProtocol As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol)

        Overloads Sub SetSendData(ByVal vProtocol As String)
        Overloads Sub SetSendData(ByVal vProtocol As String, ByVal vAddINFPosition As Integer)
        Overloads Sub SetSendData(ByVal vProtocol As String, ByVal vAddINF As String)

        Sub SetSendDate(ByVal value As Date)
        Sub SetProtocol(ByVal value As String)
        Sub SetAddress(ByVal value As String)
        Sub SetCommand(ByVal value As String)
        Sub SetAddINF(ByVal value As String)
        Sub SetActivity(ByVal value As DALDATOR.Core.Enums.SendActivity)
    End Interface
End Namespace
