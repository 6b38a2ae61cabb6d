' Sets or clears the ADC0 enable bit, bit 15, in the last parsed C0 word, leaving all other bits
' unchanged.
Namespace UPP
    Public Class C0Upp__ADC0EN
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return ADC0EN_x15
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Dim dw As Integer = n
            Dim ndw As String

            If newValue Then
                dw = dw Or (1 << 15)
            Else
                ' Clearing uses Xor only on a set bit. With n = 0x8254 and False, the result is
                ' 0x0254.
                If (dw And (1 << 15)).Equals(1 << 15) Then
                    dw = dw Xor (1 << 15)
                Else
                    dw = dw Or (0 << 15)
                End If
            End If

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
