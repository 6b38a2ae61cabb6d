' Read-only visibility flag of a tool.
Namespace INTERFACEs

    Public Interface IToolVisibleProperty
        ReadOnly Property Visible() As Boolean
    End Interface

End Namespace
