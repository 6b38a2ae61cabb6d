Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Classes

  ''' <summary>
  ''' Locks a bitmap's pixels and copies them to a managed byte array and back. Open and Close
  ''' bracket the lock, and each Open needs a Close before the next one.
  ''' </summary>
  Public Class BitmapBufferEx : Implements IDisposable

    'The locked bitmap data.
    Private _vBitmapData As BitmapData
    'The buffered bitmap.
    Private _vBitmap As Bitmap
    'The graphics of the buffered bitmap.
    Private _vGraphics As Graphics
    'The bytes of the buffered bitmap.
    Private _vBuffer() As Byte
    'Indicatates, if the bitmap buffer is open.
    Private _vIsOpen As Boolean
    'Indicatates, if the bitmap buffer is busy.
    Private _vIsBusy As Boolean

    Private Const ConstMsgBufferIsOpened As String = "Bitmap buffer is already opened"
    Private Const ConstMsgBufferIsClosed As String = "Bitmap buffer is closed"


    'Create an empair instane.
    Sub New()

    End Sub

    'Create an instance for the priveded bitmap.
    Sub New(ByRef vBitmap As Bitmap)

      'Prepare.
      Open(vBitmap)

    End Sub


    'Open the buffer for the bitmap and lock it.
    Sub Open(ByRef vBitmap As Bitmap)

      'Prepare.
      If _vIsOpen Then Throw New Exception(ConstMsgBufferIsOpened)

      'Definitions.
      _vBitmapData = vBitmap.LockBits(New Rectangle(0, 0, vBitmap.Width, vBitmap.Height), ImageLockMode.ReadWrite, vBitmap.PixelFormat)
      ' LockBits runs before any field is set, so if it fails the buffer stays closed.
      _vBitmap = vBitmap
      If Not _vGraphics Is Nothing Then _vGraphics.Dispose()
      _vGraphics = GraphicsEx.Create(vBitmap)
      BitmapEx.Resize(_vBuffer, vBitmap)

      'Get.
      _vIsOpen = True

    End Sub


    'Reads all bytes from the bitmap, as a array of bytes.
    Function Read() As Byte()

      'Prepare.
      If Not _vIsOpen Then Throw New Exception(ConstMsgBufferIsClosed)

      'Get.
      _vIsBusy = True                                                         'flag is busy
      ' Copies _vBuffer.Length bytes from Scan0. That length must not exceed the locked data.
      Marshal.Copy(_vBitmapData.Scan0, _vBuffer, 0, _vBuffer.Length)          'get the bytes from the RAM to the array
      _vIsBusy = False                                                        'flag is not busy

      ' Returns the internal array, not a copy. A later Read or Draw changes what the caller
      ' holds.
      Return _vBuffer

    End Function

    'Writes all pixels into the bitmap, by a array of bytes.
    Sub Write(ByRef vSource() As Byte)

      'Prepare.
      If Not _vIsOpen Then Throw New Exception(ConstMsgBufferIsClosed)

      'Get.
      _vIsBusy = True                                                          'flag is busy
      ' Writes vSource.Length bytes straight into the locked memory, bypassing _vBuffer. The
      ' source must not be longer than the locked data.
      Marshal.Copy(vSource, 0, _vBitmapData.Scan0, vSource.Length)             'write the bytes from the array to the RAM
      _vIsBusy = False                                                         'flag is not busy

    End Sub


    'Close the bitmap buffer and unlock it.
    Sub Close()
      ' A closed buffer returns here, so Dispose can always call Close.
      If Not _vIsOpen Then Exit Sub
      _vBitmap.UnlockBits(_vBitmapData)
      _vIsOpen = False
    End Sub


    'Draw the path.
    Sub Draw(ByRef vPixelsPath() As Structures.PixelEx, vColor As Color)

      'Prepare.
      If Not _vIsOpen Then Throw New Exception(ConstMsgBufferIsClosed)
      ' A closed buffer throws even for an empty path. Only after that check do Nothing or empty
      ' paths return without changes.
      If vPixelsPath Is Nothing Then Exit Sub
      If vPixelsPath.Length = 0 Then Exit Sub

      'Set.
      _vIsBusy = True
      ' Index is a byte offset into _vBuffer. For example, Index 12 writes B, G, R to bytes 12, 13
      ' and 14. Index + 2 must stay inside the buffer, and only _vBuffer changes until it is
      ' written back with Write.
      For vPointer As Integer = 0 To vPixelsPath.Length - 1
        _vBuffer(vPixelsPath(vPointer).Index + 0) = vColor.B
        _vBuffer(vPixelsPath(vPointer).Index + 1) = vColor.G
        _vBuffer(vPixelsPath(vPointer).Index + 2) = vColor.R
      Next
      _vIsBusy = False

    End Sub

    'Clear.
    Sub Clear()

      'Paint.
      GraphicsEx.Clear(_vGraphics, Color.White)

    End Sub

    'Clear.
    Sub Clear(vColor As Color)

      'Paint.
      GraphicsEx.Clear(_vGraphics, vColor)

    End Sub


    'Draw bitmap.
    Sub DrawBitmap(ByRef vBitmap As Bitmap, vSize As Size)

      'Paint.
      GraphicsEx.DrawBitmap(_vGraphics, vBitmap, vSize)

    End Sub

    'Draw bitmap frame.
    Sub DrawFrame(vSize As Size, ByRef vPen As Pen)

      'Paint.
      GraphicsEx.DrawFrame(_vGraphics, vSize, vPen)

    End Sub


    'Get the bitmap data.
    ReadOnly Property BitmapData() As BitmapData
      Get
        Return _vBitmapData
      End Get
    End Property

    'Get the bitmap.
    ReadOnly Property Bitmap() As Bitmap
      Get
        Return _vBitmap
      End Get
    End Property

    'Get the graphics.
    ReadOnly Property Graphics() As Graphics
      Get
        Return _vGraphics
      End Get
    End Property

    'Get the array of bytes.
    ReadOnly Property Buffer() As Byte()
      Get
        Return _vBuffer
      End Get
    End Property

    'Get value, if the buffer is open.
    ReadOnly Property IsOpen() As Boolean
      Get
        Return _vIsOpen
      End Get
    End Property

    'Get the busy flag.
    ReadOnly Property IsBusy() As Boolean
      Get
        Return _vIsBusy
      End Get
    End Property

    'Get value, if the buffer is disposed.
    ReadOnly Property IsDisposed() As Boolean
      <DebuggerNonUserCode>
      Get
        Return _vIsDisposed
      End Get
    End Property


#Region " IDisposable Support "

    Private _vIsDisposed As Boolean                                 ' To detect redundant calls

    ' IDisposable overrides
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

      If Not Me._vIsDisposed Then
        If disposing Then
          ' The lock is released before the references are dropped. The bitmap itself is not
          ' disposed and stays with the caller.
          Call Me.Close()
          _vBitmapData = Nothing
          _vBitmap = Nothing
          _vBuffer = Nothing
          If Not _vGraphics Is Nothing Then
            ' The last Graphics created in Open is disposed here, never in Close.
            _vGraphics.Dispose()
            _vGraphics = Nothing
          End If
        End If
      End If
      Me._vIsDisposed = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose

      Dispose(True)
      GC.SuppressFinalize(Me)

    End Sub

#End Region

  End Class

End Namespace
