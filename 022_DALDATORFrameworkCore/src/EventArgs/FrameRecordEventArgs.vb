' Exposes a frame recorder's state to handlers and lets them cancel. The recorder properties
' forward to the IFrameRecord on each read, while Cancel is this class's own flag rather than
' CancelEventArgs. A handler either calls SetCancel directly or calls SetData, which passes frame
' size, rate and frames per file to the recorder and turns its dialog result into the Cancel flag;
' the raiser then reads Cancel.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums


Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class FrameRecordEventArgs
        Inherits System.EventArgs
        Implements IFrameRecordProperty


        Private _vFrameRecord As IFrameRecord
        ''' <summary>
        ''' This is the class's own cancel flag; it inherits System.EventArgs, so there is no
        ''' inherited Cancel.
        ''' </summary>
        Private _vCancel As Boolean

        Public Sub New(ByVal vFrameRecord As IFrameRecord)
            _vFrameRecord = vFrameRecord
            _vCancel = False
        End Sub
        Public Sub SetCancel(ByVal value As Boolean)
            _vCancel = value
        End Sub
        ''' <summary>
        ''' Each call overwrites Cancel, so an earlier SetCancel(True) is lost if SetData follows
        ''' it.
        ''' </summary>
        Public Sub SetData(ByVal vFrameWidth As Integer, ByVal vFrameHeight As Integer, ByVal vFrameRate As Integer, ByVal framesProFile As Integer)
            ' Cancel becomes True only when the recorder returns DialogResult.Cancel; OK, or any
            ' other result, gives False.
            SetCancel((FrameRecord.SetData(vFrameWidth, vFrameHeight, vFrameRate, framesProFile) = Windows.Forms.DialogResult.Cancel))
        End Sub

        Public ReadOnly Property Cancel() As Boolean
            Get
                Return _vCancel
            End Get
        End Property
        ''' <summary>
        ''' Forwarded live, like every recorder property below; the wrapped recorder must be
        ''' non-Nothing.
        ''' </summary>
        Public ReadOnly Property IsDataEmpty() As Boolean Implements IFrameRecordProperty.IsDataEmpty
            Get
                Return _vFrameRecord.IsDataEmpty
            End Get
        End Property
        ''' <summary>
        ''' This is also the object that SetData calls through this property.
        ''' </summary>
        Public ReadOnly Property FrameRecord() As IFrameRecord
            Get
                Return _vFrameRecord
            End Get
        End Property
        Public ReadOnly Property IsRecordBegin() As Boolean Implements IFrameRecordProperty.IsRecordBegin
            Get
                Return _vFrameRecord.IsRecordBegin
            End Get
        End Property
        Public ReadOnly Property IsRecording() As Boolean Implements IFrameRecordProperty.IsRecording
            Get
                Return _vFrameRecord.IsRecording
            End Get
        End Property
        Public ReadOnly Property IsPaused() As Boolean Implements IFrameRecordProperty.IsPaused
            Get
                Return _vFrameRecord.IsPaused
            End Get
        End Property
        Public ReadOnly Property Filename() As String Implements IFrameRecordProperty.Filename
            Get
                Return _vFrameRecord.Filename
            End Get
        End Property
        Public ReadOnly Property FrameHeight() As Integer Implements IFrameRecordProperty.FrameHeight
            Get
                Return _vFrameRecord.FrameHeight
            End Get
        End Property
        Public ReadOnly Property FrameWidth() As Integer Implements IFrameRecordProperty.FrameWidth
            Get
                Return _vFrameRecord.FrameWidth
            End Get
        End Property
        ''' <summary>
        ''' Returned as a Double, while SetData accepts only whole frame rates.
        ''' </summary>
        Public ReadOnly Property FrameRate() As Double Implements IFrameRecordProperty.FrameRate
            Get
                Return _vFrameRecord.FrameRate
            End Get
        End Property
        Public ReadOnly Property FrameCounter() As Integer Implements IFrameRecordProperty.FrameCounter
            Get
                Return _vFrameRecord.FrameCounter
            End Get
        End Property
        Public ReadOnly Property Codec() As FrameRecordCodec Implements IFrameRecordProperty.Codec
            Get
                Return _vFrameRecord.Codec
            End Get
        End Property
        Public ReadOnly Property WriteFrameElapsedMilliseconds() As Integer Implements IFrameRecordProperty.WriteFrameElapsedMilliseconds
            Get
                Return _vFrameRecord.WriteFrameElapsedMilliseconds
            End Get
        End Property

        ''' <summary>
        ''' The same value that SetData's framesProFile argument is handed to; this property reads
        ''' it back from the recorder.
        ''' </summary>
        Public ReadOnly Property FramesProFile() As Integer Implements IFrameRecordProperty.FramesProFile
            Get
                Return _vFrameRecord.FramesProFile
            End Get
        End Property

    End Class
End Namespace
