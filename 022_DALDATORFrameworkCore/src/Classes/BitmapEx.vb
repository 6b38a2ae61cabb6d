' Wraps one System.Drawing bitmap together with its width, height, size and pixel format, and
' moves raw pixel bytes between that bitmap and byte arrays through LockBits and Marshal.Copy. A
' private Locked flag is set while locking, clearing, saving or writing, so that an overlapping
' call returns early instead of locking the bitmap a second time. Changes to the held bitmap raise
' _EBitmapAvailable with the current bitmap, and Dispose raises _EBitmapDisposed. Shared helpers
' create, clear, copy, scale, decode and delete plain bitmaps. They take bitmaps ByRef, so the
' caller's variable is replaced or set to Nothing, and they raise shared events that are not tied
' to any instance.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<DebuggerNonUserCodeAttribute()> _
    Public Class BitmapEx
    Inherits DALDATORBaseClassEx
    Implements IBitmapEx

#Region "Members"
    ''' <summary>
    ''' Shared by every instance: it is raised in CreateInstance, lowered in Dispose but never below
    ''' zero, and used as the numeric part of each new Name.
    ''' </summary>
    Private Shared InstanceCounter As Integer
#End Region

#Region "Object Properties"
    ''' <summary>
    ''' _vWidth, _vHeight and _vPixelFormat give the rectangle and format passed to LockBits, so
    ''' they have to describe the bitmap actually held.
    ''' </summary>
    Private _vBitmap As Bitmap
    Private _vHeight As Integer
    Private _vLocked As Boolean
    Private _vPixelFormat As PixelFormat
    ''' <summary>
    ''' Records the row order passed to the last successful byte-array write; nothing in this class
    ''' reorders rows by it.
    ''' </summary>
    Private _vBottomTop As Boolean
    Private _vSize As Size
    Private _vWidth As Integer
    Private _vName As String
#End Region

#Region "Properties"
    Public Property Name As String Implements IBitmapEx.Name
        Get
            Return _vName
        End Get
        Set(value As String)
            _vName = value
        End Set
    End Property
    Public ReadOnly Property BitmapExImpl As IBitmapEx
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Starts with a 400x300 24-bit RGB bitmap; the size fields are still zero, so SetBitmapSize
    ''' never takes its same-size exit here.
    ''' </summary>
    Public Sub New()
        MyBase.New(True)

        Me._vPixelFormat = PixelFormat.Format24bppRgb
        Me._vLocked = False
        Me._vBottomTop = False

        SetBitmapSize(400, 300)

        CreateInstance()
    End Sub
    ''' <summary>
    ''' A width or height below 1 makes SetBitmapSize return early, so no bitmap is allocated and
    ''' the size fields stay zero.
    ''' </summary>
    Public Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vPixelFormat As PixelFormat)
        MyBase.New(True)

        Me._vPixelFormat = vPixelFormat
        Me._vLocked = False
        Me._vBottomTop = False

        SetBitmapSize(vWidth, vHeight)

        CreateInstance()
    End Sub
    ''' <summary>
    ''' The dimensions are copied before SetBitmap because SetBitmap does not read them; the passed
    ''' bitmap is held by reference, so Dispose later disposes the caller's object.
    ''' </summary>
    Public Sub New(ByVal vBitmap As Bitmap)
        MyBase.New(True)

        Me._vHeight = vBitmap.Height
        Me._vWidth = vBitmap.Width
        Me._vSize = New Size(_vWidth, _vHeight)
        Me._vPixelFormat = vBitmap.PixelFormat
        Me._vLocked = False
        Me._vBottomTop = False

        SetBitmap(vBitmap)

        CreateInstance()
    End Sub

    ''' <summary>
    ''' DeclaringType is always BitmapEx here, even in a derived class, so names read BitmapEx1,
    ''' BitmapEx2 and so on. Since Dispose lowers the counter, names can repeat: if BitmapEx1 and
    ''' BitmapEx2 exist and one is disposed, the next instance is named BitmapEx2 again.
    ''' </summary>
    Private Sub CreateInstance()
        InstanceCounter += 1
        Name = MethodBase.GetCurrentMethod().DeclaringType.Name & InstanceCounter.ToString
    End Sub
#End Region

#Region "Bitmap Raw Data Manipulation Functions"
    ''' <summary>
    ''' Both sizes must be at least 1 and differ from the current ones; only the dimensions are
    ''' compared, so an unchanged size keeps the old bitmap and pixel format.
    ''' </summary>
    Public Overridable Sub SetBitmapSize(vWidth As Integer, vHeight As Integer) Implements IBitmapEx.SetBitmapSize
        If vWidth < 1 OrElse vHeight < 1 Then Exit Sub
        If vWidth = _vWidth AndAlso vHeight = _vHeight Then Exit Sub

        ' The old bitmap is disposed first, and Create is then given Nothing, so it always
        ' allocates a fresh bitmap in _vPixelFormat rather than reusing one.
        Delete(_vBitmap)
        _vHeight = vHeight
        _vWidth = vWidth
        _vSize = New Size(vWidth, vHeight)
        Dim nBitmap As Bitmap = Nothing
        nBitmap = Create(nBitmap, _vSize, _vPixelFormat)
        _vBitmap = nBitmap
        nBitmap = Nothing
        ' _vBitmap already holds the new bitmap, so this call only raises _EBitmapAvailable.
        SetBitmap(_vBitmap)
    End Sub
    ''' <summary>
    ''' A Nothing bitmap, or one whose pixel format is Undefined, is ignored and raises no event.
    ''' The width, height and format fields are left as they are, so they must already match
    ''' vBitmap, as the bitmap constructor ensures, because LockBits uses them.
    ''' </summary>
    Public Overridable Sub SetBitmap(ByRef vBitmap As Bitmap) Implements IBitmapEx.SetBitmap
        If IsEmptyOrNull(vBitmap) Then Exit Sub
        _vBitmap = vBitmap
        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub
    Public Overridable Sub ClearBitmapByteArray(vColor As Color) Implements IBitmapEx.ClearBitmapByteArray
        DoClearBitmapByteArray(vColor)
    End Sub
    ''' <summary>
    ''' Black is the colour used when none is given.
    ''' </summary>
    Public Overridable Sub ClearBitmapByteArray() Implements IBitmapEx.ClearBitmapByteArray
        DoClearBitmapByteArray(Color.Black)
    End Sub
    ''' <summary>
    ''' The array is replaced with a new one of height*stride (each row padded to 4 bytes), so any
    ''' previous contents are lost. For example, 400x300 at 24 bits gives 360000 bytes.
    ''' </summary>
    Public Overridable Sub GetBimapByteArray(ByRef vByteArray() As Byte) Implements IBitmapEx.GetBitmapByteArray
        ' A call made while another operation holds the flag returns with the caller's array
        ' untouched.
        If Locked Then Return
        _vLocked = True

        ' The lock uses the stored width, height and pixel format, so the copied bytes follow that
        ' format's row layout.
        Dim vBitmaData As BitmapData = _vBitmap.LockBits(New Rectangle(0, 0, _vWidth, _vHeight), _
                                            ImageLockMode.ReadWrite, _vPixelFormat)

        Resize(vByteArray, _vBitmap)
        'Copy the bitmap to the array
        Runtime.InteropServices.Marshal.Copy(vBitmaData.Scan0, vByteArray, 0, vByteArray.Length)

        'Unlock the bitmap so it can be drawn to the screen
        _vBitmap.UnlockBits(vBitmaData)

        vBitmaData = Nothing

        _vLocked = False
    End Sub
    ''' <summary>
    ''' Returns False only when the bitmap is locked. An exception from Save still clears the flag
    ''' in Finally and then reaches the caller.
    ''' </summary>
    Public Overridable Function SaveImage(vFullFilename As String, vFormat As ImageFormat) As Boolean Implements IBitmapEx.SaveImage
        If Locked Then Return False

        _vLocked = True
        Try
            _vBitmap.Save(vFullFilename, vFormat)
        Finally
            _vLocked = False
        End Try

        Return True
    End Function
    Public Overridable Sub SetBitmapByteArray(ByRef vByteArray() As Byte, vBottomTop As Boolean) Implements IBitmapEx.SetBitmapByteArray
        DoSetBitmapByteArray(vByteArray, vBottomTop)
    End Sub
    ''' <summary>
    ''' Each byte is mapped in place through per-channel lookup tables, so the caller's array is
    ''' modified. This assumes 3 bytes per pixel in blue, green, red order, each row padded to a
    ''' multiple of 4 bytes. Each table needs 256
    ''' entries so that any byte value can index it.
    ''' </summary>
    Public Overridable Sub SetBitmapByteArray(ByRef vByteArray() As Byte,
                                              ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte,
                                              vBottomTop As Boolean) _
                            Implements IBitmapEx.SetBitmapByteArray
        ' nIndex walks the pixels of one row and is then set to the start of the next row, which
        ' skips the padding bytes.
        Dim nIndex As Integer = 0
        ' Rows are rounded up to 4 bytes: a width of 5 gives 15 bytes, and (15+3)\4*4 = 16.
        Dim nStride As Integer = ((_vWidth * 3 + 3) \ 4) * 4

        For nY As Integer = 0 To _vHeight - 1
            For nX As Integer = 0 To _vWidth - 1
                ' Each stored byte is used as the index into its channel table; for example, a
                ' blue byte of 10 becomes vBlueArray(10).
                vByteArray(nIndex) = vBlueArray(vByteArray(nIndex))
                nIndex += 1
                vByteArray(nIndex) = vGreenArray(vByteArray(nIndex))
                nIndex += 1
                vByteArray(nIndex) = vRedArray(vByteArray(nIndex))
                nIndex += 1
            Next
            nIndex = (nY + 1) * nStride
        Next

        ' The remap runs before the write checks the lock, so the caller's array is changed even
        ' when the write returns early.
        DoSetBitmapByteArray(vByteArray, vBottomTop)
    End Sub
    ''' <summary>
    ''' When the bitmap is locked this returns without an event. An empty bitmap is not cleared, but
    ''' _EBitmapAvailable is still raised, carrying whatever Bitmap holds.
    ''' </summary>
    Private Sub DoClearBitmapByteArray(vColor As Color)
        If Locked Then Return

        If IsEmptyOrNull(_vBitmap) Then
        Else
            _vLocked = True
            Clear(_vBitmap, vColor)
            _vLocked = False
        End If

        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub
    ''' <summary>
    ''' The array length decides how many bytes are written from Scan0 onward; Resize produces
    ''' exactly the length of the full locked area.
    ''' </summary>
    Private Sub DoSetBitmapByteArray(ByRef vByteArray() As Byte, vBottomTop As Boolean)
        If vByteArray Is Nothing Then Exit Sub
        If Locked Then Exit Sub
        _vLocked = True

        Dim vBitmaData As BitmapData = _vBitmap.LockBits(New Rectangle(0, 0, _vWidth, _vHeight), _
                    ImageLockMode.ReadWrite, _vPixelFormat)

        ' Copy the array to the bitmap
        If vBitmaData Is Nothing Then
            _vLocked = False
            Exit Sub
        End If

        Try
            ' If the copy fails, the bits are unlocked, the flag is cleared and the message is
            ' logged; no event is raised and BottomTop keeps its old value.
            Runtime.InteropServices.Marshal.Copy(vByteArray, 0, vBitmaData.Scan0, vByteArray.Length)
        Catch ex As Exception
            'Unlock the bitmap so it can be drawn to the screen
            _vBitmap.UnlockBits(vBitmaData)
            _vLocked = False
            Debug.WriteError(Me, ex.Message)
            Exit Sub
        End Try

        'Unlock the bitmap so it can be drawn to the screen
        _vBitmap.UnlockBits(vBitmaData)

        'Clear the Bitmap Data
        vBitmaData = Nothing

        ' The row order is recorded only after a successful write.
        _vBottomTop = vBottomTop

        _vLocked = False

        OnBitmapAvailable(New BitmapAvailableEventArgs(Bitmap))
    End Sub
    ''' <summary>
    ''' Returns the held bitmap itself, not a copy, so disposing this instance also disposes what
    ''' the caller received.
    ''' </summary>
    Public Function CopyClip() As Bitmap
        Return Bitmap
    End Function
    Public Overridable ReadOnly Property Bitmap As Bitmap Implements IBitmapEx.Bitmap
        Get
            Return _vBitmap
        End Get
    End Property
    Public Overridable ReadOnly Property Height As Integer Implements IBitmapEx.Height
        Get
            Return _vHeight
        End Get
    End Property
    ''' <summary>
    ''' True only while one of the locking methods is running; each of them sets and clears it
    ''' within the same call.
    ''' </summary>
    Public Overridable ReadOnly Property Locked As Boolean Implements IBitmapEx.Locked
        Get
            Return _vLocked
        End Get
    End Property
    Public Overridable ReadOnly Property PixelFormat As PixelFormat _
                            Implements IBitmapEx.PixelFormat
        Get
            Return _vPixelFormat
        End Get
    End Property
    Public Overridable ReadOnly Property BottomTop As Boolean Implements IBitmapEx.BottomTop
        Get
            Return _vBottomTop
        End Get
    End Property
    Public Overridable ReadOnly Property Size As Size Implements IBitmapEx.Size
        Get
            Return _vSize
        End Get
    End Property
    Public Overridable ReadOnly Property Width As Integer Implements IBitmapEx.Width
        Get
            Return _vWidth
        End Get
    End Property
    Public Shadows ReadOnly Property IsDisposed As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property
#End Region

#Region "Events"
    Public Event _EBitmapAvailable As IBitmapExEvent._EBitmapAvailableEventHandler _
                            Implements IBitmapExEvent._EBitmapAvailable
    ''' <summary>
    ''' RaiseEvent calls the handlers synchronously on the calling thread, with this instance as the
    ''' sender.
    ''' </summary>
    Public Overridable Sub OnBitmapAvailable(e As BitmapAvailableEventArgs)
        RaiseEvent _EBitmapAvailable(Me, e)
    End Sub
    Public Event _EBitmapDisposed As IBitmapExEvent._EBitmapDisposedEventHandler _
                            Implements IBitmapExEvent._EBitmapDisposed
    Public Overridable Sub OnBitmapDisposed(e As System.EventArgs)
        RaiseEvent _EBitmapDisposed(Me, e)
    End Sub
    ''' <summary>
    ''' A second call does nothing. The bitmap is disposed before _EBitmapDisposed is raised, so
    ''' handlers already see Bitmap as Nothing.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then Exit Sub

        If _vBitmap IsNot Nothing Then
            _vBitmap.Dispose()
            _vBitmap = Nothing
        End If
        If InstanceCounter > 0 Then InstanceCounter -= 1
        OnBitmapDisposed(System.EventArgs.Empty)
        MyBase.Dispose()
    End Sub
#End Region

#Region "Shared Bitmap Function"
    ''' <summary>
    ''' These shared events fire for any bitmap handled by the shared helpers, from any instance or
    ''' none, and carry only EventArgs.Empty.
    ''' </summary>
    Public Shared Event _EBitmapCreated(ByVal e As System.EventArgs)
    Public Shared Event _EBitmapCopyed(ByVal e As System.EventArgs)
    Public Shared Event _EBitmapDeleted(ByVal e As System.EventArgs)

    ''' <summary>
    ''' Builds a new, independent Bitmap from the source, which the caller then owns.
    ''' </summary>
    Public Shared Function Copy(ByRef vBitmap As Bitmap) As Bitmap
        Return New Bitmap(vBitmap)
    End Function
    ''' <summary>
    ''' An existing bitmap with the same width, height and pixel format is cleared to black and
    ''' reused. Otherwise it is disposed through Delete and replaced, and only then is
    ''' _EBitmapCreated raised. The result is also written back to vBitmap through ByRef.
    ''' </summary>
    Public Shared Function Create(ByRef vBitmap As Bitmap, vSize As Size, vPixelFormat As PixelFormat) As Bitmap
        If Not IsEmptyOrNull(vBitmap) AndAlso
            vBitmap.Width = vSize.Width AndAlso
            vBitmap.Height = vSize.Height AndAlso
            vBitmap.PixelFormat = vPixelFormat Then

            'Clear the buffer
            Clear(vBitmap, Color.Black)

            'Exit the function
            Return vBitmap
        End If

        Delete(vBitmap)
        vBitmap = New Bitmap(vSize.Width, vSize.Height, vPixelFormat)

        RaiseEvent _EBitmapCreated(System.EventArgs.Empty)
        Return vBitmap
    End Function
    ''' <summary>
    ''' Graphics.FromImage throws for indexed pixel formats, so bitmaps in those formats cannot be
    ''' cleared here.
    ''' </summary>
    Public Shared Sub Clear(ByRef vBitmap As Bitmap, vColor As Color)
        Dim g As Graphics = Graphics.FromImage(vBitmap)

        g.Clear(vColor)
        g.Dispose()
        g = Nothing
    End Sub
    ''' <summary>
    ''' Image.FromStream needs its stream kept open for the image's lifetime, so a separate Bitmap
    ''' copy is made before both are disposed; the result does not depend on vByteArray.
    ''' </summary>
    Public Shared Function ToBitmap(vByteArray As Byte()) As Bitmap
        Using vStream As New IO.MemoryStream(vByteArray)
            Using vImage As Image = Image.FromStream(vStream)
                Dim vBitmap As New Bitmap(vImage)

                Return vBitmap
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The result keeps the original pixel format, and the whole source is stretched into it, so a
    ''' larger size enlarges too. For example, 800x600 to 200x150 draws the full source into the
    ''' 200x150 rectangle.
    ''' </summary>
    Public Shared Function ReduceBitmap(vOriginal As Bitmap, vReducedWidth As Integer, vReducedHeight As Integer) As Bitmap
        Dim vReduced As New Bitmap(vReducedWidth, vReducedHeight, vOriginal.PixelFormat)

        Using g = Graphics.FromImage(vReduced)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

            g.DrawImage(vOriginal,
                        New Rectangle(0, 0, vReducedWidth, vReducedHeight),
                        New Rectangle(0, 0, vOriginal.Width, vOriginal.Height),
                        GraphicsUnit.Pixel)
        End Using

        Return vReduced
    End Function
    ''' <summary>
    ''' The three public overloads all route to the private Copy. This one chooses the branch from
    ''' vCopyMode alone and passes no Graphics.
    ''' </summary>
    Public Shared Sub Copy(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, _
                           ByRef vSize As Size, vCopyMode As Enums.BitmapCopyMode)
        Copy(vSourceBitmap, Nothing, vDestBitmap, vSize, Nothing, vCopyMode)
    End Sub
    Public Shared Sub Copy(ByRef vSourceBitmap As Bitmap, ByRef vDestBitmap As Bitmap, _
                           ByRef vSize As Size, ByRef vGrapchics As Graphics)
        Copy(vSourceBitmap, Nothing, vDestBitmap, vSize, vGrapchics, Enums.BitmapCopyMode.Graphics)
    End Sub
    Public Shared Sub Copy(ByRef vSourceArrayByte() As Byte, ByRef vDestBitmap As Bitmap, _
                           vSize As Size)
        Copy(Nothing, vSourceArrayByte, vDestBitmap, vSize, Nothing, Enums.BitmapCopyMode.ByteArray)
    End Sub
    ''' <summary>
    ''' A vSize of (-12345, -12345) means that the source size is used. _EBitmapCopyed is raised
    ''' after any case that finishes without throwing.
    ''' </summary>
    Private Shared Sub Copy(ByRef vSourceBitmap As Bitmap, _
                            ByRef vSourceByteArray() As Byte, _
                            ByRef vDestBitmap As Bitmap, _
                            vSize As Size, _
                            vGraphics As Graphics, _
                            vCopyMode As Enums.BitmapCopyMode)
        Const NO_SRC_BITMAP As String = "Source bitmap does not exists"

        'Copy the bitmap without stretching it
        Select Case vCopyMode
            'No resize has to be done, big valid for scaling mode none and normal modes
            Case vCopyMode Or Enums.BitmapCopyMode.NativeCopy
                ' The case above matches whenever every NativeCopy bit is set in vCopyMode,
                ' because OR-ing them in then leaves the value unchanged. Select Case takes the
                ' first match, so such a mode never reaches the Graphics case even if those bits
                ' are also set.
                If IsEmptyOrNull(vSourceBitmap) Then Throw New Exception(NO_SRC_BITMAP)
                If vSize = New Size(-12345, -12345) Then vSize = vSourceBitmap.Size

                Dim vBuffer() As Byte

                ' Create writes the reused or new destination back into vDestBitmap through ByRef,
                ' so its return value is not needed.
                Create(vDestBitmap, vSize, vSourceBitmap.PixelFormat)

                Using vBufferOpen As New BitmapBufferEx
                    'Open the original image
                    vBufferOpen.Open(vSourceBitmap)
                    'Read the pixels
                    vBuffer = vBufferOpen.Read

                    Using vBufferCopy As New BitmapBufferEx
                        'Open the destination bitmaýp for writing
                        vBufferCopy.Open(vDestBitmap)
                        ' A smaller destination takes only as many bytes as it holds.
                        If vBuffer IsNot Nothing AndAlso vBufferCopy.Buffer IsNot Nothing AndAlso vBuffer.Length > vBufferCopy.Buffer.Length Then
                            Array.Resize(vBuffer, vBufferCopy.Buffer.Length)
                        End If
                        'Write the pixels into the bitmap
                        vBufferCopy.Write(vBuffer)
                        'Close the color buffer
                        vBufferCopy.Close()
                    End Using

                    'Close the color buffer
                    vBufferOpen.Close()
                    vBuffer = Nothing
                End Using

                ' The frame is orange here and red in the Graphics branch; subtracting one from
                ' vSize keeps the right and bottom edges inside the bitmap.
                If (vCopyMode And Enums.BitmapCopyMode.DrawFrame) Then
                    vGraphics = Graphics.FromImage(vDestBitmap)
                    vGraphics.DrawRectangle(System.Drawing.Pens.Orange, New Rectangle(New Point(0, 0), vSize - New Size(1, 1)))
                    vGraphics.Dispose()
                    vGraphics = Nothing
                End If

                'Copy the bitmap by using the graphics copy system
            Case vCopyMode Or Enums.BitmapCopyMode.Graphics
                ' This case matches when the Graphics bits are set. A Graphics supplied by the
                ' caller is drawn on and left open, and vDestBitmap is then not touched; only a
                ' Graphics created here is disposed.
                If IsEmptyOrNull(vSourceBitmap) Then Throw New Exception(NO_SRC_BITMAP)
                If vSize = New Size(-12345, -12345) Then vSize = vSourceBitmap.Size

                Dim vDisposeGraphics As Boolean = False

                If vGraphics Is Nothing Then
                    Create(vDestBitmap, vSize, vSourceBitmap.PixelFormat)
                    vGraphics = Graphics.FromImage(vDestBitmap)
                    vDisposeGraphics = True
                End If

                ' The source is stretched to vSize, drawn from the origin.
                vGraphics.DrawImage(vSourceBitmap, New Rectangle(New Point(0, 0), vSize))
                If (vCopyMode And Enums.BitmapCopyMode.DrawFrame) Then
                    vGraphics.DrawRectangle(System.Drawing.Pens.Red, New Rectangle(New Point(0, 0), vSize - New Size(1, 1)))
                End If
                If vDisposeGraphics Then
                    vGraphics.Dispose()
                    vGraphics = Nothing
                End If

                'Create a new bitmap but delete the old one
            Case Enums.BitmapCopyMode.NewBitmap
                ' The copy is made before the old destination is disposed, so a destination that
                ' is the source itself is still readable when it is copied.
                Dim vOld As Bitmap = vDestBitmap
                vDestBitmap = New Bitmap(vSourceBitmap)
                Delete(vOld)

                'Copy in the bitmap the buffer
            Case Enums.BitmapCopyMode.ByteArray
        End Select

        RaiseEvent _EBitmapCopyed(System.EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Only a usable bitmap is disposed and reported with _EBitmapDeleted; a Nothing bitmap, or one
    ''' with an Undefined format, just has the caller's variable set to Nothing.
    ''' </summary>
    Public Shared Sub Delete(ByRef vBitmap As Bitmap)
        If IsEmptyOrNull(vBitmap) Then
            vBitmap = Nothing
        Else
            vBitmap.Dispose()
            vBitmap = Nothing
            RaiseEvent _EBitmapDeleted(System.EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' The old array is dropped, and the caller receives a new one sized like the bitmap's locked
    ''' data, or Nothing when the bitmap is empty.
    ''' </summary>
    Public Shared Sub Resize(ByRef vBuffer() As Byte, ByRef vBitmap As Bitmap)
        'Flush the buffer
        vBuffer = Nothing

        'if bitmap does not exists then exit
        If IsEmptyOrNull(vBitmap) Then Exit Sub

        Dim nBytesPerPixel As Integer = 3
        ' Bytes per pixel come from the pixel format, so 32 bits gives 4; the default of 3 is kept
        ' only for a zero-width bitmap. For example, a width of 3 at 24 bits is 9 bytes, padded to
        ' 12, then multiplied by the height.
        If vBitmap.Width > 0 Then nBytesPerPixel = CInt(Image.GetPixelFormatSize(vBitmap.PixelFormat) / 8)

        ' Each row is padded to a multiple of 4 bytes, as in the locked bitmap data.
        Dim vTotalBytes As Integer = CInt((((vBitmap.Width * nBytesPerPixel) + 3) \ 4) * 4 * vBitmap.Height)

        'RedimPreserve the buffer to the right size
        Array.Resize(vBuffer, vTotalBytes)
    End Sub
    ''' <summary>
    ''' An Undefined pixel format counts as empty, so every caller of this check treats such a
    ''' bitmap like Nothing.
    ''' </summary>
    Public Shared Function IsEmptyOrNull(ByRef vBitmap As Bitmap) As Boolean
        If vBitmap Is Nothing Then Return True
        If vBitmap.PixelFormat = PixelFormat.Undefined Then Return True
        Return False
    End Function
    Public Shared Function IsNotEmptyOrNull(ByRef vBitmap As Bitmap) As Boolean
        Return Not IsEmptyOrNull(vBitmap)
    End Function
#End Region

End Class
End Namespace
