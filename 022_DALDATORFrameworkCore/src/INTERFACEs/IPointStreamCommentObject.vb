' Describes one comment object drawn on a trend. It is a draw object with its own TextBoxMark
' editor, accept, cancel and colour buttons, two PointF anchors, a Unique flag, and calls that
' show and hide editing inside a parent control.
Namespace INTERFACEs

    Public Interface IPointStreamCommentObject

        Inherits IDrawObject

        Event _TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ReadOnly Property TextBox() As Classes.TextBoxMark
        ReadOnly Property AcceptButton() As Windows.Forms.Button
        ReadOnly Property CancelButton() As Windows.Forms.Button
        ReadOnly Property ColorButton() As Windows.Forms.Button

        Property PointToCarSystem1() As Drawing.PointF
        Property PointToCarSystem2() As Drawing.PointF
        Property Unique() As Boolean

        'Edit Comment Text
        Sub ShowEdit(ByVal parent As Windows.Forms.Control)
        Sub HideEdit()
    End Interface

End Namespace
