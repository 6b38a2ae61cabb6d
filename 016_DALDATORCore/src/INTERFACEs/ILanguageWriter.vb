' Saves language data to a file.
Namespace INTERFACEs
Public Interface ILanguageWriter

#Region "Function"
    Sub Save(fullFilename As String)
#End Region

#Region "Property"
    ''' <summary>
    ''' Reports whether a save is still running.
    ''' </summary>
    ReadOnly Property IsSaving() As Boolean
#End Region

End Interface
End Namespace
