' Holds the 2-character "to" flag; doParse sets PouringStreamModeOn only when the answer is
' exactly "01", so "00" or any other text means off.
Namespace UPP
Public Class toData
    Inherits uppData_nCharsValue

    Sub New()
        MyBase.New(2, Enums.UppRangeCoding.DecRange)
    End Sub

    Public PouringStreamModeOn As Boolean
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        PouringStreamModeOn = (answer = "01")
        Return PouringStreamModeOn
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "to"
        End Get
    End Property
End Class
End Namespace
