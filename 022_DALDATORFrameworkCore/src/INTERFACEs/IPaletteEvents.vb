' Declares the palette disposed event, its raiser OnDisposed, and a delegate with the same
' signature as that raiser.
Namespace INTERFACEs

Public Interface IPaletteEvents

  Event _EDisposed(ByVal sender As Object, ByVal e As EventArgs.PaletteChangedEventArgs)
  Sub OnDisposed(ByVal e As Core.EventArgs.PaletteChangedEventArgs)

#Region "EventDelegate"
  Delegate Sub OnDisposedDelegate(ByVal e As Core.EventArgs.PaletteChangedEventArgs)


#End Region

End Interface
End Namespace
