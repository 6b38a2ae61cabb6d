' Single read-only Integer that holds a tool's maximum value.
Namespace INTERFACEs

    Public Interface IToolMaximumProperty

        ReadOnly Property Maximum() As Integer

    End Interface

End Namespace
