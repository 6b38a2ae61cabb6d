' Read-only lower bound of a tool's Integer value.
Namespace INTERFACEs

    Public Interface IToolMinimumProperty
        ReadOnly Property Minimum() As Integer
    End Interface

End Namespace
