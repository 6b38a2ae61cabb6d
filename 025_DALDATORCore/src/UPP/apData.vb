' Parses the answer for the "ap" command into IOUT_PRIO and returns it as the parsed value.
Namespace UPP

    Public Class apData : Inherits uppData_nCharsValue

        ''' <summary>IOUT_PRIO</summary>
        Public IOUT_PRIO As Integer
        Public Sub New()
            MyBase.New(2, Enums.UppRangeCoding.DecRange)
        End Sub
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            ' Val reads the leading number; an answer without one gives 0.
            IOUT_PRIO = Val(answer)
            Return IOUT_PRIO
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                Return "ap"
            End Get
        End Property

    End Class

End Namespace
