' TCP port contract: IPORT's open, write and close members redeclared with Overloads, with IsOpen
' redeclared as well.
Namespace INTERFACEs
    Public Interface ITcpPort
        Inherits IPORT

        Overloads Sub Open()
        Overloads Sub Write(str As String)
        Overloads Sub Write(byteArray As Byte())
        Overloads Sub Write(charArray As Char())
        Overloads Sub Close()


        ReadOnly Property IsOpen() As Boolean
    End Interface
End Namespace
