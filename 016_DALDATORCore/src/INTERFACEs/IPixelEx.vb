' Declares a pixel with Byte R, G, B and Brightness values, an index and an X, Y position; it is
' comparable against PixelEx values and disposable.
Imports DALDATOR.Core.Structures
Imports System

Namespace INTERFACEs
Public Interface IPixelEx
    Inherits IComparable(Of PixelEx), IDisposable


    Sub SetBrightness(ByVal value As Byte)


    ReadOnly Property R() As Byte
    ReadOnly Property G() As Byte
    ReadOnly Property B() As Byte
    ReadOnly Property Brightness() As Byte
    ReadOnly Property Index() As Integer
    ReadOnly Property X() As Integer
    ReadOnly Property Y() As Integer

End Interface
End Namespace
