' Single read-only Integer that holds a tool's minimum value.
Namespace INTERFACEs

    Public Interface IToolMinimumProperty

        ReadOnly Property Minimum() As Integer

    End Interface

End Namespace
