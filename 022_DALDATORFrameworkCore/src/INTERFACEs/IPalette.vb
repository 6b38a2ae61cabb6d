' Declares a palette that can point to another IPalette implementation, takes a two-dimensional
' color byte table per Palettes value, and can be set inverted.
Option Explicit On 
Option Strict On

Imports System.Drawing
Imports System.Drawing.Imaging

Namespace INTERFACEs
Public Interface IPalette
  Inherits IPaletteProperty, IPaletteEvents, IBaseClassEx

  Sub SetPaletteImpl(ByVal vPaletteImpl As IPalette)
  Sub SetColorByteArray(ByVal vPaletteEnum As Enums.Palettes, ByVal vColorByteArray As Byte(,))
  Sub SetInverted(ByVal vInverted As Boolean)

#Region "IsIDisposableExR"
  ReadOnly Property IsDisposed() As Boolean

#End Region
End Interface
End Namespace
