' Describes a frame's size and pixel layout. Every constructor goes through CreateInstance.
' CreateInstance zeroes each field and sets the pixel format to Undefined, then fills in real
' values only for the name "RGB24". Any other name yields a type whose size, strides and buffer
' size are all zero. When no buffer size is given, it defaults to width*height*3.
Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

	<System.Diagnostics.DebuggerNonUserCode()> Public Class FrameType : Inherits DALDATORBaseClassEx
		Implements IFrameType


		Private _vBitsPerPixel As Integer
		Private _vBytePerPixel As Integer
		Private _vBufferSize As Integer
		Private _vBytesPerLine As Integer
		Private _vHeight As Integer
		Private _vName As String
		Private _vPixelFormat As Drawing.Imaging.PixelFormat
		Private _vPixelPerLine As Integer
		Private _vSize As Size
		Private _vWidth As Integer
		Private _vIsDisposed As Boolean

		Public Sub New()
			MyBase.New(True)
			Me.CreateInstance("RGB24", 0, 0, 0)
		End Sub

		Public Sub New(ByVal vWidth As Integer, _
					   ByVal vHeight As Integer)
			MyBase.New(True)
			' For example, 640x480 gives a buffer size of 921600 bytes.
			Me.CreateInstance("RGB24", vWidth, vHeight, (vWidth * vHeight * 3))
		End Sub

		Public Sub New(ByVal vWidth As Integer, _
					   ByVal vHeight As Integer, _
					   ByVal vBufferSize As Integer)
			MyBase.New(True)
			' The given buffer size is stored as is and is not checked against width and height.
			Me.CreateInstance("RGB24", vWidth, vHeight, vBufferSize)
		End Sub

		Public Sub New(ByVal vName As String)
			MyBase.New(True)
			' Only a name is given, so even "RGB24" ends up with zero size and strides.
			Me.CreateInstance(vName, 0, 0, 0)
		End Sub

		Public Sub New(ByVal vName As String, _
					   ByVal vWidth As Integer, _
					   ByVal vHeight As Integer)
			MyBase.New(True)
			Me.CreateInstance(vName, vWidth, vHeight, (vWidth * vHeight * 3))
		End Sub

		Public Sub New(ByVal vName As String, _
					   ByVal vWidth As Integer, _
					   ByVal vHeight As Integer, _
					   ByVal vBufferSize As Integer)

			MyBase.New(True)
			Me.CreateInstance(vName, vWidth, vHeight, vBufferSize)

		End Sub

		''' <summary>
		''' Resets all fields first, so a name that matches no case leaves the object fully zeroed.
		''' </summary>
		Private Sub CreateInstance(Optional ByVal vName As String = "", _
								   Optional ByVal vWidth As Integer = 0, _
								   Optional ByVal vHeight As Integer = 0, _
								   Optional ByVal vBufferSize As Integer = 0)


			_vIsDisposed = False
			_vName = vName
			_vWidth = 0
			_vHeight = 0
			_vSize = New Size(0, 0)
			_vBufferSize = 0
			_vBitsPerPixel = 0
			_vBytePerPixel = 0
			_vBytesPerLine = 0
			_vPixelPerLine = 0

			_vPixelFormat = Drawing.Imaging.PixelFormat.Undefined

			Select Case vName
				Case "RGB24"

					_vWidth = vWidth
					_vHeight = vHeight
					_vSize = New Size(vWidth, vHeight)

					_vBufferSize = vBufferSize

					_vBytePerPixel = 3
					_vBitsPerPixel = _vBytePerPixel * 8
					' No row padding is added. A width of 5 gives 15 bytes per line, not the
					' 4-byte-aligned stride a GDI+ bitmap lock reports.
					_vBytesPerLine = vWidth * _vBytePerPixel
					_vPixelPerLine = vWidth

					_vPixelFormat = Drawing.Imaging.PixelFormat.Format24bppRgb

			End Select

		End Sub

		Public ReadOnly Property BitsPerPixel() As Integer Implements IFrameType.BitsPerPixel
			Get
				Return Me._vBitsPerPixel
			End Get
		End Property

		Public ReadOnly Property BytePerPixel() As Integer Implements IFrameType.BytePerPixel
			Get
				Return Me._vBytePerPixel
			End Get
		End Property

		Public ReadOnly Property BufferSize() As Integer Implements IFrameType.BufferSize
			Get
				Return Me._vBufferSize
			End Get
		End Property

		Public ReadOnly Property BytesPerLine() As Integer Implements IFrameType.BytesPerLine
			Get
				Return Me._vBytesPerLine
			End Get
		End Property

		Public ReadOnly Property Height() As Integer Implements IFrameType.Height
			Get
				Return Me._vHeight
			End Get
		End Property

		Public ReadOnly Property Name() As String Implements IFrameType.Name
			Get
				Return Me._vName
			End Get
		End Property

		Public ReadOnly Property PixelFormat() As Drawing.Imaging.PixelFormat Implements IFrameType.PixelFormat
			Get
				Return Me._vPixelFormat
			End Get
		End Property

		Public ReadOnly Property PixelPerLine() As Integer Implements IFrameType.PixelPerLine
			Get
				Return Me._vPixelPerLine
			End Get
		End Property

		Public ReadOnly Property Size() As Size Implements IFrameType.Size
			Get
				Return Me._vSize
			End Get
		End Property

		Public ReadOnly Property Width() As Integer Implements IFrameType.Width
			Get
				Return Me._vWidth
			End Get
		End Property

		''' <summary>
		''' Shadows the base member with this class's own flag, which Dispose sets before calling
		''' the base.
		''' </summary>
		Public Shadows ReadOnly Property IsDisposed() As Boolean
			Get
				Return Me._vIsDisposed
			End Get
		End Property

		Public Overrides Sub Dispose()
			If IsDisposed = True Then
				Return
			End If
			' Only the name is cleared. The size and stride values still read as before after
			' Dispose.
			_vName = Nothing
			_vIsDisposed = True
			MyBase.Dispose()
		End Sub


	End Class
End Namespace
