' Turns a Keys value into a shortcut label by splitting the enum's comma-separated text, dropping
' spaces and joining the parts with plus signs.
Imports System.Windows.Forms

Namespace Classes
Public Class KeyboardEx

  Public Shared Function GetShortCutKeyString(ByVal vShortCutKeys As Keys) As String

    ' Keys.None gives Nothing, not an empty string.
    If vShortCutKeys = Keys.None Then Return Nothing

    Dim vShortCutKeysString As String = vShortCutKeys.ToString
    Dim vShortCuts As String()
    vShortCuts = vShortCutKeysString.Split(",")

    If vShortCuts Is Nothing Then Return Nothing
    If vShortCuts.Length = 0 Then Return Nothing

    Dim vStr As String = Nothing
    For Each vShortCut In vShortCuts
      If Not String.IsNullOrEmpty(vShortCut) Then
        vShortCut = vShortCut.Replace(" ", Nothing)

        If [String].IsNullOrEmpty(vStr) Then
          vStr = vShortCut
        Else
          vStr = [String].Concat(vStr, "+", vShortCut)
        End If
      End If
    Next

    If Not String.IsNullOrEmpty(vStr) Then
      ' Keys.Control Or Keys.S prints as "S, Control", so the result is "S+Control" and then
      ' "S+Ctrl".
      vStr = vStr.Replace("Control", "Ctrl")
    End If

    Return vStr

  End Function

End Class
End Namespace
