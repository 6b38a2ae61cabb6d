' Exposes read-only palette state: the implementation it points to, name and name ID, disposal,
' inversion, the two-dimensional color byte table, a bitmap, a color index range and separate red,
' green and blue byte arrays.
Namespace INTERFACEs

Public Interface IPaletteProperty

  ReadOnly Property PaletteImpl() As IPalette
  ReadOnly Property IsDisposed() As Boolean
  ReadOnly Property Name() As String
  ReadOnly Property NameID() As String
  ReadOnly Property ColorByteArray() As Byte(,)
  ReadOnly Property Inverted() As Boolean

  ReadOnly Property Image() As System.Drawing.Bitmap
  ReadOnly Property ColorIndexRange() As Structures.Range
  ReadOnly Property RedArray() As Byte()
  ReadOnly Property GreenArray() As Byte()
  ReadOnly Property BlueArray() As Byte()
End Interface
End Namespace
