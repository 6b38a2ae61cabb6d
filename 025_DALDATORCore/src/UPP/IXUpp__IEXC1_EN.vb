' Sets or clears bit 7 of the last parsed IX register word, the field IXUpp_core reads as
' IEXC1_EN, and returns the word as hex.
Namespace UPP
    Public Class IXUpp__IEXC1_EN
        Inherits IXUpp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return IEXC1_EN
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Dim ndw As String
            Dim dw As Integer = n

            ' Any nonzero or True value sets the bit. With n = 0x00C0, False Xors bit 7 off and
            ' gives 0x0040.
            If newValue Then
                dw = dw Or (1 << 7)
            Else
                If (dw And (1 << 7)).Equals(1 << 7) Then
                    dw = dw Xor (1 << 7)
                Else
                    dw = dw Or (0 << 7)
                End If
            End If

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
