' Declares a palette: the read-only data of IPaletteProperty plus setters for the backing palette
' reference, the colour bytes and inversion. It also inherits IPaletteEvents and IBaseClassEx.
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
Public Interface IPalette
    Inherits IPaletteProperty, IPaletteEvents, IBaseClassEx

    Sub SetPaletteImpl(ByVal vPaletteImpl As IPalette)

    Sub SetColorByteArray(ByVal vPaletteEnum As Palettes, ByVal vColorByteArray As Byte(,))
    Sub SetInverted(ByVal vInverted As Boolean)

    ''' <summary>
    ''' Colour of the palette at an index (0 to 255).
    ''' </summary>
    Default ReadOnly Property Color(ByVal vIndex As Integer) As System.Drawing.Color

    ReadOnly Property IsDisposed() As Boolean

End Interface
End Namespace
