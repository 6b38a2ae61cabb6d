' A read-only view of a palette: name and ID, a two-dimensional Byte array, separate red, green
' and blue Byte arrays, an inversion flag, an image and an index Range.
Imports DALDATOR.Core.Structures
Imports System.Drawing

Namespace INTERFACEs
Public Interface IPaletteProperty

    ReadOnly Property PaletteImpl() As IPalette

    ReadOnly Property IsDisposed() As Boolean

    ReadOnly Property Name As String
    ReadOnly Property NameID As String

    ReadOnly Property ColorByteArray() As Byte(,)

    ReadOnly Property Inverted() As Boolean

    ReadOnly Property Image() As Bitmap

    ReadOnly Property ColorIndexRange() As Range

    ReadOnly Property RedArray() As Byte()
    ReadOnly Property GreenArray() As Byte()
    ReadOnly Property BlueArray() As Byte()

End Interface
End Namespace
