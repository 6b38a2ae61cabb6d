' Declares read-only views of a bitmap's size and pixel format, Locked and BottomTop flags, a
' writable Name and a link to an IBitmapEx implementation.
Imports System.Drawing.Imaging

Namespace INTERFACEs
    Public Interface IBitmapExProperty

        ReadOnly Property Bitmap() As System.Drawing.Bitmap
        ReadOnly Property Width() As Integer
        ReadOnly Property Height() As Integer
        ReadOnly Property Size() As System.Drawing.Size
        Property Name() As String
        ReadOnly Property Locked() As Boolean
        ReadOnly Property PixelFormat() As PixelFormat
        ReadOnly Property BottomTop() As Boolean
        ReadOnly Property BitmapExImpl() As IBitmapEx

    End Interface
End Namespace
