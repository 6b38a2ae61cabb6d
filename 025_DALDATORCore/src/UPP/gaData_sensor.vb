' Turns the one-character reply to "ga" into a sensor address, stored in SensorAddress and also
' returned.
Namespace UPP
Public Class gaData_sensor
    Inherits uppData_nCharsValue


    Sub New()
        MyBase.New(1, Enums.UppRangeCoding.DecRange_ReplaceA2Null)
    End Sub

    ''' <summary>
    ''' Being Object, it is passed ByRef to Integer.TryParse; it stays Nothing until a non-null
    ''' reply arrives.
    ''' </summary>
    Public SensorAddress As Object
    Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
        If (answer Is Nothing) = False Then
            ' Each "A" becomes "0" before parsing; a reply that still fails to parse leaves
            ' address 0.
            answer = answer.Replace("A", "0")
            SensorAddress = 0
            Integer.TryParse(answer, SensorAddress)

        End If
        ' A null reply returns the earlier address unchanged.
        Return SensorAddress
    End Function
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "ga"
        End Get
    End Property
End Class
End Namespace
