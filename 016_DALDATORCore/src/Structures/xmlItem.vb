' Plain value types describing a named XML item, its comment and remarks, and its parameters'
' names and comments.
Namespace Structures

    Public Structure xmlItem
        Public Name As String
        Public Comment As String
        Public Remarks As String
        ''' <summary>
        ''' Nothing in a new structure until a list is assigned.
        ''' </summary>
        Public Parameters As List(Of xmlParamInfo)
    End Structure

    Public Structure xmlParamInfo
        Public Name As String
        Public Comment As String
    End Structure

End Namespace
