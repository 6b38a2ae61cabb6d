' Writes the ADC0 reference code into bits 4-5 of the last parsed C0 word, keeping every other
' bit.
Namespace UPP
    Public Class C0Upp__ADC0REF
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return ADC0REF__x4x5
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Dim dw As UInt32 = n
            Dim ndw As String
            Dim dw2 As UInt32

            ' &HFFFFFFCF clears bits 4-5 and keeps every other bit.
            dw = dw And &HFFFFFFCFUI

            ' Multiplying by 16 shifts the code to bit 4. With n = 0x8254 and code 2, clearing
            ' gives 0x8244 and the result is 0x8264.
            dw2 = CInt(Val(newValue)) * 2 * 2 * 2 * 2

            dw = dw Or dw2

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
