' Read-only upper bound of a tool's Integer value.
Namespace INTERFACEs

    Public Interface IToolMaximumProperty
        ReadOnly Property Maximum() As Integer
    End Interface

End Namespace
