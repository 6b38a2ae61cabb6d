Imports System.Runtime.InteropServices
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.EventArgs
Imports System.ComponentModel
Imports System.Drawing.Imaging


Namespace Classes
<DebuggerNonUserCode()> _
Partial Public Class BitmapEx
    Inherits DALDATORBaseClassEx
    Implements IBitmapEx

#Region " Class Members "
    ''' <summary>
    ''' Shared by every instance and subclass. CreateInstance raises it and Dispose lowers it, so it
    ''' tracks live instances, and a new name can repeat one already handed out.
    ''' </summary>
    Private Shared InstanceCounter As Integer
#End Region


#Region " Class Constructors "
    Public Sub New()

        MyBase.New(True)

        _vPixelFormat = Imaging.PixelFormat.Format24bppRgb

        _vLocked = False
        _vBottomTop = False

        'Set the Bitmap Size
        SetBitmapSize(400, 300)

        'Instance Counter
        CreateInstance()

    End Sub

    Public Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vPixelFormat As PixelFormat)

        MyBase.New(True)

        _vPixelFormat = vPixelFormat

        _vLocked = False
        _vBottomTop = False

        'Set the Bitmap Size
        SetBitmapSize(vWidth, vHeight)

        'Instance Counter
        CreateInstance()

    End Sub

    Private Sub CreateInstance()
        InstanceCounter += 1
        ' DeclaringType is BitmapEx even for a derived class, so the third live instance is named
        ' "BitmapEx3".
        Name = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & InstanceCounter.ToString
    End Sub

#End Region

#Region " Member Variables "
    Private _vBitmap As Bitmap
    Private _vHeight As Integer
    Private _vLocked As Boolean
    Private _vPixelFormat As PixelFormat
    Private _vBottomTop As Boolean
    Private _vSize As Size
    Private _vWidth As Integer
    Private _vName As String
#End Region

#Region " Class Methods "

    ''' <summary>
    ''' A new size discards the old pixels and keeps the pixel format given at construction. Calling
    ''' with the current size returns without clearing.
    ''' </summary>
    Public Overridable Sub SetBitmapSize(ByVal vWidth As Integer, ByVal vHeight As Integer) Implements IBitmapExFunction.SetBitmapSize
        If vWidth < 1 OrElse vHeight < 1 Then Exit Sub
        If vWidth = _vWidth AndAlso vHeight = _vHeight Then Exit Sub

        Delete(_vBitmap)
        _vHeight = vHeight
        _vWidth = vWidth
        _vSize = New Size(vWidth, vHeight)
        Dim nBitmap As Bitmap = Nothing
        nBitmap = Create(nBitmap, _vSize, _vPixelFormat)
        _vBitmap = nBitmap
        nBitmap = Nothing
        SetBitmap(_vBitmap)
    End Sub

    ''' <summary>
    ''' Keeps the caller's Bitmap object itself, not a copy. Width, Height and PixelFormat are not
    ''' updated here, and LockBits later uses them, so the new bitmap has to match the stored
    ''' values. A null or undefined-format bitmap is ignored and no event is raised.
    ''' </summary>
    Public Overridable Sub SetBitmap(ByRef vBitmap As Bitmap) Implements IBitmapEx.SetBitmap
        If IsEmptyOrNull(vBitmap) Then Exit Sub
        _vBitmap = vBitmap
        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub

    Public Overridable Overloads Sub ClearBitmapByteArray(ByVal vColor As Color) Implements IBitmapEx.ClearBitmapByteArray
        DoClearBitmapByteArray(vColor)
    End Sub

    Public Overridable Overloads Sub ClearBitmapByteArray() Implements IBitmapEx.ClearBitmapByteArray
        DoClearBitmapByteArray(Color.Black)
    End Sub

    ''' <summary>
    ''' Returns silently while Locked, leaving vByteArray as it was. Otherwise the array is replaced
    ''' by one sized Height x the row stride (rows padded to 4 bytes) and filled from the start of
    ''' the pixel data.
    ''' </summary>
    Public Overridable Sub GetBimapByteArray(ByRef vByteArray() As Byte) Implements IBitmapEx.GetBimapByteArray
        Dim vBitmapData As BitmapData

        'I Can't take a ByteArray of the Bitmap if we are already working to it!
        If Locked Then Exit Sub

        ' Set before LockBits so that a clear, save or write issued meanwhile returns instead of
        ' touching the bitmap.
        _vLocked = True

        With _vBitmap
            'vBitmapData: Connect to the image
            vBitmapData = .LockBits(New Rectangle(0, 0, _vWidth, _vHeight), ImageLockMode.ReadWrite, _vPixelFormat)

            'Preparing Bytearray to accept bitmap
            Resize(vByteArray, _vBitmap)

            'Direct copying the bits of the bitmap to the Bytearray 
            Marshal.Copy(vBitmapData.Scan0, vByteArray, 0, vByteArray.Length)

            _vBitmap.UnlockBits(vBitmapData)
        End With


        vBitmapData = Nothing
        _vLocked = False
    End Sub

    ''' <summary>
    ''' Returns False without saving while another operation holds the lock.
    ''' </summary>
    Public Overridable Function SaveImage(ByVal vFullFilename As String, ByVal vFormat As ImageFormat) As Boolean Implements IBitmapEx.SaveImage
        If Locked Then Return False
        _vLocked = True
        Try
            _vBitmap.Save(vFullFilename, vFormat)
        Finally
            _vLocked = False
        End Try

        Return True
    End Function

    Public Overridable Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean) Implements IBitmapEx.SetBitmapByteArray
        DoSetBitmapByteArray(vByteArray, vBottomTop)
    End Sub

    ''' <summary>
    ''' Remaps in place, so the caller's array changes too. Each pixel is read as three bytes in
    ''' blue, green, red order, the GDI+ memory layout for 24bpp; each row is padded to a multiple
    ''' of 4 bytes. Each byte indexes its own table, so every table needs 256 entries. Example: a green byte of 10 becomes vGreenArray(10), and
    ''' identity tables leave the image unchanged.
    ''' </summary>
    Public Overridable Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte, ByVal vBottomTop As Boolean) Implements IBitmapEx.SetBitmapByteArray
        Dim vCounter, vWidthCounter, vHeightCounter As Integer
        Dim vStride As Integer = ((_vWidth * 3 + 3) \ 4) * 4

        'Reassign the values Red, Green, Blu of Each pixel of the Current image
        For vHeightCounter = 0 To (_vHeight - 1)
            For vWidthCounter = 0 To (_vWidth - 1)
                vByteArray(vCounter) = vBlueArray(vByteArray(vCounter))
                vCounter = vCounter + 1
                vByteArray(vCounter) = vGreenArray(vByteArray(vCounter))
                vCounter = vCounter + 1
                vByteArray(vCounter) = vRedArray(vByteArray(vCounter))
                vCounter = vCounter + 1
            Next
            vCounter = (vHeightCounter + 1) * vStride
        Next
        DoSetBitmapByteArray(vByteArray, vBottomTop)

    End Sub

    ''' <summary>
    ''' The event is raised even when no bitmap exists, but not when the call is skipped because of
    ''' the lock.
    ''' </summary>
    Private Sub DoClearBitmapByteArray(ByVal vColor As Color)
        'Is the Bitmap in use? 
        If Locked Then Exit Sub

        If Not IsEmptyOrNull(_vBitmap) Then
            _vLocked = True
            Clear(_vBitmap, vColor)
            _vLocked = False
        End If

        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub

    ''' <summary>
    ''' Raises BitmapAvailable only after a successful copy. A null array, a held lock or a failed
    ''' copy returns with no event.
    ''' </summary>
    Private Sub DoSetBitmapByteArray(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean)
        Dim vBitmapData As BitmapData

        'Does the ByteArray exists?
        If (vByteArray Is Nothing) Then Exit Sub

        'I CAN't Edit the current Bitmap if I'm working with his ByteArray
        If Locked Then Exit Sub

        With _vBitmap
            _vLocked = True

            'vBitmapData: Connect to the image
            vBitmapData = .LockBits(New Rectangle(0, 0, _vWidth, _vHeight), ImageLockMode.ReadWrite, _vPixelFormat)
            'Image locked properly?
            If vBitmapData Is Nothing Then
                _vLocked = False
                Exit Sub
            End If

            'Direct copying the bytearray to the bitmap
            Try
                Marshal.Copy(vByteArray, 0, vBitmapData.Scan0, vByteArray.Length)
            Catch ex As Exception
                ' Unlock before leaving so the bitmap stays usable and Locked does not stay True.
                ' BottomTop keeps its old value.
                _vBitmap.UnlockBits(vBitmapData)
                _vLocked = False
                DALDATOR.Core.Classes.Debug.WriteError(Me, ex.Message)
                Exit Sub
            End Try

            _vBitmap.UnlockBits(vBitmapData)
        End With
        vBitmapData = Nothing

        ' Stored only once the bytes are in the bitmap, so it describes the current contents.
        _vBottomTop = vBottomTop
        _vLocked = False

        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub

#End Region

#Region " Public Properties "
    Public Overridable ReadOnly Property Bitmap() As Bitmap Implements IBitmapExProperty.Bitmap
        Get
            Return _vBitmap
        End Get
    End Property
    ''' <summary>
    ''' Returns the same object as Bitmap, not a copy, so disposing it disposes this buffer's image.
    ''' </summary>
    Public Function CopyClip() As System.Drawing.Bitmap Implements IBitmapExFunction.CopyClip
        Return Bitmap
    End Function
    Public Overridable ReadOnly Property Height() As Integer Implements IBitmapExProperty.Height
        Get
            Return _vHeight
        End Get
    End Property
    Public ReadOnly Property BitmapExImpl() As IBitmapEx Implements IBitmapExProperty.BitmapExImpl
        Get
            Return Me
        End Get
    End Property
    Public Overridable ReadOnly Property Locked() As Boolean Implements IBitmapExProperty.Locked
        Get
            Return _vLocked
        End Get
    End Property

    Public Overridable ReadOnly Property PixelFormat() As PixelFormat Implements IBitmapExProperty.PixelFormat
        Get
            Return _vPixelFormat
        End Get
    End Property
    Public Overridable ReadOnly Property BottomTop() As Boolean Implements IBitmapExProperty.BottomTop
        Get
            Return _vBottomTop
        End Get
    End Property
    Public Overridable ReadOnly Property Size() As Size Implements IBitmapExProperty.Size
        Get
            Return _vSize
        End Get
    End Property
    Public Overridable ReadOnly Property Width() As Integer Implements IBitmapExProperty.Width
        Get
            Return _vWidth
        End Get
    End Property

    Overloads Property Name() As String Implements IBitmapEx.Name
        Get
            Return _vName
        End Get
        Set(ByVal value As String)
            _vName = value
        End Set
    End Property
    Public Overrides ReadOnly Property IsDisposed() As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

#End Region

#Region " Events "
    Public Event _EBitmapAvailable As IBitmapExEvent._EBitmapAvailableEventHandler Implements IBitmapExEvent._EBitmapAvailable
    Public Overridable Sub OnBitmapAvailable(ByVal e As BitmapAvailableEventArgs) Implements IBitmapExEvent.OnBitmapAvailable
        RaiseEvent _EBitmapAvailable(Me, e)
    End Sub

    Public Event _EBitmapDisposed As IBitmapExEvent._EBitmapDisposedEventHandler Implements IBitmapExEvent._EBitmapDisposed
    Public Overridable Sub OnBitmapDisposed(ByVal e As System.EventArgs) Implements IBitmapExEvent.OnBitmapDisposed
        RaiseEvent _EBitmapDisposed(Me, e)
    End Sub

#End Region

#Region " IDisposable Overrideables "

    ''' <summary>
    ''' The bitmap is released and set to Nothing before BitmapDisposed fires, so handlers see
    ''' Bitmap as Nothing, and the base class is disposed last. A second call returns early once the
    ''' base reports IsDisposed.
    ''' </summary>
    Public Overrides Sub Dispose()
        'Is already Disposed?
        If MyBase.IsDisposed Then Exit Sub

        'Dispose the Bitmap
        If _vBitmap IsNot Nothing Then
            _vBitmap.Dispose()
            _vBitmap = Nothing
        End If

        'Instance Counter
        If (InstanceCounter > 0) Then InstanceCounter -= 1

        'Raise Die event
        OnBitmapDisposed(System.EventArgs.Empty)

        'Release Handle and Dispose managed class private members
        MyBase.Dispose()
    End Sub


#End Region

End Class
End Namespace
