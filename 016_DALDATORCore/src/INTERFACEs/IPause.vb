' Declares pausing: a read-write Paused flag that can also be set through SetPaused, a
' PauseRequired flag, and four events, the first of which passes a CancelEventArgs whose Cancel
' flag handlers can set.
Imports System.ComponentModel
Imports DALDATOR.Core.EventArgs
Namespace INTERFACEs
Public Interface IPause


    Inherits IDisposableEx

    Property Paused() As Boolean
    ReadOnly Property PauseRequired As Boolean
    Sub SetPaused(ByVal value As Boolean)
    Sub SetStatePause()

    Event _PauseBegin(ByVal sender As Object, ByVal e As CancelEventArgs)
    Event _PauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _Paused(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _PauseEnd(ByVal sender As Object, ByVal e As System.EventArgs)

End Interface
End Namespace
