' Single read-only Boolean that reports whether a tool is enabled.
Namespace INTERFACEs

    Public Interface IToolEnabledProperty

        ReadOnly Property Enabled() As Boolean

    End Interface

End Namespace
