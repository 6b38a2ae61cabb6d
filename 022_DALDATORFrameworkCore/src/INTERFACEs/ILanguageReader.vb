' Declares loading a language from one file or several files. The loaded language then exposes its
' name, image, culture and name-value entries, and IsLoading reports when a load is in progress.
Imports System.Globalization
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs
Public Interface ILanguageReader

#Region "Methods"

    ' Loads an ILanguage from the specified full filename as string
    Sub Load(fullFilename As String)
    Sub Load(fileArray As String())

#End Region

#Region "Properties"

    ReadOnly Property IsLoading() As Boolean
    ReadOnly Property Collection() As NameValueCollectionEx
    ReadOnly Property Name() As String
    ReadOnly Property Image() As Bitmap
    ReadOnly Property CultureInfo() As CultureInfo

#End Region

End Interface
End Namespace
