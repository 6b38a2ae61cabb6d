' Single read-only Integer that holds a tool's current value.
Namespace INTERFACEs

    Public Interface IToolValueProperty

        ReadOnly Property Value() As Integer

    End Interface

End Namespace
