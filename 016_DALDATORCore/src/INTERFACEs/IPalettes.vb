' Declares a palette set that holds an IPalette array and exposes one SelectedPalette. The
' selection is changed by a Palettes enum value, by reference, or by stepping to the next entry.
' The selection-changed event, its raiser and a delegate come from IPalettesEvents, and a user
' three-colour palette dialog is reached through ShowUser3ColorPaletteDialog.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface IPalettes
    Inherits IPalettesEvents, IPaletteEvents, IBaseClassEx

    Sub SetPalettesImpl(ByVal vPalettesImpl As IPalettes)
    ReadOnly Property PalettesImpl() As IPalettes
    Sub SelectPaletteByName(ByVal vPaletteName As Enums.Palettes)
    Sub SelectPaletteByRef(ByVal vPaletteImpl As IPalette)
    Sub SelectNextPalette()
    Sub SetPalettes(ByVal vPalettes As IPalette())
    Function ShowUser3ColorPaletteDialog() As System.Windows.Forms.DialogResult
    ReadOnly Property User3ColorPalette() As IUser3ColorPalette
    Sub PerformSelectedPaletteChanged()

    ReadOnly Property Palettes() As IPalette()
    Default ReadOnly Property Palette(ByVal vIndex As Integer) As IPalette
    ReadOnly Property SelectedPalette() As IPalette

    ReadOnly Property IsDisposed() As Boolean

End Interface

Public Interface IPalettesEvents
    ''' <summary>
    ''' This is the same trio of event, raiser and matching delegate as in IPaletteEvents, here for
    ''' selection changes.
    ''' </summary>
    Event _ESelectedPaletteChanged(ByVal sender As Object, ByVal e As PaletteChangedEventArgs)
    Sub OnSelectedPaletteChanged(ByVal e As PaletteChangedEventArgs)
    Delegate Sub OnSelectedPaletteChangedDelegate(ByVal e As PaletteChangedEventArgs)
End Interface
End Namespace
