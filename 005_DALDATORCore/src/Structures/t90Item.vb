' Pairs a t90 value T with the Text that ToString returns for list display.
Namespace Structures
Public Structure t90Item
    Public T As Long
    Public Text As String
    Public Overrides Function ToString() As String
        Return Text
    End Function
    Sub New(ByVal t90 As Long, ByVal text As String)
        Me.T = t90
        Me.Text = text
    End Sub
End Structure
End Namespace
