' Read-only checked state of a tool; no setter is declared.
Namespace INTERFACEs

    Public Interface IToolCheckedProperty
        ReadOnly Property Checked() As Boolean
    End Interface
End Namespace
