' Declares a manager that loads languages from one path or several, holds them in a
' LanguageCollection and selects one directly, by thread culture or through a parameterless
' SelectLanguage. Its two events report an added language and a changed selection, both with
' LanguageChangedEventArgs.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
Public Interface ILanguageManager
    Inherits IDisposableEx

#Region "Methods"

    ReadOnly Property PathArray() As String()
    Sub [Close]()
    Function SelectLanguage() As ILanguage
    Function SelectLanguageByThreadCulture() As ILanguage
    Sub SelectLanguage(value As ILanguage)
    Sub Load(path As String)
    Sub Load(pathArray As String())

    ReadOnly Property SelectedLanguage() As ILanguage
    Sub PerformLanguageChanged()

#Region "Events"

    Event _LanguageAdded(sender As Object, e As LanguageChangedEventArgs)
    Event _SelectedLanguageChanged(sender As Object, e As LanguageChangedEventArgs)

#End Region

#Region "Collection"
    Sub Add(language As ILanguage)
    Sub AddRange(languageArray As ILanguage())
#End Region

#End Region

#Region "Properties"

    ReadOnly Property Count() As Integer
    ReadOnly Property Languages() As LanguageCollection

#End Region

End Interface
End Namespace
