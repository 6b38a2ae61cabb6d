Namespace INTERFACEs
''' <summary>
''' Values are set by string name or by the integer value of an enumeration member.
''' </summary>
Public Interface ILanguageSet

#Region "Methods"
    ''' <summary>
    ''' Set the value from VB-string-name
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Sub [Set](name As String, value As String)
    ''' <summary>
    ''' Set the value from .NET-enumeration-integer-value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Sub [Set](name As Integer, value As String)
#End Region

End Interface
End Namespace
