' Declares a disposable object that can be paused. Paused is set through the property or through
' SetPaused, PauseRequired is read-only, and four events surround the pause.
Namespace INTERFACEs

    Public Interface IPause
        Inherits IDisposableEx

        Property Paused() As Boolean
        ReadOnly Property PauseRequired() As Boolean
        Sub SetPaused(ByVal value As Boolean)
        Sub SetStatePause()

        ''' <summary>
        ''' Only _PauseBegin carries CancelEventArgs, so its handlers can set Cancel.
        ''' </summary>
        Event _PauseBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Event _PauseEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Event _PauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Event _Paused(ByVal sender As Object, ByVal e As System.EventArgs)
    End Interface

End Namespace
