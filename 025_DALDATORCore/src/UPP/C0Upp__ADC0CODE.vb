' Sets or clears the output-coding bit, bit 10, in the last parsed C0 word and returns the whole
' word as hex.
Namespace UPP
    Public Class C0Upp__ADC0CODE
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return ADC0CODE__x10
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Const cBit10 As Integer = 1 << 10

            Dim dw As Integer = n
            Dim ndw As String

            ' Any nonzero or True value sets the bit. With n = 0x8254 and 1, the result is 0x8654.
            If newValue Then
                dw = dw Or cBit10
            Else
                ' Xor clears the bit only when it is set; otherwise the word is left as it is.
                If (dw And (cBit10)).Equals(cBit10) Then
                    dw = dw Xor cBit10
                Else
                    dw = dw Or (0 << 15)
                End If
            End If

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
