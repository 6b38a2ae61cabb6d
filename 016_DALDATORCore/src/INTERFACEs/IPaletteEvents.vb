' Declares a disposed event, its raiser, and a delegate whose signature matches OnDisposed.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface IPaletteEvents

    Event _EDisposed(ByVal sender As Object, ByVal e As PaletteChangedEventArgs)
    Sub OnDisposed(ByVal e As PaletteChangedEventArgs)
    Delegate Sub OnDisposedDelegate(ByVal e As PaletteChangedEventArgs)

End Interface
End Namespace
