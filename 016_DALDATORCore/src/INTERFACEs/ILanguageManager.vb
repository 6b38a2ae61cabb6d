' Manages a collection of languages. It loads them from paths, adds them, selects one and raises
' added and selection events.
Imports DALDATOR.Core.Classes
Namespace INTERFACEs
Public Interface ILanguageManager
    Inherits IDisposableEx

#Region "Property"
    ReadOnly Property PathArray() As String()
    Sub Close()

    ''' <summary>
    ''' The function overload returns a language and the Sub overload sets one.
    ''' SelectLanguageByThreadCulture chooses a language using the current thread culture.
    ''' </summary>
    Function SelectLanguage() As ILanguage
    Function SelectLanguageByThreadCulture() As ILanguage
    Sub SelectLanguage(value As ILanguage)

    ''' <summary>
    ''' Load accepts one path or an array of paths.
    ''' </summary>
    Overloads Sub Load(path As String)
    Overloads Sub Load(pathArray() As String)

    ReadOnly Property SelectedLanguage() As ILanguage
    ''' <summary>
    ''' Lets a caller trigger the language-change notification without changing the selection.
    ''' </summary>
    Sub PerformLanguageChanged()

    ''' <summary>
    '''  Tritt auf, nachdem die angegebene Sprache zur Language-Collection hinzugefügt wurde.
    ''' </summary>
    Event _LanguageAdded(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs)

    ''' <summary>
    '''  Tritt auf, nachdem SelectedLanguage-Eigenschaft geändert wurde.
    ''' </summary>
    Event _SelectedLanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs)

    Overloads Sub Add(language As ILanguage)
    Overloads Sub AddRange(languageArray() As ILanguage)

    ReadOnly Property Count() As Int32
    ''' <summary>
    ''' Looks a language up by name. Languages returns the whole collection.
    ''' </summary>
    ReadOnly Property Language(ByVal name As String) As ILanguage
    ReadOnly Property Languages() As LanguageCollection
#End Region

End Interface
End Namespace
