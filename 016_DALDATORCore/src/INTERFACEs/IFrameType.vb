Imports System
Imports System.Drawing.Imaging
Imports System.Drawing

Namespace INTERFACEs

    ''' <summary>
    ''' Describes the layout of a frame. BitsPerPixel and BytePerPixel give the pixel size in two
    ''' units, so 24 bits is 3 bytes. Width, Height and Size are in pixels; BufferSize and
    ''' BytesPerLine are in bytes.
    ''' </summary>
    Public Interface IFrameType
        Inherits IBaseClassEx

#Region "Name / Beschreibung"

        ' Gibt einen String zurück, der den ausgewählten FrameType im Klartext beschreibt
        ReadOnly Property Name() As String

#End Region

#Region "Interface Property Width"

        ' Breite des Images in Pixel
        ReadOnly Property Width() As Integer

#End Region

#Region "Interface Property Height"

        ' Höhe des Images in Pixel
        ReadOnly Property Height() As Integer

#End Region

#Region "Interface Property BufferSize"

        ' Speichergröße in Byte
        ReadOnly Property BufferSize() As Integer

#End Region

#Region "Interface Property Size"

        ' Größe des Images in Pixel
        ReadOnly Property Size() As System.Drawing.Size

#End Region

#Region "Interface Property PixelPerLine"

        ' Breite des Images in Pixel
        ReadOnly Property PixelPerLine() As Integer

#End Region

#Region "Interface Property BytePerPixel"

        ' Bytelänge eines Pixels
        ReadOnly Property BytePerPixel() As Integer

#End Region

#Region "Interface Property BytesPerLine"

        ' Anzahl der Bytes pro Zeile
        ReadOnly Property BytesPerLine() As Integer

#End Region

#Region "Interface Property BitsPerPixel"

        ' Bitlänge eines Pixels
        ReadOnly Property BitsPerPixel() As Integer

#End Region

#Region "Interface Property PixelFormat"

        ' Pixelformat
        ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat

#End Region

    End Interface

End Namespace
