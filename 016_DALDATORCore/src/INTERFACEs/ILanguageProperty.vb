' Lets an object hold a language and announce when it changes.
Namespace INTERFACEs
Public Interface ILanguageProperty

#Region "Methods"
    ''' <summary>
    ''' Triggers the change handling without setting a new language.
    ''' </summary>
    Sub PerformLanguageChanged()
#End Region

#Region "Property"
    Sub SetLanguage(value As ILanguage)
    ReadOnly Property Language() As ILanguage
#End Region

#Region "Events"
    Event _LanguageChanged(ByVal sender As Object, ByVal e As Core.EventArgs.LanguageChangedEventArgs)
#End Region

End Interface
End Namespace
