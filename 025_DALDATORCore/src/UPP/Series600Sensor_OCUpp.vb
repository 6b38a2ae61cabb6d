' Base for commands whose answer carries no value. It sends the OC command, checks the answer with
' the inherited rule, and parses nothing. FC, GC, ZC and re reuse it with another command name.
Imports DALDATOR.Core.Enums

Namespace UPP
    Public Class Series600Sensor_OCUpp
        Inherits uppData_nCharsValue
        Public Sub New()
            MyBase.New(0, UppRangeCoding.None)
        End Sub
        Protected Friend Overrides Function bAnswerOk_upp(answer As String, shouldLength As Integer) As Boolean
            Return MyBase.bAnswerOk_upp(answer, shouldLength)
        End Function
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            Return Nothing
        End Function

        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "OC"
            End Get
        End Property

    End Class
End Namespace
