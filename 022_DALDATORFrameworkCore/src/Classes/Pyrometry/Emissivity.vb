' Turns a stored emissivity code into display text, where a few special values and an offset range
' select different formats.
Imports DALDATOR.Framework.Core.Enums

Namespace Classes.Pyrometry
Public Class Emissivity
    Public Shared Function FromEmissivityToText(emissivity As Short) As String

        ' Codes above 2000 carry an offset of 2000 and show as a K factor, so 2950 gives "0.950
        ' (K)"; -1 and -2 are reserved markers, and any other code is a plain value in
        ' thousandths, so 950 gives "0.950".
        If emissivity > 2000 Then
            Return Format((emissivity - 2000) / 1000, "0.000") + " (K)"
        Else
            If emissivity = -1 Then
                Return 100.ToString("0.0") + "(E) / " + 1.ToString("0.000") + "(K)"
            Else
                If emissivity = -2 Then
                    Return "--"
                Else
                    Return Format((emissivity / 1000), "0.000")
                End If
            End If
        End If
    End Function


End Class
End Namespace
