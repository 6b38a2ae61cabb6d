' Locks a bitmap's pixel memory and keeps a managed byte copy of it, along with a Graphics object
' on the same bitmap. Open locks the whole bitmap in its own pixel format and sizes the buffer.
' Read copies the locked pixels into that buffer, and Draw paints colors into the buffer. Write
' copies bytes back into the locked memory, and Close unlocks. Read, Write and Draw throw while
' the buffer is closed. IsBusy is True only while a copy or a Draw loop is running.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Classes
	Public Class BitmapBufferEx : Implements IDisposable

		Private _vBitmapData As System.Drawing.Imaging.BitmapData
		Private _vBitmap As System.Drawing.Bitmap
		Private _vGraphics As System.Drawing.Graphics
		Private _vBuffer() As Byte

		''' <summary>
		''' Set only by Open and Close, and guards every pixel-memory access.
		''' </summary>
		Private _vIsOpen As Boolean
		''' <summary>
		''' True only during a copy or Draw loop. Nothing here waits on it.
		''' </summary>
		Private _vIsBusy As Boolean

		Private Const ConstMsgBufferIsOpened As String = "Bitmap buffer is already opened"
		Private Const ConstMsgBufferIsClosed As String = "Bitmap buffer is closed"

		Public Sub New()
		End Sub

		''' <summary>
		''' Opens at once, so the bitmap stays locked until Close or Dispose.
		''' </summary>
		Public Sub New(ByRef vBitmap As Bitmap)
			Me.Open(vBitmap)
		End Sub

		Public Sub Open(ByRef vBitmap As Bitmap)
			If _vIsOpen = True Then
				Throw New Exception(ConstMsgBufferIsOpened)
			Else
				' LockBits runs before any field changes, so if it throws, the object keeps its
				' earlier state and stays closed.
				_vBitmapData = vBitmap.LockBits(New Rectangle(0, 0, vBitmap.Width, vBitmap.Height), ImageLockMode.ReadWrite, vBitmap.PixelFormat)
				_vBitmap = vBitmap
				' On a reopen after Close, the earlier Graphics is disposed before a new one is
				' made on the new bitmap.
				If Not _vGraphics Is Nothing Then _vGraphics.Dispose()
				_vGraphics = GraphicsEx.Create(vBitmap)
				' Read copies _vBuffer.Length bytes from the locked memory, so the buffer left
				' here must fit inside the locked region.
				BitmapEx.Resize(_vBuffer, vBitmap)
				_vIsOpen = True
			End If
		End Sub

		Public Function Read() As Byte()
			If _vIsOpen = False Then
				Throw New Exception(ConstMsgBufferIsClosed)
			Else
				_vIsBusy = True
				' Returns the same array on every call, so the next Read or Draw changes what
				' earlier callers hold.
				Marshal.Copy(_vBitmapData.Scan0, _vBuffer, 0, _vBuffer.Length)
				_vIsBusy = False
				Return _vBuffer
			End If
		End Function

		Public Sub Write(ByRef vSource() As Byte)
			If _vIsOpen = False Then
				Throw New Exception(ConstMsgBufferIsClosed)
			Else
				_vIsBusy = True
				' Copies vSource.Length bytes, so the source must not be longer than the locked
				' pixel data.
				Marshal.Copy(vSource, 0, _vBitmapData.Scan0, vSource.Length)
				_vIsBusy = False
			End If
		End Sub

		Public Sub Close()
			' Calling Close on a closed buffer does nothing. The Graphics and buffer are kept so
			' Open can follow.
			If _vIsOpen = False Then
			Else
				_vBitmap.UnlockBits(_vBitmapData)
				_vIsOpen = False
			End If
		End Sub

		Public Sub Draw(ByRef vPixelsPath() As Structures.PixelEx, ByVal vColor As Color)
			If _vIsOpen = False Then
				Throw New Exception(ConstMsgBufferIsClosed)
			Else
				If vPixelsPath Is Nothing = False Then
					' The Length is tested as a Boolean, so an empty path is skipped and any
					' nonzero length draws.
					If vPixelsPath.Length Then
						_vIsBusy = True
						For X As Integer = 0 To vPixelsPath.Length - 1
							' Writes B, G, R at each pixel's Index into _vBuffer only. The bitmap
							' sees the change only after the buffer is passed to Write. Each Index
							' must leave room for three bytes.
							_vBuffer(vPixelsPath(X).Index + 0) = vColor.B
							_vBuffer(vPixelsPath(X).Index + 1) = vColor.G
							_vBuffer(vPixelsPath(X).Index + 2) = vColor.R
						Next
						_vIsBusy = False
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Uses the Graphics from the last Open. Before the first Open it is Nothing.
		''' </summary>
		Public Sub Clear()
			GraphicsEx.Clear(_vGraphics, Color.White)
		End Sub

		Public Sub Clear(ByVal vColor As Color)
			GraphicsEx.Clear(_vGraphics, vColor)
		End Sub

		Public Sub DrawBitmap(ByRef vBitmap As Bitmap, ByVal vSize As Size)
			GraphicsEx.DrawBitmap(_vGraphics, vBitmap, vSize)
		End Sub

		Public Sub DrawFrame(ByVal vSize As Size, ByRef vPen As Pen)
			GraphicsEx.DrawFrame(_vGraphics, vSize, vPen)
		End Sub

		Public ReadOnly Property BitmapData() As BitmapData
			Get
				Return _vBitmapData
			End Get
		End Property

		Public ReadOnly Property Bitmap() As Bitmap
			Get
				Return _vBitmap
			End Get
		End Property

		Public ReadOnly Property Graphics() As Graphics
			Get
				Return _vGraphics
			End Get
		End Property

		Public ReadOnly Property Buffer() As Byte()
			Get
				Return _vBuffer
			End Get
		End Property

		Public ReadOnly Property IsOpen() As Boolean
			Get
				Return _vIsOpen
			End Get
		End Property

		Public ReadOnly Property IsBusy() As Boolean
			Get
				Return _vIsBusy
			End Get
		End Property


#Region " IDisposable Support "
        Private _vIsDisposed As Boolean  ' To detect redundant calls
		Public ReadOnly Property IsDisposed() As Boolean
			<System.Diagnostics.DebuggerNonUserCode()> Get
				Return Me._vIsDisposed
			End Get
        End Property
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Me._vIsDisposed = False Then
                If disposing Then

					' Unlocks the bitmap first, while the bitmap and data references still exist.
					' The bitmap itself is not disposed here.
					Close()

					_vBitmapData = Nothing
					_vBitmap = Nothing
					_vBuffer = Nothing

					If _vGraphics Is Nothing = False Then
						_vGraphics.Dispose()
						_vGraphics = Nothing
					End If

                End If

            End If
            ' Set even when disposing is False, so a later Dispose(True) does no cleanup.
            Me._vIsDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

	End Class
End Namespace
