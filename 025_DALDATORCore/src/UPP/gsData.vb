' Holds the 4-character decimal "gs" value; doParse stores the answer in Tint_roh via
' Integer.Parse, so non-digit answers throw.
Namespace UPP
Public Class gsData
    Inherits uppData_nCharsValue


    Sub New()
        MyBase.New(4, Enums.UppRangeCoding.DecRange)
    End Sub

    Public Tint_roh As Integer
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        Tint_roh = Integer.Parse(answer)
        Return Tint_roh
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "gs"
        End Get
    End Property
End Class
End Namespace
