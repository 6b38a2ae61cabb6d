' Extends IDrawList with a text-change event and a stored draw-area Size.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface IPointStreamCommentList
    Inherits IDrawList

    Event _DrawObjectTextChanged(ByVal sender As Object, ByVal e As DrawObjectEventArgs)

    Property SavedDrawAreaSize() As Size


End Interface
End Namespace
