Namespace Classes
    ''' <summary>
    ''' Text box that marks (selects) its whole text, on MarkText and whenever it gets the focus, so
    ''' a new entry replaces the old one. Base of the number, value, input and parameter-mask boxes.
    ''' </summary>
    Public Class MarkTextBox
        Inherits TextBox

        Public Sub MarkText()
            SelectAll()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            MyBase.OnGotFocus(e)
            MarkText()
        End Sub

    End Class
End Namespace
