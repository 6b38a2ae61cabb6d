' Single read-only Boolean that reports whether a tool is visible.
Namespace INTERFACEs

    Public Interface IToolVisibleProperty

        ReadOnly Property Visible() As Boolean

    End Interface

End Namespace
