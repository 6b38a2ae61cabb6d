' Single read-only String that holds the text shown on a tool.
Namespace INTERFACEs

    Public Interface IToolTextProperty

        ReadOnly Property Text() As String

    End Interface

End Namespace
