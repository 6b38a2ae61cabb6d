' Parses the answer into IOUT_Option and builds its command name from the output index set at
' construction.
Namespace UPP

    Public Class asData : Inherits uppData_nCharsValue

        ''' <summary>OUTPUT MODE</summary>
        Public IOUT_Option As Integer
        Public Sub New()
            Me.New(0)
        End Sub
        Public Sub New(ByVal nOUT As Integer)
            MyBase.New(1, Enums.UppRangeCoding.DecRange)
            __nOUT = nOUT
        End Sub
        Public __nOUT As Integer = 0
        Protected Friend Overrides Function doParse(ByVal answer As String, ByVal sLength As Integer) As Object
            ' Val gives 0 for an answer without a leading number.
            IOUT_Option = Val(answer)
            Return IOUT_Option
        End Function
        Public Overrides ReadOnly Property CMD() As String
            Get
                ' Index 0 gives "as"; index 3 gives "ass3".
                If __nOUT > 0 Then
                    Return "ass" & __nOUT
                Else
                    Return "as"
                End If
            End Get
        End Property

    End Class

End Namespace
