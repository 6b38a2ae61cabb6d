' Read-only Integer value of a tool.
Namespace INTERFACEs

    Public Interface IToolValueProperty
        ReadOnly Property Value() As Integer
    End Interface

End Namespace
