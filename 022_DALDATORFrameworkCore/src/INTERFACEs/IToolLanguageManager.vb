' Pairs a setter with a read-only getter for a tool's ILanguageManager reference.
Namespace INTERFACEs

    Public Interface IToolLanguageManager

        Sub SetLanguageManager(ByVal value As ILanguageManager)
        ReadOnly Property LanguageManager() As ILanguageManager

    End Interface

End Namespace
