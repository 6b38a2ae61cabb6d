Namespace UPP
    Public Class C0Upp__ADC0PGA
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return ADC0PGA__x0x3
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim res As UInt32
            Dim ndw As String

            ' And binds tighter than Or, so bits 0-3 are cleared first.
            ' With n = 0x8254 and code 5 the result is 0x8255.
            res = n And &HFFFFFFF0UI Or CInt(Val(newValue))

            ndw = UIntegerToHex(res, 8)

            Return ndw
        End Function

    End Class
End Namespace
