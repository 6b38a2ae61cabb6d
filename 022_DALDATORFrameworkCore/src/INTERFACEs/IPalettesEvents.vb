' Declares the selected-palette-changed event, its raiser OnSelectedPaletteChanged, and a delegate
' with the same signature as that raiser.
Namespace INTERFACEs


Public Interface IPalettesEvents

  Event _ESelectedPaletteChanged(ByVal sender As Object, ByVal e As EventArgs.PaletteChangedEventArgs)
  Sub OnSelectedPaletteChanged(ByVal e As Core.EventArgs.PaletteChangedEventArgs)

#Region "EventDelegate"

  Delegate Sub OnSelectedPaletteChangedDelegate(ByVal e As Core.EventArgs.PaletteChangedEventArgs)

#End Region


End Interface
End Namespace
