' Lets an object receive a language manager through a setter and expose it read-only.
Namespace INTERFACEs
Public Interface ILanguageManagerProperty
    Sub SetLanguageManager(ByVal value As ILanguageManager)
    ReadOnly Property LanguageManager() As ILanguageManager

End Interface
End Namespace
