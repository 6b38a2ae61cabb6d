' Parses the answer for the "ez" command into t90, storing the rounded number as text, so "2" is
' kept as "2".
Namespace UPP
Public Class t90Data : Inherits uppData_nCharsValue

    Public t90 As String
    Public Sub New()
        MyBase.New(1, Enums.UppRangeCoding.DecRange)
    End Sub
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        t90 = CInt(Val(answer))
        Return t90
    End Function
    Public Overrides ReadOnly Property CMD() As String
        Get
            Return "ez"
        End Get
    End Property

End Class
End Namespace
