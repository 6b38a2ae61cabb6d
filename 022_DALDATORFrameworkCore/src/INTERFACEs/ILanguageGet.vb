Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs
''' <summary>
''' Both lookups take a defaultValue. One is keyed by a string name containing a dot, the other by
''' an enum member.
''' </summary>
Public Interface ILanguageGet

#Region "Methods"
    ''' <summary>
    ''' Return it value from a name wich contain a dot
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function [Get](name As String, defaultValue As String) As String
    ''' <summary>
    ''' Return it value from a enumeration name
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function [Get](name As [Enum], defaultValue As String) As String
#End Region

End Interface
End Namespace
