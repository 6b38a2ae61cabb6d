' Declares a frame recorder that writes frames from Bitmaps or byte arrays. It offers a save
' dialog that returns a filename and codec, record, pause and stop controls, and status
' properties. IFrameRecord combines the function, property and event parts with IBaseClassEx.
' IFrameRecordControl inherits IFrameRecord, also holds one through FrameRecord and
' CreateFrameRecord, and adds a video menu item.
Imports System.ComponentModel
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs

Public Interface IFrameRecordFunction

    ''' <summary>
    ''' Both parameters are ByRef, so the chosen filename and codec come back through them, while
    ''' the DialogResult returns the dialog's outcome.
    ''' </summary>
    Function ShowSaveFileDialog(
      ByRef vOutFilename As String,
      ByRef vOutCodec As FrameRecordCodec) As DialogResult

    ''' <summary>
    ''' Takes the same six values as the Sub form of SetData. The parameterless Record overload has
    ''' no inputs of its own.
    ''' </summary>
    Sub Record(ByVal vFilename As String,
               ByVal vFrameWidth As Int32,
               ByVal vFrameHeight As Int32,
               ByVal vFrameRate As Double,
               ByVal vCodec As FrameRecordCodec,
               ByVal framesProFile As Int32)

    Sub SetData(ByVal vFilename As String,
               ByVal vFrameWidth As Int32,
               ByVal vFrameHeight As Int32,
               ByVal vFrameRate As Double,
               ByVal vCodec As FrameRecordCodec,
               ByVal framesProFile As Int32)

    ''' <summary>
    ''' This SetData has no filename or codec and returns a DialogResult, unlike the Sub overload.
    ''' </summary>
    Function SetData(vFrameWidth As Int32, vFrameHeight As Int32, vFrameRate As Double, framesProFile As Int32) As DialogResult

    Sub SetPaused(ByVal value As Boolean)

    Sub WriteFrame(ByVal vBitmap As Bitmap)
    Sub WriteFrame(ByVal vByteArray As Byte())

    ''' <summary>
    ''' Bracketed because Stop is a Visual Basic keyword.
    ''' </summary>
    Sub [Stop]()

    Sub Record()

End Interface

Public Interface IFrameRecordProperty

    ReadOnly Property IsRecordBegin As Boolean
    ReadOnly Property IsDataEmpty As Boolean
    ReadOnly Property IsRecording As Boolean
    ReadOnly Property IsPaused As Boolean

    ReadOnly Property Filename As String
    ReadOnly Property FrameWidth As Int32
    ReadOnly Property FrameHeight As Int32
    ReadOnly Property FrameRate As Double
    ReadOnly Property FrameCounter As Int32
    ReadOnly Property Codec As FrameRecordCodec
    ''' <summary>
    ''' An Int32, while the ElapsedMilliseconds on IFrameSpotProperty is a Long.
    ''' </summary>
    ReadOnly Property WriteFrameElapsedMilliseconds As Int32
    ''' <summary>
    ''' Matches the framesProFile parameter of Record and SetData.
    ''' </summary>
    ReadOnly Property FramesProFile As Int32
End Interface

Public Interface IFrameRecordEvent

    Event _FrameRecordChanged(sender As Object, e As FrameRecordEventArgs)
    Event _FrameRecordStart(sender As Object, e As FrameRecordEventArgs)

End Interface

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface IFrameRecord
    Inherits IFrameRecordFunction, IFrameRecordProperty, IFrameRecordEvent, IBaseClassEx

    ReadOnly Property IsDisposed As Boolean

End Interface

Public Interface IFrameRecordControlFunction

    ''' <summary>
    ''' Three delegate shapes for writing a frame: Object, Bitmap and byte array. The last two
    ''' mirror the WriteFrame overloads.
    ''' </summary>
    Delegate Sub WriteFrameDelegate(ByVal value As Object)
    Delegate Sub WriteFrameBitmapDelegate(ByVal value As Bitmap)
    Delegate Sub WriteFrameByteArrayDelegate(ByVal vArray As Byte())

End Interface


<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface IFrameRecordControl
    Inherits IBaseUIFunction, IFrameRecordControlFunction, IFrameRecord

    Function CreateFrameRecord() As IFrameRecord

    ReadOnly Property FrameRecord As IFrameRecord
    Sub SetFrameRecord(ByVal value As IFrameRecord)

    ''' <summary>
    ''' Also declared on IFrameRecord, which this interface inherits, so an implementer maps both.
    ''' </summary>
    ReadOnly Property IsDisposed As Boolean

    Sub SetToolFrameRecordMenuItemVideo(ByVal value As ToolStripMenuItem)
    ReadOnly Property ToolFrameRecordMenuItemVideo As ToolStripMenuItem
    Function CreateToolFrameRecordMenuItemVideo() As ToolStripMenuItem

End Interface

End Namespace
