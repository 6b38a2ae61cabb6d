' Gives an object a settable reference to a language manager.
Namespace INTERFACEs
Public Interface ILanguageManagerProperty

#Region "Property"
    Sub SetLanguageManager(value As ILanguageManager)
    ReadOnly Property LanguageManager() As ILanguageManager
#End Region

End Interface
End Namespace
