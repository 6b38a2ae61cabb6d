' Read-only flag set through SetReadOnly; the property name is bracketed because ReadOnly is a
' keyword.
Namespace INTERFACEs
Public Interface IReadOnly
    Sub SetReadOnly(ByVal value As Boolean)
    ReadOnly Property [ReadOnly]() As Boolean
End Interface
End Namespace
