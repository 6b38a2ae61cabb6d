' Single read-only Boolean that reports whether a tool is checked.
Namespace INTERFACEs

    Public Interface IToolCheckedProperty

        ReadOnly Property Checked() As Boolean

    End Interface

End Namespace
