' Defines the "AD" command, which expects a one-character decimal reply.
Namespace UPP
Public Class ADData
    Inherits uppData_nCharsValue
    Sub New()
        ' Same one-character decimal reply format as AAData.
        MyBase.New(1, Enums.UppRangeCoding.DecRange)
    End Sub
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        ' The reply is ignored: the result is always 0 and no state is kept.
        Return 0
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "AD"
        End Get
    End Property

End Class
End Namespace
