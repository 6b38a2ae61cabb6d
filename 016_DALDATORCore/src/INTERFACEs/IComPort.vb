' Serial-port contract: the IPORT members redeclared with Overloads, plus ReadTimeout, BytesToRead
' and ReadExisiting.
Namespace INTERFACEs
    Public Interface IComPort
        Inherits IPORT

        Overloads Sub Open()
        Overloads Sub Write(str As String)
        Overloads Sub Write(byteArray As Byte())
        Overloads Sub Write(charArray As Char())
        Overloads Sub Close()

        Property ReadTimeout() As Integer

        ReadOnly Property BytesToRead() As Integer

        Function ReadExisiting() As String
    End Interface
End Namespace
