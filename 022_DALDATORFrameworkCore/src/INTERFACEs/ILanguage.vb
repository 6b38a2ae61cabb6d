' Combines reading, lookup, writing and setting of language text with a file list; the
' ExpandableObjectConverter lets property grids expand the object.
Namespace INTERFACEs
<System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Interface ILanguage
    Inherits ILanguageReader, ILanguageGet, ILanguageWriter, ILanguageSet

#Region "Properties"
    ReadOnly Property FileArray() As String()
#End Region

End Interface
End Namespace
