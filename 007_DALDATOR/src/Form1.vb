''' <summary>
''' Subscribes to MaskedTextBox1's rejected-input event with a handler that does nothing.
''' </summary>
Public Class Form1

    Private Sub MaskedTextBox1_MaskInputRejected(ByVal sender As Object, ByVal e As System.Windows.Forms.MaskInputRejectedEventArgs) Handles MaskedTextBox1.MaskInputRejected

    End Sub
End Class
