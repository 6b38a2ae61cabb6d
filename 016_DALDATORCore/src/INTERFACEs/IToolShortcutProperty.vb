' Declares one read-only property that gives the shortcut keys as a Keys value.
Namespace INTERFACEs

    Public Interface IToolShortcutProperty
        ReadOnly Property ShortCutKeys() As Keys
    End Interface

End Namespace
