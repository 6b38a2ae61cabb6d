' Writes a 3-bit code into bits 1-3 of the last parsed IX word, keeping every other bit, and
' returns the word as hex.
Namespace UPP
    Public Class Series600Sensor_IXUpp__IEX_IOUT
        Inherits IXUpp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return IEX_IOUT
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim dw As UInt32 = n
            Dim ndw As String

            ' Each of bits 1-3 is Xored off only if it is set, which clears the whole field.
            If (dw And (1 << 1)) = (1 << 1) Then
                dw = dw Xor (1 << 1)
            End If

            If (dw And (1 << 2)) = (1 << 2) Then
                dw = dw Xor (1 << 2)
            End If

            If (dw And (1 << 3)) = (1 << 3) Then
                dw = dw Xor (1 << 3)
            End If

            ' Doubling shifts the code to bit 1. With n = 0x4E and code 5, clearing gives 0x40 and
            ' the result is 0x4A; codes above 7 reach bit 4.
            dw = dw Or (2 * CInt(Val(newValue)))

            ' The whole 32-bit register value is passed on for the 8-digit hex string.
            ndw = UIntegerToHex(dw, 8)
            Return ndw

        End Function

    End Class
End Namespace
