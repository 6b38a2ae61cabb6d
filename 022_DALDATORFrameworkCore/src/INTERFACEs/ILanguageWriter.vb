' Declares saving language text to a full filename, with an IsSaving flag.
Namespace INTERFACEs
Public Interface ILanguageWriter

#Region "Methods"
    Sub Save(fullFilename As String)

#End Region

#Region "Properties"
    ReadOnly Property IsSaving() As Boolean

#End Region

End Interface
End Namespace
