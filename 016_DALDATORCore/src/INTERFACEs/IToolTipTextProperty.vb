' Read-only tooltip text; ITool declares the matching SetToolTipText.
Namespace INTERFACEs

    Public Interface IToolTipTextProperty
        ReadOnly Property ToolTipText() As String
    End Interface

End Namespace
