' Read-only display text of a tool.
Namespace INTERFACEs

    Public Interface IToolTextProperty
        ReadOnly Property Text() As String
    End Interface

End Namespace
