' Holds the 6-character decimal "rw" raw value; doParse takes Val of the answer into RawValue,
' e.g. "001234" gives 1234.
Namespace UPP
Public Class rwData
    Inherits uppData_nCharsValue


    Sub New()
        MyBase.New(6, Enums.UppRangeCoding.DecRange)
    End Sub

    Public RawValue As Integer
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        RawValue = Val(answer)

        Return RawValue
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "rw"
        End Get
    End Property
End Class
End Namespace
