' Reads and writes the ADC0 channel field, bits 6-9 of the C0 register. It reuses the base parse,
' and ToSend edits the last parsed word n, so a read must be parsed before a write.
Namespace UPP
    Public Class C0Upp__ADC0CH
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return ADC0CH__x6x9
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Dim dw As UInt32 = n
            Dim ndw As String
            Dim dw2 As Integer

            ' &HFFFFFC3F clears bits 6-9 and keeps every other bit.
            dw = dw And &HFFFFFC3FUI

            dw2 = Val(newValue)
            ' Six doublings shift the code left by 6. With n = 0x8254 and code 3, clearing gives
            ' 0x8014 and the result is 0x80D4.
            dw2 = dw2 * 2
            dw2 = dw2 * 2
            dw2 = dw2 * 2
            dw2 = dw2 * 2
            dw2 = dw2 * 2
            dw2 = dw2 * 2

            dw = dw Or dw2

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
