' Writes language texts by key.
Namespace INTERFACEs
Public Interface ILanguageSet

    ''' <summary>
    ''' Set is a VB keyword, so brackets are needed. Keys can be strings or integers.
    ''' </summary>
    Sub [Set](name As String, value As String)
    Sub [Set](name As Integer, value As String)

End Interface
End Namespace
