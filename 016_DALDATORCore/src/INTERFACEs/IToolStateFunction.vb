Namespace INTERFACEs

    ''' <summary>
    ''' Tool (button, box, label, menu item) that refreshes its state on a timer.
    ''' </summary>
    Public Interface IToolStateFunction
        Inherits IToolShortcutProperty, IToolTipTextProperty
        Sub SetState()
    End Interface

End Namespace
