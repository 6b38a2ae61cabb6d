' Gives raw byte access to a Bitmap's pixels by locking its bits and copying them to and from a
' managed array. Callers must call Lock before ReadByteArray or ReplaceByteArray, since both size
' their copy from the BitmapData that Lock stores, and must call Unlock afterwards. Copy builds on
' that sequence: it reads this bitmap's bytes and writes them into a second instance that wraps a
' new bitmap of the same size and format.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class BitmapMarshal : Implements IDisposable

#Region " Private Member "

        Private _vByteArray As Byte()

        Private _vIsLocked As Boolean

        Private _vBitmap As Bitmap

        Private _vBitmapData As BitmapData


#End Region

#Region " Ctor/Dtor "

        Public Sub New(ByVal vBitmap As Bitmap)
            _vBitmap = vBitmap
            _vIsLocked = False
            _vIsDisposed = False
        End Sub

#End Region

#Region " Function/Sub "

        Public Overridable Sub Lock()
            ' Locks the whole image for both reading and writing in its own pixel format, so the
            ' byte layout matches the source exactly.
            Dim loRectangle As New Rectangle(0, 0, Bitmap.Width, Bitmap.Height)
            _vBitmapData = Bitmap.LockBits(loRectangle, Imaging.ImageLockMode.ReadWrite, Bitmap.PixelFormat)
            _vIsLocked = True
        End Sub

        Public Overridable Sub ReadByteArray()
            ' The size includes any row padding. A 10-pixel-wide 24-bit row holds 30 bytes of
            ' pixels but has a stride of 32, so 5 rows give 160 bytes.
            Dim liSizeByteArray As Integer = _vBitmapData.Stride * _vBitmapData.Height
            ReDim _vByteArray(liSizeByteArray - 1)
            Marshal.Copy(_vBitmapData.Scan0, _vByteArray, 0, liSizeByteArray)
        End Sub

        Public Overridable Sub ReplaceByteArray(ByRef vNewByteArray As Byte())
            ' The incoming array must hold at least Stride times Height bytes in the locked
            ' bitmap's layout.
            Dim liSizeByteArray As Integer = _vBitmapData.Stride * _vBitmapData.Height
            Marshal.Copy(vNewByteArray, 0, _vBitmapData.Scan0, liSizeByteArray)
        End Sub

        Public Overridable Sub Unlock()
            _vBitmap.UnlockBits(_vBitmapData)
            _vBitmapData = Nothing
            _vIsLocked = False
        End Sub

        Public Function Copy() As Bitmap

            ' Remembers the caller's lock state so that it can be restored at the end.
            Dim lbIsLocked As Boolean = IsLocked
            If Not lbIsLocked Then Lock()
            ' A byte array read by an earlier call is reused rather than read again.
            If ByteArray Is Nothing Then ReadByteArray()

            ' The same width, height and pixel format give the new bitmap the same stride, so the
            ' copied bytes line up row for row.
            Dim loNewBitmap As New Bitmap(_vBitmap.Width, _vBitmap.Height, _vBitmap.PixelFormat)
            Using loNewBitmapMarshal As New BitmapMarshal(loNewBitmap)
                With loNewBitmapMarshal
                    .Lock()
                    .ReplaceByteArray(ByteArray)
                    .Unlock()
                End With
            End Using

            If Not lbIsLocked Then Unlock()
            Return loNewBitmap

        End Function

#End Region

#Region " Property_Public/ReadOnly "

        Public ReadOnly Property Bitmap() As Bitmap
            Get
                Return _vBitmap
            End Get
        End Property

        Public ReadOnly Property IsLocked() As Boolean
            Get
                Return _vIsLocked
            End Get
        End Property

        Public ReadOnly Property ByteArray() As Byte()
            Get
                Return _vByteArray
            End Get
        End Property

        Public ReadOnly Property BitmapData() As BitmapData
            Get
                Return _vBitmapData
            End Get
        End Property

#End Region

#Region " IDisposables "

        Private _vIsDisposed As Boolean = False

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _vIsDisposed
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Not Me._vIsDisposed Then

                If disposing Then
                    ' Releases the lock and drops the references; the Bitmap itself is not
                    ' disposed here.
                    If IsLocked Then Unlock()
                    _vBitmap = Nothing
                    _vByteArray = Nothing
                End If

            End If

            Me._vIsDisposed = True

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class
End Namespace
