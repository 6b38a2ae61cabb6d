' Event data that wraps an IFrameRecord and adds a cancel flag for the handler to set. Every
' IFrameRecordProperty member is read live from the wrapped record, so its values reflect the
' record's current state, not a snapshot taken when the event was raised. A handler can set Cancel
' directly, or call SetData, which passes frame settings to the record and sets Cancel from the
' dialog result the record returns. The sender can read Cancel after the event to decide whether
' to go on.
#Region " Imports "

Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms

#End Region

Namespace EventArgs 

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class FrameRecordEventArgs
        Inherits System.EventArgs
        Implements IFrameRecordProperty

#Region " Construction and Destruction "

        ''' <summary>
        ''' Cancel starts False; a Nothing record is stored as given, and the forwarding properties
        ''' then depend on it.
        ''' </summary>
        Public Sub New(ByVal vFrameRecord As IFrameRecord)
            _vFrameRecord = vFrameRecord
            _vCancel = False
        End Sub

        Public Sub SetCancel(ByVal value As Boolean)
            _vCancel = value
        End Sub

        ''' <summary>
        ''' Cancel becomes True only when the record's SetData returns DialogResult.Cancel; any
        ''' other result, such as OK, clears a Cancel set earlier.
        ''' </summary>
        Public Sub SetData(ByVal vFrameWidth As Integer, ByVal vFrameHeight As Integer, ByVal vFrameRate As Integer, ByVal framesProFile As Integer)
            SetCancel(FrameRecord.SetData(vFrameWidth, vFrameHeight, vFrameRate, framesProFile) = DialogResult.Cancel)
        End Sub

#End Region

#Region " Variables "

        Private ReadOnly _vFrameRecord As IFrameRecord
        Private _vCancel As Boolean

#End Region

#Region " Properties "
#Region " IFrameRecordProperty "

        ''' <summary>
        ''' Not part of IFrameRecordProperty; it reports only the value last written by SetCancel or
        ''' SetData.
        ''' </summary>
        Public ReadOnly Property Cancel() As Boolean 
            Get
                Return _vCancel
            End Get
        End Property

        ''' <summary>
        ''' Each property below reads through to the wrapped record on every access, so two reads
        ''' can differ if the record changes in between.
        ''' </summary>
        Public ReadOnly Property IsDataEmpty() As Boolean Implements IFrameRecordProperty.IsDataEmpty
            Get
                Return _vFrameRecord.IsDataEmpty
            End Get
        End Property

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

        Public ReadOnly Property Codec() As Enums.FrameRecordCodec Implements IFrameRecordProperty.Codec
            Get
                Return _vFrameRecord.Codec
            End Get
        End Property

        Public ReadOnly Property WriteFrameElapsedMilliseconds() As Integer Implements IFrameRecordProperty.WriteFrameElapsedMilliseconds
            Get
                Return _vFrameRecord.WriteFrameElapsedMilliseconds
            End Get
        End Property

        Public ReadOnly Property FramesProFile() As Integer Implements IFrameRecordProperty.FramesProFile
            Get
                Return _vFrameRecord.FramesProFile
            End Get
        End Property
#End Region
#End Region

    End Class 

End Namespace 
