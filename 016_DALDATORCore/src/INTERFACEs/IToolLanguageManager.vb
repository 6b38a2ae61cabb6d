' Lets a tool receive and expose an ILanguageManager.
Namespace INTERFACEs

    Public Interface IToolLanguageManager
        Sub SetLanguageManager(ByVal value As ILanguageManager)
        ReadOnly Property LanguageManager() As ILanguageManager
    End Interface
End Namespace
