' Lets an object hold one ILanguage, set through SetLanguage, and announce changes through
' _LanguageChanged and PerformLanguageChanged.
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface ILanguageProperty
    Sub PerformLanguageChanged()

    Sub SetLanguage(value As ILanguage)
    ReadOnly Property Language() As ILanguage

#Region "Events"

    Event _LanguageChanged(sender As Object, e As LanguageChangedEventArgs)

#End Region

End Interface
End Namespace
