Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Classes
    ''' <summary>
    ''' class for direct access bitmap RGB to Byte() array
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class BitmapMarshal
        Implements IDisposable
        Dim _vByteArray() As Byte
        Dim _vIsLocked As Boolean
        Dim _vBitmap As Bitmap
        Dim _vBitmapData As BitmapData
        Dim _vIsDisposed As Boolean
        ''' <summary>
        ''' Initialize an instance of a bitmap marshal class
        ''' </summary>
        ''' <param name="vBitmap">Bitmap to be marshaled</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal vBitmap As Bitmap)
            MyBase.New()
            Me._vBitmap = vBitmap
            Me._vIsLocked = False
            Me._vIsDisposed = False
        End Sub
        ''' <summary>
        ''' lock the bitmap data in memory to make it available for readwrite
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Lock()
            ' Locks the whole image in the bitmap's own pixel format, so the buffer has that
            ' format's layout with no conversion. LockBits throws if the bitmap is already locked.
            ' Unlock must follow before the bitmap is used elsewhere.
            Dim vRCT As New Rectangle(0, 0, Bitmap.Width, Bitmap.Height)
            _vBitmapData = Bitmap.LockBits(vRCT, ImageLockMode.ReadWrite, Bitmap.PixelFormat)
            _vIsLocked = True
        End Sub
        ''' <summary>
        ''' read the byte array data of the bitmap
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub ReadByteArray()
            ' Stride already includes each row's padding. At 24 bits per pixel, a row 10 pixels
            ' wide has 30 bytes of pixels and a stride of 32, so a 5-row image copies 160 bytes.
            Dim Bytes As Integer = _vBitmapData.Stride * _vBitmapData.Height
            ReDim _vByteArray((Bytes - 1))
            Marshal.Copy(_vBitmapData.Scan0, _vByteArray, 0, Bytes)
        End Sub
        ''' <summary>
        ''' replace the byte array data of the bitmap with new data in byte array
        ''' </summary>
        ''' <param name="vNewByteArray"></param>
        ''' <remarks></remarks>
        Public Overridable Sub ReplaceByteArray(ByRef vNewByteArray() As Byte)
            ' Requires Lock first. Writes exactly Stride * Height bytes, so the array must be at
            ' least that long or Marshal.Copy throws.
            Dim Bytes As Integer = _vBitmapData.Stride * _vBitmapData.Height
            Marshal.Copy(vNewByteArray, 0, _vBitmapData.Scan0, Bytes)
        End Sub
        ''' <summary>
        ''' unlock the bitmap data in memory
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Unlock()
            ' UnlockBits writes the buffer back into the bitmap. Once _vBitmapData is cleared, the
            ' read and replace methods need a new Lock.
            _vBitmap.UnlockBits(_vBitmapData)
            _vBitmapData = Nothing
            _vIsLocked = False
        End Sub
        ''' <summary>
        ''' Copy the bitmap
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Copy() As Bitmap
            ' The caller's lock state is remembered so that it is the same on return.
            Dim vIsLocked As Boolean = IsLocked
            If Not vIsLocked Then
                Lock()
            End If
            ' An array that was already read is reused as is. Call ReadByteArray again first to
            ' include pixel changes made since.
            If ByteArray Is Nothing Then ReadByteArray()

            ' The same size and pixel format give the same stride, so the source bytes fill the
            ' new buffer exactly.
            Dim vbmp As New Bitmap(Bitmap.Width, Bitmap.Height, Bitmap.PixelFormat)
            Using vMarshal As New BitmapMarshal(vbmp)
                With vMarshal
                    .Lock()
                    .ReplaceByteArray(ByteArray)
                    .Unlock()
                End With
            End Using
            If Not vIsLocked Then
                Unlock()
            End If
            ' The returned bitmap is new, and the caller owns and disposes it.
            Return vbmp
        End Function


        ''' <summary>
        ''' The binded instance of a bitmap class
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Bitmap() As Bitmap
            Get
                Return _vBitmap
            End Get
        End Property
        ''' <summary>
        ''' check if the bitmap data is availabe for read && write
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsLocked() As Boolean
            Get
                Return _vIsLocked
            End Get
        End Property
        ''' <summary>
        ''' The array of bitmap data
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ByteArray() As Byte()
            Get
                Return _vByteArray
            End Get
        End Property
        ''' <summary>
        ''' the instance of bitmap data used in this instance
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BitmapData() As BitmapData
            Get
                Return _vBitmapData
            End Get
        End Property

#Region " IDisposable Support "
        ''' <summary>
        ''' check if this bitmappartial object is disposed
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _vIsDisposed
            End Get
        End Property
        ''' <summary>
        ''' Dispose object from memory
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._vIsDisposed Then
                If disposing Then
                    ' The lock is released before the reference is dropped. The bitmap itself is
                    ' not disposed, because it was passed in by the caller.
                    If IsLocked Then
                        Unlock()
                    End If
                    Me._vBitmap = Nothing
                    Me._vByteArray = Nothing
                End If
            End If
            Me._vIsDisposed = True
        End Sub
        ''' <summary>
        ''' release the object from memory
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class


End Namespace
