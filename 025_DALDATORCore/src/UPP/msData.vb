' Holds the 5-character decimal "ms" value; doParse divides the leading number by ten into
' Temperature, e.g. "00235" gives 23.5.
Namespace UPP
Public Class msData
    Inherits uppData_nCharsValue


    Sub New()
        MyBase.New(5, Enums.UppRangeCoding.DecRange)
    End Sub

    Public Temperature As Single

    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        Temperature = Val(answer) / 10
        Return Temperature
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "ms"
        End Get
    End Property
End Class
End Namespace
