' Read-only parameter with a value string plus address, T90, Tcl and baud-rate strings.
Namespace INTERFACEs

    Public Interface Ipa : Inherits IPARAM

        ReadOnly Property Value() As String
        ReadOnly Property Address() As String
        ReadOnly Property T90() As String
        ReadOnly Property Tcl() As String
        ReadOnly Property Baudrate() As String

    End Interface

End Namespace
