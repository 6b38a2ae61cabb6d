' Loads language data from one or more files. It exposes the loaded text collection, name, image
' and culture.
Imports System.Globalization
Namespace INTERFACEs
Public Interface ILanguageReader

#Region "Property"
    Sub Load(fullFilename As String)
    Sub Load(fileArray As String())

    ''' <summary>
    ''' Reports whether a load is still running.
    ''' </summary>
    ReadOnly Property IsLoading() As Boolean
    ReadOnly Property Collection() As Classes.NameValueCollectionEx

    ReadOnly Property Name() As String
    ReadOnly Property Image() As Drawing.Bitmap
    ReadOnly Property CultureInfo() As CultureInfo

#End Region

End Interface
End Namespace
