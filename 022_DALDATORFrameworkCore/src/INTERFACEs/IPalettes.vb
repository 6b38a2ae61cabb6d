' Declares a palette set that can point to another IPalettes implementation. A current palette is
' chosen by enum name, by reference or by stepping to the next one, and
' PerformSelectedPaletteChanged triggers the change notification.
Imports System.Windows.Forms

Namespace INTERFACEs
Public Interface IPalettes
  Inherits IPalettesEvents, IPaletteEvents, IBaseClassEx

#Region "set and get implementation"
  Sub SetPalettesImpl(ByVal vPalettesImpl As IPalettes)
  ReadOnly Property PalettesImpl() As IPalettes

#End Region
  Sub SelectPaletteByName(ByVal vPaletteName As Enums.Palettes)
  Sub SelectPaletteByRef(ByVal vPaletteImpl As IPalette)
  Sub SelectNextPalette()
  Sub SetPalettes(ByVal vPalettes() As INTERFACEs.IPalette)
  ''' <summary>
  ''' Shows the three-color palette dialog and returns its DialogResult; User3ColorPalette exposes
  ''' that palette.
  ''' </summary>
  Function ShowUser3ColorPaletteDialog() As System.Windows.Forms.DialogResult
  ReadOnly Property User3ColorPalette() As IUser3ColorPalette
  Sub PerformSelectedPaletteChanged()
  ReadOnly Property Palettes() As INTERFACEs.IPalette()


  Default ReadOnly Property Palette(ByVal vIndex As Integer) As INTERFACEs.IPalette
  ReadOnly Property SelectedPalette() As INTERFACEs.IPalette

#Region "IIsIDisposableExR"
  ReadOnly Property IsDisposed() As Boolean
#End Region

End Interface
End Namespace
