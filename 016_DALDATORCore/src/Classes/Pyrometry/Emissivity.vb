Option Explicit On
Option Strict On

Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes.Pyrometry
    ''' <summary>
    ''' This class holds shared helpers only. Values are emissivity in thousandths, and above 2000
    ''' or below zero the value is a code.
    ''' </summary>
    Public Class Emissivity

#Region "Emissivity Functions"
        ''' <summary>
        ''' Translates the Emissivity value (Kx1000) to a readable string
        ''' </summary>
        ''' <param name="emissivity">The Emissivity Value</param>
        ''' <returns>The String to display</returns>
        Public Shared Function FromEmissivityToText(ByVal emissivity As Int16) As String

            ' Values above 2000 carry an offset of 2000 and show as K. For example, 2950 shows as
            ' "0.950 (K)".
            If emissivity > 2000 Then
                Return Format((emissivity - 2000) / 1000, "0.000") & " (K)"
            ElseIf emissivity = -1 Then
                ' A value of -1 has a fixed display, "100.0(E) / 1.000(K)".
                Return 100.ToString("0.0") & "(E) / " & 1.ToString("0.000") & "(K)"
            ElseIf emissivity = -2 Then
                ' A value of -2 shows as "--", a placeholder with no number.
                Return "--"
            Else
                ' Every other value, including 0 and other negatives, is divided by 1000. For
                ' example, 950 shows as "0.950". The decimal separator follows the current
                ' culture.
                Return Format(emissivity / 1000, "0.000")
            End If

        End Function

#End Region

    End Class

End Namespace
