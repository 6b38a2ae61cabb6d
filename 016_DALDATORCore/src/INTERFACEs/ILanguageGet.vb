' Looks up language texts by name, with a fallback value.
Namespace INTERFACEs
Public Interface ILanguageGet

#Region "Function"
    ''' <summary>
    ''' Get is a VB keyword, so brackets are needed. One overload takes a string key and the other
    ''' takes an enum value.
    ''' </summary>
    Function [Get](name As String, defaultValue As String) As String
    Function [Get](name As System.Enum, defaultValue As String) As String
#End Region

End Interface
End Namespace
