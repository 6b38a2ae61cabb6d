' Sets or clears the chop enable bit, bit 15, in the last parsed FR word and returns the whole
' word as hex.
Namespace UPP
    Public Class FRUpp__CHOPEN_x15
        Inherits FRUpp_core

        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return CHOPEN_x15
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim dw As Integer = n
            Dim ndw As String
            Dim bit As Integer = 15

            ' Any nonzero or True value sets the bit. Clearing Xors it only when it is set, so
            ' 0x8003 with False becomes 0x0003.
            If newValue Then
                dw = dw Or (1 << bit)
            Else
                If (dw And (1 << bit)).Equals(1 << bit) Then
                    dw = dw Xor (1 << bit)
                Else
                    dw = dw Or (0 << bit)
                End If
            End If

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function
    End Class
End Namespace
