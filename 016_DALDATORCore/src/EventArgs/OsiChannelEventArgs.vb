' Event argument classes that carry the channel, sample, control or shift value an event concerns.
' Each stores its constructor arguments and exposes them through read-only properties. The classes
' that derive from CancelEventArgs also carry a Cancel flag that handlers can set and the raising
' code can read.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiChannelEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' The field is public, so code can replace the channel after construction even though Channel
    ''' has no setter. SelectedChannelChangedEventArgs inherits this field.
    ''' </summary>
    Public _channel As DALDATOR.Core.INTERFACEs.IOsiChannel
    Public Sub New(ByVal vChannel As DALDATOR.Core.INTERFACEs.IOsiChannel)
        MyBase.New()
        Me._channel = vChannel
    End Sub
    Public ReadOnly Property Channel() As DALDATOR.Core.INTERFACEs.IOsiChannel
        Get
            Return _channel
        End Get
    End Property
End Class
''' <summary>
''' Cancelable notice about one sample of a channel; both the channel and the sample are stored as
''' passed at construction.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiChannelSampleEventArgs
    Inherits System.ComponentModel.CancelEventArgs
    Private _channel As IOsiChannel
    Private _sample As Core.Structures.OsiPointF
    Public Sub New(ByVal channel As DALDATOR.Core.INTERFACEs.IOsiChannel, ByVal sample As DALDATOR.Core.Structures.OsiPointF)
        MyBase.New()
        Me._channel = channel
        Me._sample = sample
    End Sub
    Public ReadOnly Property Channel() As DALDATOR.Core.INTERFACEs.IOsiChannel
        <System.Diagnostics.DebuggerNonUserCode()> Get
            Return Me._channel
        End Get
    End Property
    Public ReadOnly Property Sample() As DALDATOR.Core.Structures.OsiPointF
        <System.Diagnostics.DebuggerNonUserCode()> Get
            Return Me._sample
        End Get
    End Property
End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiControlCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    ''' <summary>
    ''' A public field, as in OsiChannelEventArgs; the OsiControl property only reads it.
    ''' </summary>
    Public _osiControl As DALDATOR.Core.INTERFACEs.IOsiControl
    Public Sub New(ByVal osiControl As DALDATOR.Core.INTERFACEs.IOsiControl)
        MyBase.New()
        Me._osiControl = osiControl
    End Sub
    Public ReadOnly Property OsiControl() As DALDATOR.Core.INTERFACEs.IOsiControl
        Get
            Return Me._osiControl
        End Get
    End Property
End Class
''' <summary>
''' Same content as OsiControlCancelEventArgs but without a Cancel flag, so handlers cannot veto the
''' event.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiControlEventArgs
    Inherits System.EventArgs

    Public _osiControl As DALDATOR.Core.INTERFACEs.IOsiControl
    Public Sub New(ByVal osiControl As DALDATOR.Core.INTERFACEs.IOsiControl)
        MyBase.New()
        Me._osiControl = osiControl
    End Sub
    Public ReadOnly Property OsiControl() As DALDATOR.Core.INTERFACEs.IOsiControl
        Get
            Return Me._osiControl
        End Get
    End Property
End Class
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class OsiHistoryCopiedEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Both controls are stored in the order passed, the online control first.
    ''' </summary>
    Public _onlineControl As DALDATOR.Core.INTERFACEs.IOsiControl
    Public _historyControl As DALDATOR.Core.INTERFACEs.IOsiControl
    Public Sub New(ByVal onlineControl As DALDATOR.Core.INTERFACEs.IOsiControl, ByVal historyControl As DALDATOR.Core.INTERFACEs.IOsiControl)
        MyBase.New()
        Me._onlineControl = onlineControl
        Me._historyControl = historyControl
    End Sub
    Public ReadOnly Property OnlineControl() As DALDATOR.Core.INTERFACEs.IOsiControl
        Get
            Return Me._onlineControl
        End Get
    End Property
    Public ReadOnly Property HistoryControl() As DALDATOR.Core.INTERFACEs.IOsiControl
        Get
            Return Me._historyControl
        End Get
    End Property
End Class
''' <summary>
''' Adds nothing to OsiChannelEventArgs; the separate type lets handlers tell this event apart by
''' its signature.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> Public Class SelectedChannelChangedEventArgs
    Inherits DALDATOR.Core.EventArgs.OsiChannelEventArgs

    Public Sub New(ByVal channel As IOsiChannel)
        MyBase.New(channel)
    End Sub
End Class
''' <summary>
''' Holds the current and the requested channel, and handlers can set Cancel to object to the
''' switch. The constructor keeps only the two channels.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> Public Class SelectedChannelChangingEventArgs
    Inherits System.ComponentModel.CancelEventArgs
    Private _CurChannel As IOsiChannel
    Private _NewChannel As IOsiChannel
    Public Sub New(ByVal curChannel As IOsiChannel, ByVal newChannel As IOsiChannel, ByVal unique As Boolean)
        MyBase.New()
        Me._CurChannel = curChannel
        Me._NewChannel = newChannel
    End Sub
    Public ReadOnly Property CurChannel() As IOsiChannel
        Get
            Return _CurChannel
        End Get
    End Property
    Public ReadOnly Property NewChannel() As IOsiChannel
        Get
            Return _NewChannel
        End Get
    End Property
End Class
''' <summary>
''' Cancelable although named Changed. Shift is the Double given by the raiser, kept together with
''' its channel.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> Public Class OsiChannelShiftChangedEventArgs
    Inherits System.ComponentModel.CancelEventArgs
    Private _shift As Double
    Private _channel As DALDATOR.Core.INTERFACEs.IOsiChannel
    Public Sub New(ByVal channel As DALDATOR.Core.INTERFACEs.IOsiChannel, ByVal shift As Double)
        MyBase.New()
        Me._shift = shift
        Me._channel = channel
    End Sub
    Public ReadOnly Property Channel() As DALDATOR.Core.INTERFACEs.IOsiChannel
        Get
            Return _channel
        End Get
    End Property
    Public ReadOnly Property Shift() As Double
        Get
            Return _shift
        End Get
    End Property
End Class
End Namespace
