' Shared helpers that create, reuse, clear, copy, scale, decode and dispose GDI+ bitmaps, taking
' bitmaps ByRef so a helper can replace or null out the caller's variable. Create reuses a bitmap
' that already has the requested size and format, clearing it to black; otherwise it disposes the
' old one through Delete and allocates a new one. The private Copy serves the public Copy
' overloads and picks a path from BitmapCopyMode: memory copies move raw bytes through
' BitmapBufferEx, trimmed to the length that Resize computes, while graphics copies draw the
' source scaled onto the destination. Shared events are raised when Create allocates, when any
' Copy finishes and when Delete disposes.
Imports DALDATOR.Core.Enums
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Namespace Classes
Partial Public Class BitmapEx

#Region " Public Events "
    ''' <summary>
    ''' Being Shared, these events have no sender, and a handler hears the calls made by every user
    ''' of the class.
    ''' </summary>
    Public Shared Event _EBitmapCreated(ByVal e As System.EventArgs)
    Public Shared Event _EBitmapCopyed(ByVal e As System.EventArgs)
    Public Shared Event _EBitmapDeleted(ByVal e As System.EventArgs)

#End Region

#Region " Bitmap Resource Life "
    Public Overloads Shared Function Copy(ByRef vBitmap As Bitmap) As Bitmap
        ' The returned bitmap is a new object that the caller must dispose, and the source is left
        ' as it was.
        Copy = New Bitmap(vBitmap)
    End Function

    Public Overloads Shared Function Create(ByRef vBitmap As Bitmap, ByVal vSize As Size, ByVal vPixelFormat As PixelFormat) As Bitmap
        ' Reuse path: an existing 400x300 24bpp bitmap asked for at 400x300 24bpp is cleared to
        ' black and returned without allocating, so no Created event is raised.
        If (Not IsEmptyOrNull(vBitmap)) AndAlso (vBitmap.Width = vSize.Width) AndAlso (vBitmap.Height = vSize.Height) AndAlso (vBitmap.PixelFormat = vPixelFormat) Then
            Clear(vBitmap, Drawing.Color.Black)
            Return vBitmap
        End If

        Delete(vBitmap)

        ' Assigning the ByRef parameter also updates the caller's variable, so the argument and
        ' the return value refer to the same new bitmap.
        vBitmap = New Bitmap(vSize.Width, vSize.Height, vPixelFormat)

        'Raise the BitmapCreated
        RaiseEvent _EBitmapCreated(System.EventArgs.Empty)

        Return vBitmap
    End Function

    Public Overloads Shared Sub Clear(ByRef vBitmap As Bitmap, ByVal vColor As Color)
        ' GDI+ cannot draw on indexed pixel formats, so this fails for them.
        Dim graphicsObject As Graphics = Graphics.FromImage(vBitmap)

        'Whipout the current bitmap
        graphicsObject.Clear(vColor)

        'Remove the Reference of the Graphics Created
        graphicsObject.Dispose()
        graphicsObject = Nothing
    End Sub
    Public Overloads Shared Function ToBitmap(ByVal vByteArray() As Byte) As Bitmap
        ' Image.FromStream needs its stream for as long as the image lives, so the pixels are
        ' copied into a new Bitmap before both Using blocks dispose their objects.
        Using vMemoryStream As MemoryStream = New MemoryStream(vByteArray)
            Using vImage As Image = Drawing.Image.FromStream(vMemoryStream)
                Return New Bitmap(vImage)
            End Using
        End Using
    End Function

    Public Overloads Shared Function ReduceBitmap(ByVal vOriginal As Bitmap, ByVal vReducedWidth As Integer, _
      ByVal vReducedHeight As Integer) As Bitmap

        ' The target keeps the source pixel format, and the aspect ratio is not preserved: 800x600
        ' reduced to 200x200 is stretched.
        Dim vReducedBitmap As Bitmap = New Bitmap(vReducedWidth, vReducedHeight, vOriginal.PixelFormat)


        Using graphicsHandle As Drawing.Graphics = Drawing.Graphics.FromImage(vReducedBitmap)
            graphicsHandle.InterpolationMode = InterpolationMode.HighQualityBicubic

            ' The whole source rectangle maps onto the whole target, so the entire image is scaled
            ' and nothing is cropped.
            graphicsHandle.DrawImage(vOriginal, New Rectangle(0, 0, vReducedWidth, vReducedHeight), _
      New Rectangle(0, 0, vOriginal.Width, vOriginal.Height), GraphicsUnit.Pixel)
        End Using

        Return vReducedBitmap


    End Function

#End Region

#Region " Bitmap Copy Overloads "
    Public Overloads Shared Sub Copy(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByRef vSize As Drawing.Size, ByVal vCopyMode As BitmapCopyMode)
        Copy(vSourceBitmap, Nothing, vDestBitmap, vSize, Nothing, vCopyMode)
    End Sub
    Public Overloads Shared Sub Copy(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, ByRef vSize As Drawing.Size, ByRef vGrapchics As Graphics)
        Copy(vSourceBitmap, Nothing, vDestBitmap, vSize, vGrapchics, BitmapCopyMode.Graphics)
    End Sub
    Public Overloads Shared Sub Copy(ByRef vSourceArrayByte() As Byte, ByRef vDestBitmap As Bitmap, ByVal vSize As Drawing.Size)
        Copy(Nothing, vSourceArrayByte, vDestBitmap, vSize, Nothing, BitmapCopyMode.ByteArray)
    End Sub
    Private Overloads Shared Sub Copy(ByRef vSourceBitmap As Bitmap, ByRef vSourceByteArray() As Byte, ByRef vDestBitmap As Bitmap, _
      ByVal vSize As Size, ByVal vGraphics As Graphics, ByVal vCopyMode As BitmapCopyMode)
        Dim vSourceBuffer As Byte()
        Dim vGraphicsCreated As Boolean
        Dim vTempBitmap As Bitmap

        Select Case vCopyMode

            ' This matches whenever the ByMemory bit is set, because vCopyMode Or ByMemory then
            ' equals vCopyMode. ByMemory Or DrawFrame therefore lands here, and since the first
            ' matching Case wins, a mode with both ByMemory and Graphics set takes this path.
            Case (vCopyMode Or BitmapCopyMode.ByMemory)
                If IsEmptyOrNull(vSourceBitmap) Then
                    Throw New Exception("Source bitmap does not exists")
                End If

                ' A size of (-12345, -12345) makes the copy take the source's own size.
                If vSize = New Size(-12345, -12345) Then
                    vSize = vSourceBitmap.Size
                End If

                Create(vDestBitmap, vSize, vSourceBitmap.PixelFormat)

                Using vSourceBufferEx As New BitmapBufferEx
                    vSourceBufferEx.Open(vSourceBitmap)
                    vSourceBuffer = vSourceBufferEx.Read()
                    Using vDestBufferEx As New BitmapBufferEx
                        vDestBufferEx.Open(vDestBitmap)
                        Dim vDestSizeBuffer As Byte() = Nothing
                        ' Resize gives the destination's padded byte length, and a longer source
                        ' buffer is cut to it. Example: 100x100 24bpp is 30000 bytes, while a
                        ' 50x50 destination is 152*50 = 7600 bytes. Only the leading bytes are
                        ' kept, so the rows are not rescaled.
                        Resize(vDestSizeBuffer, vDestBitmap)
                        If vDestSizeBuffer IsNot Nothing AndAlso vSourceBuffer IsNot Nothing AndAlso vSourceBuffer.Length > vDestSizeBuffer.Length Then
                            Array.Resize(vSourceBuffer, vDestSizeBuffer.Length)
                        End If
                        vDestSizeBuffer = Nothing
                        vDestBufferEx.Write(vSourceBuffer)
                        vDestBufferEx.Close()
                    End Using
                    vSourceBufferEx.Close()
                    vSourceBuffer = Nothing
                End Using

                If (vCopyMode And BitmapCopyMode.DrawFrame) <> 0 Then
                    vGraphics = Graphics.FromImage(vDestBitmap)
                    ' The size is reduced by one because DrawRectangle covers width+1 pixels, and
                    ' this keeps the frame inside the bitmap.
                    vGraphics.DrawRectangle(Pens.Orange, New Rectangle(New Drawing.Point(0, 0), vSize - New Size(1, 1)))
                    vGraphics.Dispose()
                    vGraphics = Nothing
                End If

            Case (vCopyMode Or BitmapCopyMode.Graphics)
                If IsEmptyOrNull(vSourceBitmap) Then
                    Throw New Exception("Source bitmap does not exists")
                End If

                If vSize = New Size(-12345, -12345) Then
                    vSize = vSourceBitmap.Size
                End If

                vGraphicsCreated = False
                ' A caller-supplied Graphics is drawn on as given: the destination bitmap is not
                ' created, and that Graphics is not disposed here.
                If vGraphics Is Nothing Then
                    Create(vDestBitmap, vSize, vSourceBitmap.PixelFormat)
                    vGraphics = Graphics.FromImage(vDestBitmap)
                    vGraphicsCreated = True
                End If

                ' DrawImage scales the source to fill vSize.
                vGraphics.DrawImage(vSourceBitmap, New Rectangle(New Drawing.Point(0, 0), vSize))
                If (vCopyMode And BitmapCopyMode.DrawFrame) <> 0 Then
                    vGraphics.DrawRectangle(Pens.Red, New Rectangle(New Drawing.Point(0, 0), vSize - New Size(1, 1)))
                End If
                If vGraphicsCreated Then
                    vGraphics.Dispose()
                    vGraphics = Nothing
                End If

                '===================================================================================================
            Case BitmapCopyMode.NewBitmap
                ' The new copy is built before the old destination is disposed, so passing the
                ' same bitmap as source and destination still works.
                vTempBitmap = vDestBitmap
                vDestBitmap = New Bitmap(vSourceBitmap)
                Delete(vTempBitmap)

                '===================================================================================================
            Case BitmapCopyMode.ByteArray

        End Select

        'Raise the Bitmap Copyed event
        RaiseEvent _EBitmapCopyed(System.EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' A null reference or a bitmap whose format is Undefined is only set to Nothing, and no
    ''' Deleted event is raised.
    ''' </summary>
    Public Overloads Shared Sub Delete(ByRef vBitmap As Bitmap)
        If IsEmptyOrNull(vBitmap) Then
            vBitmap = Nothing
            Exit Sub
        End If
        vBitmap.Dispose()
        vBitmap = Nothing

        'Raise the BitmapDeleted
        RaiseEvent _EBitmapDeleted(System.EventArgs.Empty)
    End Sub
#End Region

#Region " Bitmap Support "

    Public Overloads Shared Sub Resize(ByRef vBuffer() As Byte, ByRef vBitmap As Bitmap)
        Dim vSize As Integer
        Dim vPixelCount As Integer
        Dim vPixelByteCount As Integer

        ' Clearing the reference first makes Array.Resize allocate a fresh zero-filled array
        ' instead of keeping the old contents.
        vBuffer = Nothing
        If IsEmptyOrNull(vBitmap) Then
            Exit Sub
        End If

        With vBitmap
            'Ready to adapt the buffer to the bitmap
            'need to rent the size in bytes of each pixel 
            'using cast (int) pixelformatfrombitmapformatbpp
            'Bitmap Format 1-4-8-16-24-32-48-63-64-128-256-512-1024
            'the drawing pixel format rappresent the number of bit needs to rappr
            'the color
            vPixelByteCount = 3
            ' A bitmap of width zero keeps the default of 3 bytes per pixel, which has no effect
            ' because the size then comes out as 0.
            If (vBitmap.Width > 0) Then
                ' The bits per pixel are divided by 8, so 24bpp gives 3 bytes and 32bpp gives 4.
                vPixelByteCount = CInt(Drawing.Image.GetPixelFormatSize(vBitmap.PixelFormat) / 8)
            End If

            'And if this drawing pixel format is equal to 24 we are ok 24/8=3 byte for each pixel
            'in 16 bit colordepth ,2 byte for each pixel
            vPixelCount = .Width * .Height
            ' Each row is rounded up to a multiple of 4 bytes, as GDI+ strides are: width 101 at 3
            ' bytes is 303, padded to 304, times the height.
            vSize = (((.Width * vPixelByteCount) + 3) \ 4) * 4 * .Height
            Array.Resize(vBuffer, vSize)
        End With
    End Sub


    ''' <summary>
    ''' A bitmap whose PixelFormat reads Undefined counts as empty, just like Nothing.
    ''' </summary>
    Public Overloads Shared Function IsEmptyOrNull(ByRef vBitmap As Bitmap) As Boolean
        IsEmptyOrNull = True

        If vBitmap Is Nothing Then

        ElseIf vBitmap.PixelFormat = Imaging.PixelFormat.Undefined Then

        Else
            IsEmptyOrNull = False
        End If
    End Function
    Public Overloads Shared Function IsNotEmptyOrNull(ByRef vBitmap As Bitmap) As Boolean
        IsNotEmptyOrNull = Not IsEmptyOrNull(vBitmap)
    End Function
#End Region

End Class
End Namespace
