' Extends a draw list with a text-changed event for its draw objects and a saved draw-area size.
Namespace INTERFACEs

    Public Interface IPointStreamCommentList
        Inherits IDrawList

        Event _DrawObjectTextChanged(ByVal sender As Object, ByVal e As EventArgs.DrawObjectEventArgs)

        Property SavedDrawAreaSize() As Drawing.Size
    End Interface

End Namespace
