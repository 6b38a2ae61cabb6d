' UDP port settings: an IP string, separate receive and send ports, two broadcast strings, and the
' settings as a byte array.
Imports DALDATOR.Core.Obsolete2.INTERFACEs

Namespace INTERFACEs
    Public Interface IUdpSettings
        Inherits IPortSettings

        Property IP() As String
        Property RecvPort() As Integer
        Property SendPort() As Integer

        ReadOnly Property ByteArray() As Byte()

        ReadOnly Property Broadcast1() As String
        ReadOnly Property Broadcast2() As String
    End Interface
End Namespace
