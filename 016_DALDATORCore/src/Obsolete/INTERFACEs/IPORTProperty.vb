' Read-only port state. ReadError is a SerialError even on the Ethernet form, and ReadWaittime is
' the only writable property.
Namespace Obsolete.INTERFACEs
    Public Interface IPORTProperty
        ReadOnly Property ClassDevice() As Object
        ReadOnly Property BytesToRead() As Integer
        ReadOnly Property IsOpen() As Boolean
        ReadOnly Property ReadTimeOut() As Integer
        ReadOnly Property ReadError() As System.IO.Ports.SerialError
        ReadOnly Property Line() As String
        <System.ComponentModel.Browsable(False)> ReadOnly Property PORTImpl() As DALDATOR.Core.Obsolete.INTERFACEs.IPORT
        ReadOnly Property Type() As Enums.PORTtype
        Property ReadWaittime() As Integer
    End Interface
End Namespace
