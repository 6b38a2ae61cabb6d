' Holds one video image as a byte array, plus a native pointer and sample times, and reads and
' writes its RGB pixels by coordinates. Frame stores what SetFrameData is given only after
' checking it against its FrameType. The FrameType supplies the width, height, bytes per pixel,
' bytes per line and buffer size. FrameBuffer adds an index and a lock that makes SetFrameData
' drop new data. It also gives byte and pixel access through default properties and raises events
' after SetFrameData and after disposal. FrameBuffer keeps a shared count of buffers created and
' not yet disposed.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

#Region " Frame "

    ''' <summary>
    ''' A frame owns the FrameType given to its constructor: Dispose disposes that type too. So a
    ''' FrameType instance passed to several frames is disposed by whichever of them is disposed
    ''' first.
    ''' </summary>
    <DebuggerNonUserCode()> Public Class Frame
        Inherits DALDATORBaseClassEx
        Implements IFrame

#Region " Members "

        ''' <summary>
        ''' Holds the caller's array itself, not a copy, because arrays are reference types.
        ''' FrameBuffer.SetByte and SetPixel therefore write into the caller's buffer.
        ''' </summary>
        Private _vByteArray() As Byte
        Private _vFrameType As FrameType
        ''' <summary>
        ''' Only stored and returned here. SetFrameData refuses IntPtr.Zero, so once data is
        ''' accepted this is never zero until Dispose.
        ''' </summary>
        Private _vIntPtr As IntPtr
        Private _vSampleEndTime As Long
        Private _vSampleStartTime As Long
        ''' <summary>
        ''' True when rows are stored bottom row first. GetPixel and SetPixel use it to flip Y.
        ''' </summary>
        Private _vBottomTop As Boolean
        ''' <summary>
        ''' Set together with the data by SetFrameData, but can also be changed alone through
        ''' SetRepeated.
        ''' </summary>
        Private _Repeated As Boolean

#End Region

#Region " Constructor "

        Sub New(ByVal vFrameType As INTERFACEs.IFrameType)
            MyBase.New(True)
            Me._vFrameType = vFrameType
        End Sub

        Public Sub SetRepeated(ByVal vRepeated As Boolean) Implements IFrame.SetRepeated
            _Repeated = vRepeated
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Checks the input in order and returns at the first failing check without touching any
        ''' field, so the frame keeps its previous data. Equal start and end times pass. The
        ''' FrameType must have a nonzero BufferSize, which a type built without dimensions or with
        ''' an unknown name never has. The array length is not compared with BufferSize.
        ''' </summary>
        Public Overridable Sub SetFrameData(ByRef vByteArray() As Byte, ByVal vIntPtr As IntPtr, ByVal vSampleStartTime As Long, ByVal vSampleEndTime As Long, ByVal vBottomTop As Boolean, Optional ByVal vRepeated As Boolean = False) Implements IFrame.SetFrameData
            If vByteArray Is Nothing Then
                Return
            End If

            If vByteArray.Length = 0 Then
                Return
            End If

            If Me._vFrameType Is Nothing Then
                Return
            End If

            If Me._vFrameType.BufferSize = 0 Then
                Return
            End If

            If vIntPtr = System.IntPtr.Zero Then
                Return
            End If

            If vSampleStartTime > vSampleEndTime Then
                Return
            End If

            Me._vIntPtr = vIntPtr
            Me._vByteArray = vByteArray
            Me._vSampleStartTime = vSampleStartTime
            Me._vSampleEndTime = vSampleEndTime
            Me._vBottomTop = vBottomTop
            Me.SetRepeated(vRepeated)
        End Sub

#End Region

#Region " Properties "

        Public Overridable ReadOnly Property ByteArray() As Byte() Implements IFrame.ByteArray
            Get
                Return Me._vByteArray
            End Get
        End Property

        Public Overridable ReadOnly Property FrameType() As IFrameType Implements IFrame.FrameType
            Get
                Return Me._vFrameType
            End Get
        End Property

        Public Overridable ReadOnly Property IntPtr() As IntPtr Implements IFrame.IntPtr
            Get
                Return Me._vIntPtr
            End Get
        End Property

        Public Overridable ReadOnly Property SampleEndTime() As Long Implements IFrame.SampleEndTime
            Get
                Return Me._vSampleEndTime
            End Get
        End Property

        Public Overridable ReadOnly Property SampleStartTime() As Long Implements IFrame.SampleStartTime
            Get
                Return Me._vSampleStartTime
            End Get
        End Property

        Public Overridable ReadOnly Property BottomTop() As Boolean Implements IFrame.BottomTop
            Get

                Return Me._vBottomTop
            End Get
        End Property

        Public Overridable ReadOnly Property Repeated() As Boolean Implements IFrame.Repeated
            Get
                Return Me._Repeated
            End Get
        End Property

#End Region

#Region " Implements "

        Public Shadows ReadOnly Property IsDisposed() As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' A second call returns at once, judged by the base class state read through IsDisposed.
        ''' </summary>
        Public Overrides Sub Dispose()
            If Me.IsDisposed = True Then
                Return
            End If

            ' Disposes the owned type and then drops it. FrameType.Dispose itself ignores a
            ' repeated call.
            Me._vFrameType.Dispose()
            Me._vFrameType = Nothing

            Me._vByteArray = Nothing
            Me._vIntPtr = System.IntPtr.Zero
            Me._vSampleStartTime = 0
            Me._vSampleEndTime = 0
            Me._vBottomTop = False

            MyBase.Dispose()
        End Sub

#End Region

    End Class

#End Region

#Region " FrameBuffer "

    ''' <summary>
    ''' A Frame with an index, a lock flag, byte and pixel accessors and notification events.
    ''' </summary>
    <DebuggerNonUserCode()> Public Class FrameBuffer
        Inherits Frame
        Implements IFrameBuffer

#Region " Members "

        ''' <summary>
        ''' Shared by all FrameBuffer instances. Each constructor raises it, and each first Dispose
        ''' lowers it, never below zero.
        ''' </summary>
        Private Shared ItemCntr As Integer

        Private _vIndex As Integer
        Private _vLocked As Boolean

#End Region

#Region " Constructor "

        Public Sub New(ByVal vFrameType As INTERFACEs.IFrameType, ByVal index As Integer)
            MyBase.New(vFrameType)
            Me._vIndex = index
            FrameBuffer.ItemCntr += 1
            ' With Debug.WriteLine(Object, String) the text is passed as the category. Calls to
            ' Debug are dropped from builds without DEBUG.
            Debug.WriteLine(Me, "FrameBuffer " & Index & " created ++++++++++++++++++++++++++++++++++++++++++")
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' While locked, new data is dropped and no event is raised.
        ''' </summary>
        Public Overrides Sub SetFrameData(ByRef vByteArray() As Byte, ByVal vIntPtr As System.IntPtr, ByVal vSampleStartTime As Long, ByVal vSampleEndTime As Long, ByVal vBottomTop As Boolean, Optional ByVal vRepeated As Boolean = False)
            If Me.Locked = True Then
                Return
            End If

            MyBase.SetFrameData(vByteArray, vIntPtr, vSampleStartTime, vSampleEndTime, vBottomTop, vRepeated)
            ' Raised after the base call even when the base checks rejected the data, so handlers
            ' may see the previous frame's contents.
            OnFrameAvailable(New EventArgs.FrameBufferEventArgs(Me))
        End Sub

        ''' <summary>
        ''' Reads straight from the stored array with no range check. The frame must already hold
        ''' data and the index must lie between 0 and length-1.
        ''' </summary>
        Public Overridable Function GetByte(ByVal Index As Integer) As Byte Implements IFrameBuffer.GetByte
            Return Me.ByteArray(Index)
        End Function

        ''' <summary>
        ''' Worked example for an RGB24 4x3 frame, where BytesPerLine is 12. With BottomTop, pixel
        ''' (1,0) sits in the last stored row, at 12*(3-0-1)+1*3 = 27. Top-down it sits at 3*(1+0*4)
        ''' = 3. The top-down branch uses Width*BytePerPixel as the row length and the other uses
        ''' BytesPerLine; for RGB24 both equal Width*3.
        ''' </summary>
        Public Overridable Function GetPixel(ByVal X As Integer, ByVal Y As Integer) As Structures.PixelEx Implements IFrameBuffer.GetPixel
            Dim vPixelIndex As Integer
            If BottomTop = True Then
                vPixelIndex = FrameType.BytesPerLine * (FrameType.Height - Y - 1) + (X * FrameType.BytePerPixel)
            Else
                vPixelIndex = FrameType.BytePerPixel * (X + Y * FrameType.Width)
            End If

            ' The three consecutive bytes are passed to PixelEx as R, G and B in that order,
            ' together with the coordinates and the offset itself.
            Dim vR As Integer = Me.ByteArray(vPixelIndex + 0)
            Dim vG As Integer = Me.ByteArray(vPixelIndex + 1)
            Dim vB As Integer = Me.ByteArray(vPixelIndex + 2)

            Return New Structures.PixelEx(X, Y, vPixelIndex, vR, vG, vB)
        End Function

        ''' <summary>
        ''' Only sets a flag. The flag is read by SetFrameData and Dispose, not by SetByte or
        ''' SetPixel, so a locked buffer can still be written byte by byte or pixel by pixel.
        ''' </summary>
        Public Overridable Sub Lock() Implements IFrameBuffer.Lock
            Me._vLocked = True
        End Sub

        Public Overridable Sub UnLock() Implements IFrameBuffer.UnLock
            If Me._vLocked = False Then
                Return
            End If

            Me._vLocked = False
        End Sub

        Public Overridable Sub SetByte(ByVal Index As Integer, ByVal Value As Byte) Implements IFrameBuffer.SetByte
            Me.ByteArray(Index) = Value
        End Sub

        ''' <summary>
        ''' Writes R, G and B to the same three offsets GetPixel reads, so a pixel read and written
        ''' back leaves the bytes unchanged.
        ''' </summary>
        Public Overridable Sub SetPixel(ByVal X As Integer, ByVal Y As Integer, ByVal Value As Structures.PixelEx) Implements IFrameBuffer.SetPixel
            ' Offsets follow the same layout as GetPixel, including BottomTop and row padding.
            Dim vPixelIndex As Integer
            If BottomTop = True Then
                vPixelIndex = FrameType.BytesPerLine * (FrameType.Height - Y - 1) + (X * FrameType.BytePerPixel)
            Else
                vPixelIndex = FrameType.BytePerPixel * (X + Y * FrameType.Width)
            End If

            Me.ByteArray(vPixelIndex + 0) = Value.R
            Me.ByteArray(vPixelIndex + 1) = Value.G
            Me.ByteArray(vPixelIndex + 2) = Value.B

        End Sub

#End Region

#Region " Properties "

        Public Overridable ReadOnly Property Index() As Integer Implements IFrameBuffer.Index
            Get
                Return Me._vIndex
            End Get
        End Property

        ''' <summary>
        ''' Two default properties told apart by argument count: buffer(i) reads or writes one byte,
        ''' and buffer(x, y) one pixel.
        ''' </summary>
        Default Public Overridable Property Item(ByVal Index As Integer) As Byte
            Get
                Return Me.GetByte(Index)
            End Get
            Set(ByVal value As Byte)
                Me.SetByte(Index, value)
            End Set
        End Property

        Default Public Overridable Property Item(ByVal X As Integer, ByVal Y As Integer) As Structures.PixelEx
            Get
                Return Me.GetPixel(X, Y)
            End Get
            Set(ByVal value As Structures.PixelEx)
                Me.SetPixel(X, Y, value)
            End Set
        End Property

        Public Overridable ReadOnly Property Locked() As Boolean Implements IFrameBuffer.Locked
            Get
                Return Me._vLocked
            End Get
        End Property

#End Region

#Region " Implements "

        Public Shadows ReadOnly Property IsDisposed() As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        Public Event _EFrameAvailable As IFrameBufferEvents._EFrameAvailableEventHandler Implements IFrameBufferEvents._EFrameAvailable

        Public Overridable Sub OnFrameAvailable(ByVal e As EventArgs.FrameBufferEventArgs) Implements IFrameBufferEvents.OnFrameAvailable
            RaiseEvent _EFrameAvailable(Me, e)
        End Sub

        Public Event _EDisposed As IFrameBufferEvents._EDisposedEventHandler Implements IFrameBufferEvents._EDisposed

        Public Overridable Sub OnDisposed(ByVal e As EventArgs.FrameBufferEventArgs) Implements IFrameBufferEvents.OnDisposed
            RaiseEvent _EDisposed(Me, e)
        End Sub

        ''' <summary>
        ''' Unlocks so that Locked reads False afterwards, then lowers the counter and lets Frame
        ''' clear the data. OnDisposed runs after that, so _EDisposed handlers get a buffer whose
        ''' ByteArray and FrameType are already Nothing.
        ''' </summary>
        Public Overrides Sub Dispose()
            If MyBase.IsDisposed = True Then
                Return
            End If

            If Me.Locked = True Then
                Me.UnLock()
            End If

            If FrameBuffer.ItemCntr > 0 Then
                FrameBuffer.ItemCntr -= 1
            End If

            MyBase.Dispose()

            OnDisposed(New EventArgs.FrameBufferEventArgs(Me))

            ' The base Dispose does not clear Index, so the message still shows it.
            Debug.WriteLine(Me, "FrameBuffer " & Index & " deleted ------------------------------------------")
        End Sub

#End Region

    End Class

#End Region

#Region " FrameType "

    <DebuggerNonUserCode()> Partial Public Class FrameType
        Inherits DALDATORBaseClassEx
        Implements IFrameType

#Region " Members "

        Private _vBitsPerPixel As Integer
        Private _vBytePerPixel As Integer
        Private _vBufferSize As Integer
        Private _vBytesPerLine As Integer
        Private _vHeight As Integer
        Private _vName As String
        Private _vPixelFormat As System.Drawing.Imaging.PixelFormat
        Private _vPixelPerLine As Integer
        Private _vSize As System.Drawing.Size
        Private _vWidth As Integer
        Private _vIsDisposed As Boolean

#End Region

        ''' <summary>
        ''' Sets the type's fields from its name; only "RGB24" (three bytes per pixel, rows without
        ''' padding) is known, any other name gives a zero-sized type.
        ''' </summary>
        Private Sub CreateInstance(ByVal vName As String, ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vBufferSize As Integer)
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

            ' Every field was reset above. So an unknown name leaves all sizes at zero and
            ' PixelFormat Undefined, and only Name keeps the given value.
            Select Case vName
                Case "RGB24"
                    _vWidth = vWidth
                    _vHeight = vHeight
                    _vSize = New Size(vWidth, vHeight)
                    _vBufferSize = vBufferSize
                    _vBytePerPixel = 3
                    _vBitsPerPixel = _vBytePerPixel * 8
                    ' Rows have no padding: a 4-pixel-wide RGB24 frame has 12 bytes per line.
                    _vBytesPerLine = vWidth * _vBytePerPixel
                    _vPixelPerLine = vWidth
                    _vPixelFormat = Drawing.Imaging.PixelFormat.Format24bppRgb
            End Select
        End Sub

#Region " Constructor "

        ''' <summary>
        ''' Zero-sized RGB24 type. Its BufferSize is 0, so Frame.SetFrameData rejects every frame of
        ''' this type.
        ''' </summary>
        Sub New()
            MyBase.New(True)
            Me.CreateInstance("RGB24", 0, 0, 0)
        End Sub

        Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer)
            MyBase.New(True)
            ' Buffer size is width*height*3, for example 640x480 gives 921600 bytes.
            Me.CreateInstance("RGB24", vWidth, vHeight, vWidth * vHeight * 3)
        End Sub

        Sub New(ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vBufferSize As Integer)
            MyBase.New(True)
            ' The caller's buffer size is taken as given and not checked against width*height*3.
            Me.CreateInstance("RGB24", vWidth, vHeight, vBufferSize)
        End Sub

        Sub New(ByVal vName As String)
            MyBase.New(True)
            Me.CreateInstance(vName, 0, 0, 0)
        End Sub

        Sub New(ByVal vName As String, ByVal vWidth As Integer, ByVal vHeight As Integer)
            MyBase.New(True)
            ' Computes the size with three bytes per pixel whatever the name. For a name other
            ' than RGB24, CreateInstance discards it.
            Me.CreateInstance(vName, vWidth, vHeight, vWidth * vHeight * 3)
        End Sub

        Sub New(ByVal vName As String, ByVal vWidth As Integer, ByVal vHeight As Integer, ByVal vBufferSize As Integer)
            MyBase.New(True)
            Me.CreateInstance(vName, vWidth, vHeight, vBufferSize)
        End Sub

#End Region

#Region " Properties "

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

        Public ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat Implements IFrameType.PixelFormat
            Get
                Return Me._vPixelFormat
            End Get
        End Property

        Public ReadOnly Property PixelPerLine() As Integer Implements IFrameType.PixelPerLine
            Get
                Return Me._vPixelPerLine
            End Get
        End Property

        Public ReadOnly Property Size() As System.Drawing.Size Implements IFrameType.Size
            Get
                Return Me._vSize
            End Get
        End Property

        Public ReadOnly Property Width() As Integer Implements IFrameType.Width
            Get
                Return Me._vWidth
            End Get
        End Property

#End Region

#Region " Implements "

        ''' <summary>
        ''' Reads this class's own flag, which only Dispose sets, instead of the base class state.
        ''' </summary>
        Public Shadows ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me._vIsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Only Name and the flag change. The size and format properties keep returning their
        ''' values after disposal.
        ''' </summary>
        Public Overrides Sub Dispose()
            If Me.IsDisposed = True Then
                Return
            End If
            Me._vName = Nothing
            Me._vIsDisposed = True
            MyBase.Dispose()
        End Sub

#End Region

    End Class

#End Region

End Namespace
