' Extends IDrawObject with two PointF positions, a Boolean Unique flag and a text-change event. It
' also exposes an edit UI made of a MarkTextBox and three buttons, shown under a parent Control
' and hidden again.
Imports DALDATOR.Core.Classes
Imports System.Windows.Forms
Imports System.Drawing

Namespace INTERFACEs
Public Interface IPointStreamCommentObject
    Inherits IDrawObject

    Event _TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Property PointToCarSystem1() As PointF
    Property PointToCarSystem2() As PointF
    Property Unique() As Boolean

    ReadOnly Property TextBox() As MarkTextBox
    ReadOnly Property AcceptButton() As Button
    ReadOnly Property CancelButton() As Button
    ReadOnly Property ColorButton() As Button

    Sub ShowEdit(ByVal parent As Control)
    Sub HideEdit()

End Interface
End Namespace
