' Port settings holding an IP string, port number and a byte array.
Namespace INTERFACEs

  Public Interface ITcpSettings
    Inherits IPortSettings

    Property IP() As String
    Property Port() As Integer
    ReadOnly Property ByteArray() As Byte()

  End Interface

End Namespace
