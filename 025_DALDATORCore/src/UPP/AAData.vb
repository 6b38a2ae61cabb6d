' Turns the one-character decimal reply to "AA" into the Enabled field and returns that value.
Namespace UPP
Public Class AAData
    Inherits uppData_nCharsValue
    Sub New()
        MyBase.New(1, Enums.UppRangeCoding.DecRange)
    End Sub
    Public Enabled As Integer
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        'DALDATOR M Pyrometer Version 3.1 gave AA0
        'DALDATOR NP Pyrometer Version 5.11 gave 0

        If answer = "1" Then
            ' An Integer set to True holds -1, so only the reply "1" gives -1; any other reply
            ' gives 0.
            Enabled = True
        Else
            Enabled = False
        End If
        Return Enabled
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "AA"
        End Get
    End Property

End Class
End Namespace
