' Declares a frame format: name, width, height, Size, buffer size, per-line and per-pixel
' measures, and a System.Drawing.Imaging PixelFormat.
Option Explicit On
Option Infer On

Imports System.Drawing.Imaging

Namespace INTERFACEs
Public Interface IFrameType
    Inherits IBaseClassEx


    ReadOnly Property Name As String

    ReadOnly Property Width As Int32

    ReadOnly Property Height As Int32

    ReadOnly Property BufferSize As Int32

    ReadOnly Property Size As Size

    ReadOnly Property PixelPerLine As Int32

    ReadOnly Property BytePerPixel As Int32

    ReadOnly Property BytesPerLine As Int32

    ReadOnly Property BitsPerPixel As Int32

    ReadOnly Property PixelFormat As PixelFormat

End Interface
End Namespace
