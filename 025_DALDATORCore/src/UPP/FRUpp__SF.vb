Namespace UPP
    Public Class FRUpp__SF
        Inherits FRUpp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return SF__x0x6
        End Function

        Public Overrides Function ToSend(newValue As Object) As String
            Dim res As UInt32
            Dim ndw As String

            ' &HFFFFFF80 clears bits 0-6. The new factor then goes unshifted
            ' into the low seven bits, so 127 gives 0x7F.
            res = n And &HFFFFFF80UI
            res = res Or CInt(Val(newValue))

            ndw = UIntegerToHex(res, 8)

            Return ndw
        End Function

    End Class
End Namespace
