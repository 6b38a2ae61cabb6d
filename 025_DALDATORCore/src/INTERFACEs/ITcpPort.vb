Namespace INTERFACEs
''' <summary>
''' Network form of IPORT: address and port number of the TCP connection.
''' </summary>
Public Interface ITcpPort
    Inherits IPORT

    Property IP() As String
    Property Portnumber() As Integer
End Interface
End Namespace
