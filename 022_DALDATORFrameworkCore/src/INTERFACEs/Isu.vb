' Read-only parameter with a value string and availability flags for Pl, x, y and z; it declares
' the same members as Ist.
Namespace INTERFACEs

    Public Interface Isu : Inherits IPARAM

        ReadOnly Property Value() As String
        ReadOnly Property PlAvailable() As Boolean
        ReadOnly Property xAvailable() As Boolean
        ReadOnly Property yAvailable() As Boolean
        ReadOnly Property zAvailable() As Boolean

    End Interface

End Namespace
