' Sets or clears bit 11 of the last parsed C0 word to choose the PGA output common-mode level.
Namespace UPP
    Public Class C0Upp__AMP_CM
        Inherits C0Upp_core
        Protected Friend Overrides Function doParse(answer As String, sLength As Integer) As Object
            MyBase.doParse(answer, sLength)
            Return AMP_CM_x11
        End Function

        Public Overrides Function ToSend(newValue As Object) As String

            Dim dw As Integer = n
            Dim ndw As String

            ' Any nonzero value sets the bit, so n = 0x8254 with 1 gives 0x8A54. A clear bit stays
            ' clear when the value is zero.
            If newValue Then
                dw = dw Or (1 << 11)
            Else
                If (dw And (1 << 11)).Equals(1 << 11) Then
                    dw = dw Xor (1 << 11)
                End If
            End If

            ndw = UIntegerToHex(dw, 8)

            Return ndw
        End Function

    End Class
End Namespace
