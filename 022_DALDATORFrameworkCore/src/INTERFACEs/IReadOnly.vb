' Declares a read-only flag that is changed only through SetReadOnly and read through the ReadOnly
' property.
Namespace INTERFACEs

    Public Interface IReadOnly
        Sub SetReadOnly(ByVal value As Boolean)
        ReadOnly Property [ReadOnly]() As Boolean
    End Interface

End Namespace
