' Parses the 4-character hex answer of the "ut" command into a number, or into "OFF" for one
' reserved answer.
Imports System.Convert
Imports DALDATOR.Core.Enums

Namespace UPP
Public Class utData : Inherits uppData_nCharsValue
    Public ut As String
    Sub New()
        MyBase.New(4, UppRangeCoding.HexRange)
    End Sub
    Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object

        If answer = "FF9D" Then
            ut = "OFF"
        Else
            ut = ""
            ' Answers starting with F are negative 16-bit values; the FFFF prefix sign-extends
            ' them for ToInt32, e.g. "FFF6" gives -10.
            If answer?.StartsWith("F") Then answer = "FFFF" & answer
            ut = ToInt32(answer, 16)
        End If
        Return ut
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "ut"
        End Get
    End Property

End Class
End Namespace
