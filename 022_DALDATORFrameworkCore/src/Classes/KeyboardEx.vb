' Turns a Keys shortcut value into display text by joining the flag names from Keys.ToString with
' "+" and shortening "Control" to "Ctrl".
Namespace Classes
Public Class KeyboardEx

    Public Shared Function GetShortCutKeyString(vShortCutKeys As Keys) As String
        ' A value with no keys returns Nothing rather than the text "None".
        If vShortCutKeys = System.Windows.Forms.Keys.None Then Return Nothing

        Dim ret As String = vShortCutKeys.ToString

        'get key words in use
        Dim keys() As String
        ' A combined value formats as, for example, "S, Control"; splitting and stripping spaces
        ' gives "S+Control", and the final replace turns it into "S+Ctrl".
        keys = ret.Split(New Char() {","c})
        If keys Is Nothing Then Return Nothing
        If keys.Length = 0 Then Return Nothing

        'null => creating final string to return
        Dim result As String = Nothing

        'build return string by user
        For Each key As String In keys
            If Not String.IsNullOrEmpty(key) Then
                key = key.Replace(" ", Nothing)
                key = key
                If String.IsNullOrEmpty(result) Then
                    result = key
                Else
                    result = result & "+" & key
                End If
            End If
        Next

        'change word to your language
        If Not String.IsNullOrEmpty(result) Then
            result = result.Replace("Control", "Ctrl")
        End If

        Return result
    End Function
End Class
End Namespace
