' Single read-only String that holds a tool's tooltip text.
Namespace INTERFACEs

    Public Interface IToolTipTextProperty

        ReadOnly Property ToolTipText() As String

    End Interface

End Namespace
