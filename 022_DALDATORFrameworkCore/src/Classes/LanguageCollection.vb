' A list of languages with lookup by name that ignores case. Find treats a Nothing argument and
' Nothing language names as empty strings and returns the first match, or Nothing.
Namespace Classes
<Serializable(), DebuggerNonUserCode()> Public Class LanguageCollection
    Inherits List(Of INTERFACEs.ILanguage)

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Methoden"

    Public Overrides Function ToString() As String
        Return $"Count={Me.Count}"
    End Function

    Public Function Find(ByVal name As String) As INTERFACEs.ILanguage
        If name Is Nothing Then name = String.Empty
        Dim tmp As String
        For Each lng As INTERFACEs.ILanguage In Me
            tmp = lng.Name
            If tmp Is Nothing Then tmp = String.Empty
            ' Because of that mapping, Find(Nothing) matches a language whose name is Nothing or
            ' empty.
            If name.ToLower = tmp.ToLower Then Return lng
        Next
        tmp = Nothing
        Return Nothing
    End Function

#End Region 'Methoden

End Class
End Namespace
