' Pairs a t90 time in milliseconds with the label a list shows through ToString.
Namespace Structures
Public Structure t90Item

    Public T As Long
    Public Text As String

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Sub New(ByVal t90 As Long, ByVal text As String)
        Me.T = t90
        Me.Text = text
    End Sub
End Structure

End Namespace
