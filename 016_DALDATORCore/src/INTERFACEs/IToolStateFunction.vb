Namespace INTERFACEs

    ''' <summary>
    ''' Tool (button, box, label, menu item) that refreshes its state on a timer.
    ''' </summary>
    Public Interface IToolStateFunction
        Sub SetState()
        ReadOnly Property ToolTipText() As String
        ReadOnly Property ShortCutKeys() As Keys
    End Interface

End Namespace
