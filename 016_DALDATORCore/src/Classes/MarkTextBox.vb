Namespace Classes
    ''' <summary>
    ''' Text box that marks (selects) its whole text when it is entered, also when it is entered by
    ''' a mouse click, so a new entry replaces the old one. Base of the number, value, input and
    ''' parameter-mask boxes.
    ''' </summary>
    Public Class MarkTextBox
        Inherits TextBox

        ''' <summary>
        ''' Set when the box is entered; the mouse click that entered it marks the text again.
        ''' </summary>
        Protected Friend _TextBoxEnter As Boolean
        ''' <summary>
        ''' Set while the box has the focus.
        ''' </summary>
        Protected Friend _Focused As Boolean

        Public Sub MarkText()
            SelectAll()
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            _TextBoxEnter = True
            MarkText()
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            _Focused = True
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If _TextBoxEnter Then
                _TextBoxEnter = False
                MarkText()
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            _Focused = False
            _TextBoxEnter = False
            MyBase.OnLostFocus(e)
        End Sub

    End Class
End Namespace
