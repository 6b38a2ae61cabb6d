' Writes the averaging factor into bits 8-13 of the last parsed FR register word, keeping the
' other bits.
Namespace UPP
    Public Class FRUpp__AF
        Inherits FRUpp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return AF__x13x8
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim res As UInt32
            Dim n2 As Integer
            Dim ndw As String

            res = n
            ' &HFFFFC0FF clears the averaging factor in bits 8-13 and keeps every other bit.
            res = res And &HFFFFC0FFUI

            n2 = Val(newValue)

            ' Eight doublings shift the factor left by 8. With n = 0 and 63 the result is 0x3F00,
            ' and factors above 63 reach bit 14 and higher.
            For i As Integer = 1 To 8
                n2 = n2 * 2
            Next

            res = res Or n2

            ndw = UIntegerToHex(res, 8)

            Return ndw
        End Function

    End Class
End Namespace
