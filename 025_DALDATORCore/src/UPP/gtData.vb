' Holds the 3-character decimal "gt" value; doParse reads it with Integer.Parse into the Single
' Tint, e.g. "025" gives 25.
Namespace UPP
Public Class gtData
    Inherits uppData_nCharsValue


    Sub New()
        MyBase.New(3, Enums.UppRangeCoding.DecRange)
    End Sub

    Public Tint As Single

    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        Tint = Integer.Parse(answer)
        Return Tint
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "gt"
        End Get
    End Property
End Class
End Namespace
