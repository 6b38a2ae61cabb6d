' Event-argument classes that carry the objects involved in an event to its handlers: viewers,
' channels, controls, file paths, draw objects, and print or serialization state. Most of them
' take their values in the constructor and expose them through read-only properties. Types derived
' from CancelEventArgs also let a handler set Cancel, which the raiser can check after the event
' returns. A few types carry values back to the raiser: Handled, Failed and Accept, a new input
' value, or an attached image array. Two families pass shared data to a base constructor: the
' offline-viewer arguments pass the viewer, and the draw-object arguments pass their object array
' with a fixed handling type.
Namespace EventArgs
#If False Then ' OsiHistoryCopiedEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Holds two IOsiControl references, one passed as onlineControl and one as historyControl. The
    ''' fields are Public, so a handler can read or replace them directly without going through the
    ''' read-only properties.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class OsiHistoryCopiedEventArgs
        Inherits System.EventArgs
        Public _onlineControl As INTERFACEs.IOsiControl
        Public _historyControl As INTERFACEs.IOsiControl
        ''' <summary>
        ''' Both references are stored without a null check, so either property can return Nothing.
        ''' </summary>
        Public Sub New(onlineControl As INTERFACEs.IOsiControl, historyControl As INTERFACEs.IOsiControl)
            _onlineControl = onlineControl
            _historyControl = historyControl
        End Sub
        Public ReadOnly Property OnlineControl As INTERFACEs.IOsiControl
            Get
                Return _onlineControl
            End Get
        End Property
        Public ReadOnly Property HistoryControl As INTERFACEs.IOsiControl
            Get
                Return _historyControl
            End Get
        End Property
    End Class
#End If
#If False Then ' OsiControlEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Wraps a single IOsiControl. Because _osiControl is Public, the OsiControl property is only
    ''' one of two ways to reach the stored reference.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class OsiControlEventArgs
        Inherits System.EventArgs
        Public _osiControl As INTERFACEs.IOsiControl

        Public Sub New(osiControl As INTERFACEs.IOsiControl)
            _osiControl = osiControl
        End Sub
        Public ReadOnly Property OsiControl() As INTERFACEs.IOsiControl
            Get
                Return _osiControl
            End Get
        End Property
    End Class
#End If
    ''' <summary>
    ''' Pairs a viewer with a file path. It inherits EventArgs directly and keeps its own _viewer
    ''' field rather than deriving from PointStreamViewerOfflineEventArgs, so a handler typed on
    ''' that base class cannot receive it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerOfflineFileEventArgs
        Inherits System.EventArgs

        Private _fullFilename As String
        Private _viewer As INTERFACEs.IPointStreamViewerOffline

        ''' <summary>
        ''' Nothing is validated here: fullFilename reaches handlers exactly as passed, whether it
        ''' is relative, empty or Nothing.
        ''' </summary>
        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline, fullFilename As String)
            _viewer = viewer
            _fullFilename = fullFilename
        End Sub

        Public ReadOnly Property FullFilename As String
            Get
                Return _fullFilename
            End Get
        End Property

        Public ReadOnly Property Viewer As INTERFACEs.IPointStreamViewerOffline
            Get
                Return _viewer
            End Get
        End Property
    End Class

    ''' <summary>
    ''' End-of-save report. Viewer comes from PointStreamViewerOfflineEventArgs, and this class adds
    ''' the path that was written and a flag saying whether the save worked.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerOfflineSaveEndEventArgs
        Inherits PointStreamViewerOfflineEventArgs

        Private _saveFullFilename As String
        Private _saveSuccess As Boolean

        ''' <summary>
        ''' The viewer goes to the base constructor before the local fields are set. saveSuccess is
        ''' stored as given; this class never inspects the file itself.
        ''' </summary>
        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline, saveFullFilename As String, saveSuccess As Boolean)
            MyBase.New(viewer)
            _saveFullFilename = saveFullFilename
            _saveSuccess = saveSuccess
        End Sub

        ''' <summary>
        ''' Because the property is Overridable, a derived class can return a value other than the
        ''' stored _saveFullFilename.
        ''' </summary>
        Public Overridable ReadOnly Property SaveFullFilename As String
            Get
                Return _saveFullFilename
            End Get
        End Property

        ''' <summary>
        ''' Overridable for the same reason as SaveFullFilename; the base implementation returns the
        ''' constructor argument unchanged.
        ''' </summary>
        Public Overridable ReadOnly Property SaveSuccess As Boolean
            Get
                Return _saveSuccess
            End Get
        End Property
    End Class

#If False Then ' SelectedChannelChangedEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Adds no members of its own. The channel handed to the constructor is the one that the
    ''' inherited Channel property returns.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class SelectedChannelChangedEventArgs
        Inherits OsiChannelEventArgs

        Public Sub New(channel As INTERFACEs.IOsiChannel)
            MyBase.new(channel)
        End Sub
    End Class
#End If

#If False Then ' SelectedChannelChangingEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Cancelable notice sent before the selected channel switches. Cancel starts False, as in any
    ''' CancelEventArgs, and a handler that sets it to True asks the raiser not to switch from
    ''' CurChannel to NewChannel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class SelectedChannelChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private _CurChannel As INTERFACEs.IOsiChannel
        Private _NewChannel As INTERFACEs.IOsiChannel
        ''' <summary>
        ''' Both channel references are stored as given, with no check that they differ or are
        ''' non-null.
        ''' </summary>
        Public Sub New(curChannel As INTERFACEs.IOsiChannel, newChannel As INTERFACEs.IOsiChannel, unique As Boolean)
            _CurChannel = curChannel
            _NewChannel = newChannel
        End Sub

        Public ReadOnly Property CurChannel As INTERFACEs.IOsiChannel
            Get
                Return _CurChannel
            End Get
        End Property

        Public ReadOnly Property NewChannel As INTERFACEs.IOsiChannel
            Get
                Return _NewChannel
            End Get
        End Property
    End Class
#End If

    ''' <summary>
    ''' Sent before a save starts. It inherits Cancel and Viewer from
    ''' PointStreamViewerOfflineCancelEventArgs, so a handler can refuse the write to
    ''' SavingFullFilename.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerOfflineSaveBeginEventArgs
        Inherits PointStreamViewerOfflineCancelEventArgs

        Private _savingFullFilename As String

        ''' <summary>
        ''' The viewer goes to the cancelable base first; the target path is kept only in this
        ''' class.
        ''' </summary>
        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline, savingFullFilename As String)
            MyBase.New(viewer)
            _savingFullFilename = savingFullFilename
        End Sub

        Public Overridable ReadOnly Property SavingFullFilename As String
            Get
                Return _savingFullFilename
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base for the cancelable viewer events, combining CancelEventArgs.Cancel with a viewer
    ''' reference. PointStreamViewerOfflineSaveBeginEventArgs builds on it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerOfflineCancelEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private _viewer As INTERFACEs.IPointStreamViewerOffline

        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline)
            _viewer = viewer
        End Sub

        Public ReadOnly Property Viewer As INTERFACEs.IPointStreamViewerOffline
            Get
                Return _viewer
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Progress report for demo sample output. Its two constructors tell a real sample apart from
    ''' an idle tick by setting Idle.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerDemoProgressEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' These are Public mutable fields rather than properties, so any handler can change them
        ''' on the shared instance that later handlers receive.
        ''' </summary>
        Public DeviceNr As Integer

        Public SampleNr As Integer
        Public SampleDate As Date
        Public SampleValue As Single
        Public Idle As Boolean

        ''' <summary>
        ''' Sample constructor: Idle is False and SampleValue is set. For example, New(1, 42, t,
        ''' 23.5F) gives DeviceNr 1, SampleNr 42, SampleDate t, SampleValue 23.5 and Idle False.
        ''' </summary>
        Public Sub New(ByVal deviceNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
            ' Me. is needed here because VB names are case-insensitive: the parameter deviceNr
            ' hides the field DeviceNr, and without Me. the parameter would simply be assigned to
            ' itself.
            Me.DeviceNr = deviceNr
            Me.SampleNr = sampleNr
            Me.SampleDate = sampleDate
            Me.SampleValue = sampleValue
            Me.Idle = False
        End Sub

        ''' <summary>
        ''' Idle constructor: the date is stored in SampleDate and SampleValue keeps its default of
        ''' 0, so handlers must check Idle before they treat SampleValue as a reading.
        ''' </summary>
        Public Sub New(ByVal deviceNr As Integer, ByVal sampleNr As Integer, ByVal idleDate As Date)
            Me.DeviceNr = deviceNr
            Me.SampleNr = sampleNr
            Me.SampleDate = idleDate
            Me.Idle = True
        End Sub
    End Class

#If False Then ' FileCancelEventArgs is built from 016_DALDATORCore/src/EventArgs/FileCancelEventArgs.vb
    ''' <summary>
    ''' Cancelable file event: a handler sets Cancel to stop the pending operation on FullFilename.
    ''' _fullFilename is Friend, so code in the same assembly can change the path after
    ''' construction.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FileCancelEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Friend _fullFilename As String

        Public Sub New(fullFilename As String)
            _fullFilename = fullFilename
        End Sub

        Public ReadOnly Property FullFilename As String
            Get
                Return _fullFilename
            End Get
        End Property
    End Class
#End If

#If False Then ' FileOpenEventArgs is built from 016_DALDATORCore/src/EventArgs/FileOpenEventArgs.vb
    ''' <summary>
    ''' Result of an open attempt: the path together with a Succeeded flag supplied by the raiser.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FileOpenEventArgs
        Inherits System.EventArgs
        Friend _fullFilename As String
        Friend _succeeded As Boolean

        ''' <summary>
        ''' Both values are fixed at construction; the properties have no setters, but the Friend
        ''' fields can still be changed from inside the assembly.
        ''' </summary>
        Public Sub New(fullFilename As String, succeeded As Boolean)
            MyBase.New()
            _fullFilename = fullFilename
            _succeeded = succeeded
        End Sub

        Public ReadOnly Property FullFilename As String
            Get
                Return _fullFilename
            End Get
        End Property

        Public ReadOnly Property Succeeded As Boolean
            Get
                Return _succeeded
            End Get
        End Property
    End Class
#End If

#If False Then ' FileEventArgs is built from 016_DALDATORCore/src/EventArgs/FileEventArgs.vb
    ''' <summary>
    ''' Holds a path only. FileErrorEventArgs derives from it and adds an exception and a Handled
    ''' flag.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FileEventArgs
        Inherits System.EventArgs
        Friend _fullFilename As String

        Public Sub New(fullFilename As String)
            _fullFilename = fullFilename
        End Sub

        Public ReadOnly Property FullFilename As String
            Get
                Return _fullFilename
            End Get
        End Property
    End Class
#End If

#If False Then ' FileErrorEventArgs is built from 016_DALDATORCore/src/EventArgs/FileErrorEventArgs.vb
    ''' <summary>
    ''' File error report. Handled can be written, so a handler can mark the exception as dealt
    ''' with, and the raiser can read the flag back after the event returns.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class FileErrorEventArgs
        Inherits FileEventArgs
        Private _exception As Exception
        Private _handled As Boolean

        ''' <summary>
        ''' The path goes to FileEventArgs. The starting value of Handled is chosen by the caller
        ''' rather than defaulting to False.
        ''' </summary>
        Public Sub New(fullFilename As String, exception As Exception, handled As Boolean)
            MyBase.New(fullFilename)
            _exception = exception
            _handled = handled
        End Sub

        Public ReadOnly Property Exception As Exception
            Get
                Return _exception
            End Get
        End Property

        Public Property Handled As Boolean
            Get
                ' _Handled and _handled are the same field, because VB identifiers ignore case.
                Return _Handled
            End Get
            Set(value As Boolean)
                _Handled = value
            End Set
        End Property
    End Class
#End If

#If False Then ' InputTextBoxAcceptingEventArgs is built from 016_DALDATORCore/src/EventArgs/InputTextBoxAcceptingEventArgs.vb
    ''' <summary>
    ''' Validation arguments for an InputTextBox. Every value property reads from or writes to the
    ''' text box, so this object is a live view of its current state, not a snapshot taken when the
    ''' event was raised.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class InputTextBoxAcceptingEventArgs
        Inherits System.EventArgs
        Private _accept As Boolean
        Private _inputTextBox As Core.Classes.InputTextBox

        ''' <summary>
        ''' Delegates to the two-argument constructor with accept True, so a handler has to set
        ''' Accept to False to reject the value.
        ''' </summary>
        Public Sub New(inputTextBox As Classes.InputTextBox)
            Me.new(inputTextBox, True)
        End Sub

        Public Sub New(inputTextBox As Classes.InputTextBox, accept As Boolean)
            ' The null check comes first because each property dereferences _inputTextBox. A
            ' missing text box therefore fails here with ExNullParamException naming
            ' "inputTextBox", instead of failing later inside a handler.
            If inputTextBox Is Nothing Then
                Throw New Classes.ExNullParamException("inputTextBox")
            Else
                _inputTextBox = inputTextBox
            End If

            _accept = accept
        End Sub

        ''' <summary>
        ''' Passes the value to the text box's SetTempValue. The NewValue setter also calls this
        ''' method, so both ways of writing behave the same.
        ''' </summary>
        Public Sub SetNewValue(value As Single)
            _inputTextBox.SetTempValue(value)
        End Sub

        ''' <summary>
        ''' The getter reads TempValue on every call. After NewValue = 5, a read returns whatever
        ''' the text box now reports as TempValue, which this class does not cache.
        ''' </summary>
        Public Property NewValue As Single
            Get
                Return _inputTextBox.TempValue
            End Get
            Set(value As Single)
                SetNewValue(value)
            End Set
        End Property

        ''' <summary>
        ''' The range check is left to the text box; this class adds no bounds of its own.
        ''' </summary>
        Public ReadOnly Property NewValueOutOfRange As Boolean
            Get
                Return _inputTextBox.TempValueOutOfRange
            End Get
        End Property

        ''' <summary>
        ''' Like NewValueOutOfRange, this simply passes through the matching TempValue property of
        ''' the text box.
        ''' </summary>
        Public ReadOnly Property NewValueOnTrack As Boolean
            Get
                Return _inputTextBox.TempValueOnTrack
            End Get
        End Property

        ''' <summary>
        ''' Reads the text box's committed Value, so handlers can compare it with NewValue, which
        ''' comes from TempValue.
        ''' </summary>
        Public ReadOnly Property CurValue As Single
            Get
                Return _inputTextBox.Value
            End Get
        End Property

        ''' <summary>
        ''' The raiser reads this after handlers run; any handler can turn acceptance on or off, and
        ''' the last write wins.
        ''' </summary>
        Public Property Accept As Boolean
            Get
                Return _accept
            End Get
            Set(value As Boolean)
                _accept = value
            End Set
        End Property
    End Class
#End If

#If False Then ' InputTextBoxEditEndEventArgs is built from 016_DALDATORCore/src/EventArgs/InputTextBoxEditEndEventArgs.vb
    ''' <summary>
    ''' Records why editing ended, as a TextBoxInputEndEditReason value fixed at construction.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class InputTextBoxEditEndEventArgs
        Inherits System.EventArgs

        Private _endEditReason As Core.Enums.TextBoxInputEndEditReason

        Public Sub New(endEditReason As Core.Enums.TextBoxInputEndEditReason)
            _endEditReason = endEditReason
        End Sub

        Public ReadOnly Property EndEditReason As Core.Enums.TextBoxInputEndEditReason
            Get
                Return _endEditReason
            End Get
        End Property
    End Class
#End If
#If False Then ' TemperatureAvailableEventArgs is built from 016_DALDATORCore/src/EventArgs/TemperatureAvailableEventArgs.vb
    ''' <summary>
    ''' A device's temperature reading with its unit and pyrometer range. The DebuggerDisplay
    ''' attribute makes the debugger show the ToString result for an instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(), System.Diagnostics.DebuggerDisplayAttribute("{ToString}")> _
    Public Class TemperatureAvailableEventArgs
        Inherits System.EventArgs
        Private _vTemperature As Double
        Private _vUnit As String
        Private _vPyrometerRange As Core.Structures.Range

        Private _vDeviceNr As Integer
        Private _vDeviceName As String

        ''' <summary>
        ''' Every value is stored as passed. Temperature is not converted between units and is not
        ''' checked against vPyrometerRange.
        ''' </summary>
        Public Sub New(ByVal vTemperature As Double, ByVal vUnit As String, ByVal vPyrometerRange As Core.Structures.Range, ByVal vDeviceNr As Integer, ByVal vDeviceName As String)
            _vTemperature = vTemperature
            _vUnit = vUnit
            _vPyrometerRange = vPyrometerRange
            _vDeviceNr = vDeviceNr
            _vDeviceName = vDeviceName
        End Sub
        Public ReadOnly Property DeviceNr() As Integer
            Get
                Return _vDeviceNr
            End Get
        End Property
        Public ReadOnly Property DeviceName() As String
            Get
                Return _vDeviceName
            End Get
        End Property
        Public ReadOnly Property Temperature() As Double
            Get
                Return _vTemperature
            End Get
        End Property
        Public ReadOnly Property Unit() As String
            Get
                Return _vUnit
            End Get
        End Property
        Public ReadOnly Property PyrometerRange() As Core.Structures.Range
            Get
                Return _vPyrometerRange
            End Get
        End Property

        ''' <summary>
        ''' The &amp; operator turns the numbers into text using the current culture. For example,
        ''' DeviceNr 2, DeviceName "P1" and Temperature 850.5 give "2- P1{850.5}", and the decimal
        ''' separator depends on that culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DeviceNr & "- " & DeviceName & "{" & Temperature & "}"
        End Function
    End Class
#End If

#If False Then ' OsiChannelEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Wraps a single channel and serves as the base of SelectedChannelChangedEventArgs. _channel
    ''' is Public, so it can be replaced after construction.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class OsiChannelEventArgs
        Inherits System.EventArgs
        Public _channel As INTERFACEs.IOsiChannel

        Public Sub New(vChannel As INTERFACEs.IOsiChannel)
            _channel = vChannel
        End Sub

        Public ReadOnly Property Channel As INTERFACEs.IOsiChannel
            Get
                Return _channel
            End Get
        End Property
    End Class
#End If

#If False Then ' OsiChannelSampleEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Cancelable per-sample event: a handler can set Cancel to signal that this sample for Channel
    ''' should not be taken.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class OsiChannelSampleEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private _channel As INTERFACEs.IOsiChannel
        Private _sample As Structures.OsiPointF

        ''' <summary>
        ''' The channel and sample are kept as given; nothing checks that the sample belongs to the
        ''' channel.
        ''' </summary>
        Public Sub New(channel As INTERFACEs.IOsiChannel, sample As Structures.OsiPointF)
            _channel = channel
            _sample = sample
        End Sub

        Public ReadOnly Property Channel As INTERFACEs.IOsiChannel
            Get
                Return _channel
            End Get
        End Property

        Public ReadOnly Property Sample As Structures.OsiPointF
            Get
                Return _sample
            End Get
        End Property
    End Class
#End If
#If False Then ' OsiChannelShiftChangedEventArgs is built from 016_DALDATORCore/src/EventArgs/OsiChannelEventArgs.vb
    ''' <summary>
    ''' Cancelable notice of a channel shift: Shift holds the value for Channel, and setting Cancel
    ''' signals the raiser to refuse it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class OsiChannelShiftChangedEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private _shift As Double
        Private _channel As INTERFACEs.IOsiChannel

        Public Sub New(channel As INTERFACEs.IOsiChannel, shift As Double)
            _shift = shift
            _channel = channel
        End Sub

        Public ReadOnly Property Channel As INTERFACEs.IOsiChannel
            Get
                Return _channel
            End Get
        End Property
        Public ReadOnly Property Shift As Double
            Get
                Return _shift
            End Get
        End Property
    End Class
#End If
#If False Then ' AxisEventArgs is built from 016_DALDATORCore/src/EventArgs/AxisEventArgs.vb
    ''' <summary>
    ''' Axis event for a zoom control. Its derived properties test the control's interfaces again on
    ''' every read, and TypeOf on Nothing is False, so a null Control makes every flag False and
    ''' RangeArray Nothing.
    ''' </summary>
    Public Class AxisEventArgs
        Inherits System.EventArgs

        Private _control As DALDATOR.Core.INTERFACEs.IZoomControl
        Private _direction As DALDATOR.Core.Enums.Axis

        ''' <summary>
        ''' The control and axis direction are stored without checks; all later classification is
        ''' worked out lazily from the stored control.
        ''' </summary>
        Public Sub New(control As INTERFACEs.IZoomControl, direction As Enums.Axis)
            _control = control
            _direction = direction
        End Sub

        Public ReadOnly Property Control As INTERFACEs.IZoomControl
            Get
                Return _control
            End Get
        End Property

        Public ReadOnly Property Direction As Enums.Axis
            Get
                Return _direction
            End Get
        End Property

        ''' <summary>
        ''' True only if the control implements IOsiSameScaling and its Unique equals Right. Any
        ''' other control, or a Nothing control, yields False.
        ''' </summary>
        Public ReadOnly Property IsSameScalingRightControl As Boolean
            Get
                If TypeOf Control Is INTERFACEs.IOsiSameScaling Then
                    Dim s As INTERFACEs.IOsiSameScaling = CType(Control, INTERFACEs.IOsiSameScaling)
                    Return s.Unique = Enums.UniqueState.Right
                End If
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Same test as IsSameScalingRightControl, but comparing Unique with Left.
        ''' </summary>
        Public ReadOnly Property IsSameScalingLeftControl As Boolean
            Get
                If TypeOf Control Is INTERFACEs.IOsiSameScaling Then
                    Dim s As INTERFACEs.IOsiSameScaling = CType(Control, INTERFACEs.IOsiSameScaling)
                    Return s.Unique = Enums.UniqueState.Left
                End If
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Same test again, comparing Unique with All. Because the three flags compare one Unique
        ''' value, at most one of them is True at a time.
        ''' </summary>
        Public ReadOnly Property IsSameScalingBothControl As Boolean
            Get
                If TypeOf Control Is INTERFACEs.IOsiSameScaling Then
                    Dim s As INTERFACEs.IOsiSameScaling = CType(Control, INTERFACEs.IOsiSameScaling)
                    Return s.Unique = Enums.UniqueState.All
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Same-scaling controls are excluded first, so a control that implements both
        ''' IOsiSameScaling and IOsiChannel counts as not a channel control.
        ''' </summary>
        Public ReadOnly Property IsChannelControl As Boolean
            Get
                If TypeOf Control Is INTERFACEs.IOsiSameScaling Then
                    Return False
                Else
                    Return TypeOf Control Is INTERFACEs.IOsiChannel
                End If
            End Get
        End Property

        ''' <summary>
        ''' This test is independent of IsChannelControl, so both flags are True for a control that
        ''' implements IOsiControl and IOsiChannel but not IOsiSameScaling.
        ''' </summary>
        Public ReadOnly Property IsViewerControl As Boolean
            Get
                Return TypeOf Control Is INTERFACEs.IOsiControl
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the control is not an IOsiControl, so callers must check for that
        ''' before indexing. Otherwise it returns whatever the control's own RangeArray returns.
        ''' </summary>
        Public ReadOnly Property RangeArray As Structures.RangeF()
            Get
                If TypeOf Control Is INTERFACEs.IOsiControl Then
                    Return CType(Control, INTERFACEs.IOsiControl).RangeArray
                End If
                Return Nothing
            End Get
        End Property

    End Class
#End If

    ''' <summary>
    ''' Cancelable event about a trend control; a handler sets Cancel to signal that the raiser
    ''' should not go on with the pending action.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class TrendControlEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private _Control As INTERFACEs.ITrendControl

        Public Sub New(control As INTERFACEs.ITrendControl)
            _Control = control
        End Sub

        Public ReadOnly Property Control As INTERFACEs.ITrendControl
            Get
                Return _Control
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sent after a file header has been loaded for a viewer. Viewer comes from
    ''' PointStreamViewerOfflineEventArgs, and OfflineData holds what was read.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerHeaderLoadedEventArgs
        Inherits PointStreamViewerOfflineEventArgs
        Private _OfflineData As Core.Classes.OsiOfflineData

        ''' <summary>
        ''' The viewer goes to the base constructor; offlineData is stored as given, so Nothing is
        ''' passed through to handlers.
        ''' </summary>
        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline, offlineData As Classes.OsiOfflineData)
            MyBase.New(viewer)
            _OfflineData = offlineData
        End Sub

        Public ReadOnly Property OfflineData As Core.Classes.OsiOfflineData
            Get
                Return _OfflineData
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Cancelable notice sent before the selected viewer changes. A handler that sets Cancel
    ''' signals that CurrentViewerControl should stay selected instead of NextViewerControl.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamSelectedViewerChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private _CurrentViewerControl As INTERFACEs.IPointStreamViewerOffline
        Private _NextViewerControl As INTERFACEs.IPointStreamViewerOffline

        ''' <summary>
        ''' Both viewer references are stored as given, and either one may be Nothing.
        ''' </summary>
        Public Sub New(currentViewerControl As INTERFACEs.IPointStreamViewerOffline, nextViewerControl As INTERFACEs.IPointStreamViewerOffline)
            _CurrentViewerControl = currentViewerControl
            _NextViewerControl = nextViewerControl
        End Sub

        Public ReadOnly Property CurrentViewerControl As INTERFACEs.IPointStreamViewerOffline
            Get
                Return _CurrentViewerControl
            End Get
        End Property
        Public ReadOnly Property NextViewerControl As INTERFACEs.IPointStreamViewerOffline
            Get
                Return _NextViewerControl
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base for the non-cancelable viewer events: PointStreamViewerOfflineSaveEndEventArgs and
    ''' PointStreamViewerHeaderLoadedEventArgs pass their viewer to it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class PointStreamViewerOfflineEventArgs
        Inherits System.EventArgs

        Private _viewer As INTERFACEs.IPointStreamViewerOffline

        Public Sub New(viewer As INTERFACEs.IPointStreamViewerOffline)
            _viewer = viewer
        End Sub

        Public ReadOnly Property Viewer() As INTERFACEs.IPointStreamViewerOffline
            Get
                Return _viewer
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Cancelable request to change the cursor: a handler sets Cancel to signal that the cursor
    ''' should not switch to Cursor. _Cursor is Public, so a handler can also put in a different
    ''' cursor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class CursorChangeRequiredEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public _Cursor As System.Windows.Forms.Cursor
        Public Sub New(cursor As System.Windows.Forms.Cursor)
            _Cursor = cursor
        End Sub
        Public ReadOnly Property Cursor As System.Windows.Forms.Cursor
            Get
                Return _Cursor
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Cancelable event about a trend channel; Cancel tells the raiser whether to go on with the
    ''' action for Channel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class TrendChannelEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private _Channel As INTERFACEs.ITrendChannel
        Public Sub New(channel As INTERFACEs.ITrendChannel)
            _Channel = channel
        End Sub
        Public ReadOnly Property Channel As INTERFACEs.ITrendChannel
            Get
                Return _Channel
            End Get
        End Property

    End Class

#If False Then ' DrawObjectEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Wraps a single draw object reference, fixed at construction.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Class DrawObjectEventArgs
        Inherits System.EventArgs

        Private _DrawObject As INTERFACEs.IDrawObject

        Public Sub New(drawObject As INTERFACEs.IDrawObject)
            _DrawObject = drawObject
        End Sub

        Public ReadOnly Property DrawObject As INTERFACEs.IDrawObject
            Get
                Return _DrawObject
            End Get
        End Property
    End Class
#End If

#If False Then ' FilePrintEndEventArgs is built from 016_DALDATORCore/src/EventArgs/FilePrintEndEventArgs.vb
    ''' <summary>
    ''' End-of-print arguments that read everything through the file manager on each access, so the
    ''' values reflect the manager's state at the time of the read.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FilePrintEndEventArgs
        Inherits System.EventArgs

        Friend _Filemanager As INTERFACEs.IFileManager

        Public Sub New(filemanager As INTERFACEs.IFileManager)
            _Filemanager = filemanager
        End Sub

        '*************************************************
        'Gibt den Printobject Container frei
        '*************************************************
        Public Sub ReleasePrintImageArray()
            ' Passes the release to the file manager; PrintImageArray then returns whatever the
            ' manager holds after that call.
            _Filemanager.ReleasePrintImageArray()
        End Sub

        Public ReadOnly Property PrintImageArray As System.Drawing.Bitmap()
            Get
                Return _Filemanager.PrintImageArray
            End Get
        End Property

        ''' <summary>
        ''' Passes through the file manager's PrintJobAvialable flag; the property keeps the
        ''' manager's spelling.
        ''' </summary>
        Public ReadOnly Property PrintJobAvialable() As Boolean
            Get
                Return _Filemanager.PrintJobAvialable
            End Get
        End Property

    End Class
#End If

#If False Then ' FileCopyClipEventArgs is built from 016_DALDATORCore/src/EventArgs/FileCopyClipEventArgs.vb
    ''' <summary>
    ''' Starts with no image. A handler supplies one through SetImage, and the raiser reads Image
    ''' after the event. If no handler sets it, Image stays Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FileCopyClipEventArgs
        Inherits System.EventArgs

        Friend _Image As System.Drawing.Bitmap

        Public Sub New()
            MyBase.new()
        End Sub

        Public Sub SetImage(copyClipImage As System.Drawing.Bitmap)
            _Image = copyClipImage
        End Sub

        Public ReadOnly Property Image As System.Drawing.Bitmap
            Get
                Return _Image
            End Get
        End Property
    End Class
#End If
#If False Then ' DrawObjectDeletedEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Passes the array unchanged to DrawObjectEdittedEventArgs with the handling type Deleted.
    ''' Most of the draw-object subclasses below differ only in that fixed type.
    ''' </summary>
    Public Class DrawObjectDeletedEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Deleted)
        End Sub
    End Class
#End If
#If False Then ' DrawObjectLoadEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Load variant: along with the objects, it carries the FileSerializationEventArgs of the load,
    ''' so handlers can reach its formatter, stream and file name.
    ''' </summary>
    Public Class DrawObjectLoadEventArgs : Inherits DrawObjectEdittedEventArgs
        Private _SerializationEventArgs As FileSerializationEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject(), vSerializationEventArgs As FileSerializationEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Load)
            _SerializationEventArgs = vSerializationEventArgs
        End Sub
        Public ReadOnly Property FileSerializationEventArgs As FileSerializationEventArgs
            Get
                Return _SerializationEventArgs
            End Get
        End Property
    End Class
#End If
#If False Then ' DrawObjectMoveEndEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Fixes the handling type to Moved, unlike DrawObjectMoveEventArgs, which uses Move.
    ''' </summary>
    Public Class DrawObjectMoveEndEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Moved)
        End Sub
    End Class
#End If
#If False Then ' DrawObjectSelectionChangedEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    Public Class DrawObjectSelectionChangedEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            ' An empty array gives Unselect and anything else gives Select; for example, 0 objects
            ' yields Unselect and 3 yield Select. A Nothing array throws on .Length. IIf returns
            ' Object, which is converted back to the enum when passed on.
            MyBase.New(vCreatedDrawObjects, IIf(vCreatedDrawObjects.Length = 0, Enums.DrawObjectHandlingType.Unselect, Enums.DrawObjectHandlingType.Select))
        End Sub
    End Class
#End If
#If False Then ' DrawObjectResizeEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Fixes the handling type to Resize, while DrawObjectResizeEndEventArgs uses Resized.
    ''' </summary>
    Public Class DrawObjectResizeEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Resize)
        End Sub
    End Class
#End If
#If False Then ' DrawObjectResizeEndEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    Public Class DrawObjectResizeEndEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Resized)
        End Sub
    End Class
#End If
#If False Then ' DrawObjectPaintEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Paint variant: exposes the Graphics and ClipRectangle of the wrapped PaintEventArgs, and
    ''' each can be reached even when no PaintEventArgs was given.
    ''' </summary>
    Public Class DrawObjectPaintEventArgs : Inherits DrawObjectEdittedEventArgs
        Private _e As System.Windows.Forms.PaintEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject(), e As System.Windows.Forms.PaintEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Paint)
            _e = e
        End Sub
        Public ReadOnly Property ClipRectangle() As System.Drawing.Rectangle
            Get
                ' Rectangle is a structure, so Return Nothing here gives an empty Rectangle with
                ' all values zero, not a null reference.
                If _e Is Nothing Then Return Nothing
                Return _e.ClipRectangle
            End Get
        End Property
        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                ' Graphics is a reference type, so here Nothing really is a null reference that
                ' handlers must check.
                If _e Is Nothing Then Return Nothing
                Return _e.Graphics
            End Get
        End Property
    End Class
#End If
#If False Then ' DrawObjectMoveEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    Public Class DrawObjectMoveEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Move)
        End Sub
    End Class
#End If
#If False Then ' DrawObjectCreatedEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Fixes the handling type to Created for a newly created set of draw objects.
    ''' </summary>
    Public Class DrawObjectCreatedEventArgs : Inherits DrawObjectEdittedEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject())
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Created)
        End Sub
    End Class
#End If

#If False Then ' DrawObjectEdittedEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Common base for the draw-object events: the affected objects plus a DrawObjectHandlingType
    ''' telling which operation the event reports.
    ''' </summary>
    Public Class DrawObjectEdittedEventArgs
        Inherits System.EventArgs
        Private _vDrawObjects As INTERFACEs.IDrawObject()
        Private _vHandlingType As Enums.DrawObjectHandlingType
        ''' <summary>
        ''' The array reference is stored as it is, so changes the caller later makes to its
        ''' elements show through DrawObjects.
        ''' </summary>
        Public Sub New(vEdittedDrawObjects As INTERFACEs.IDrawObject(), vHandlingType As Enums.DrawObjectHandlingType)
            _vDrawObjects = vEdittedDrawObjects
            _vHandlingType = vHandlingType
        End Sub

        Public ReadOnly Property DrawObjects() As INTERFACEs.IDrawObject()
            Get
                Return _vDrawObjects
            End Get
        End Property

        Public ReadOnly Property HandlingType() As Enums.DrawObjectHandlingType
            Get
                Return _vHandlingType
            End Get
        End Property
    End Class
#End If
#If False Then ' DrawObjectSaveEventArgs is built from 016_DALDATORCore/src/EventArgs/DrawObjectEventArgs.vb
    ''' <summary>
    ''' Save variant: like the load variant, it carries the FileSerializationEventArgs used for
    ''' writing along with the objects.
    ''' </summary>
    Public Class DrawObjectSaveEventArgs : Inherits DrawObjectEdittedEventArgs
        Private _SerializationEventArgs As FileSerializationEventArgs
        Public Sub New(vCreatedDrawObjects As INTERFACEs.IDrawObject(), vSerializationEventArgs As FileSerializationEventArgs)
            MyBase.New(vCreatedDrawObjects, Enums.DrawObjectHandlingType.Save)
            _SerializationEventArgs = vSerializationEventArgs
        End Sub
        Public ReadOnly Property FileSerializationEventArgs As FileSerializationEventArgs
            Get
                Return _SerializationEventArgs
            End Get
        End Property
    End Class
#End If

#If False Then ' FilesDroppedEventArgs is built from 016_DALDATORCore/src/EventArgs/ToolDragDropFile.vb
    ''' <summary>
    ''' Files dropped onto a control. The paths are stored in a System.Array field, and FileArray
    ''' converts them back to String() on each read.
    ''' </summary>
    Public Class FilesDroppedEventArgs
        Inherits System.EventArgs

        Friend _fileArray As System.Array

        Public Sub New(fileArray As String())
            _fileArray = fileArray
        End Sub

        Public ReadOnly Property FileArray As String()
            Get
                Return _fileArray
            End Get
        End Property
    End Class
#End If
#If False Then ' FilePrintBeginEventArgs is built from 016_DALDATORCore/src/EventArgs/FilePrintBeginEventArgs.vb
    ''' <summary>
    ''' Cancelable start-of-print arguments. They carry the dialog, document and flags chosen by the
    ''' raiser, and a handler can attach bitmaps through SetPrintImageArray for the raiser to read
    ''' back.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FilePrintBeginEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Friend _PrintDialog As System.Windows.Forms.PrintDialog
        Friend _PrintDocument As System.Drawing.Printing.PrintDocument
        Friend _PrintImageArray() As System.Drawing.Bitmap
        Friend _PrintFast As Boolean
        Friend _PrintPreviewed As Boolean
        Friend _PrintAction As System.Drawing.Printing.PrintAction

        ''' <summary>
        ''' Every argument is stored as given; PrintImageArray stays Nothing until
        ''' SetPrintImageArray is called.
        ''' </summary>
        Public Sub New(printDialog As System.Windows.Forms.PrintDialog, printDocument As System.Drawing.Printing.PrintDocument, printFast As Boolean, printPreviewed As Boolean, printAction As System.Drawing.Printing.PrintAction)
            _PrintDialog = printDialog
            _PrintDocument = printDocument
            _PrintFast = printFast

            _PrintPreviewed = printPreviewed
            _PrintAction = printAction
        End Sub

        Public Sub SetPrintImageArray(printImageArray As System.Drawing.Bitmap())
            _PrintImageArray = printImageArray
        End Sub

        Public ReadOnly Property PrintImageArray As System.Drawing.Bitmap()
            Get
                Return _PrintImageArray
            End Get
        End Property

        Public ReadOnly Property PrintDialog As System.Windows.Forms.PrintDialog
            Get
                Return _PrintDialog
            End Get
        End Property

        Public ReadOnly Property PrintDocument As System.Drawing.Printing.PrintDocument
            Get
                Return _PrintDocument
            End Get
        End Property

        Public ReadOnly Property PrintFast As Boolean
            Get
                Return _PrintFast
            End Get
        End Property

        Public ReadOnly Property PrintPreviewed As Boolean
            Get
                Return _PrintPreviewed
            End Get
        End Property

        Public ReadOnly Property PrintAction As System.Drawing.Printing.PrintAction
            Get
                Return _PrintAction
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no document was supplied; otherwise it returns the document's
        ''' DefaultPageSettings.
        ''' </summary>
        Public ReadOnly Property PageSettings As System.Drawing.Printing.PageSettings
            Get
                If _PrintDocument Is Nothing Then
                    Return Nothing
                Else
                    Return _PrintDocument.DefaultPageSettings
                End If
            End Get
        End Property
    End Class
#End If

#If False Then ' FileSerializationEventArgs is built from 016_DALDATORCore/src/EventArgs/FileSerializationEventArgs.vb
    ''' <summary>
    ''' Serialization context shared with handlers: the formatter, the stream and the file name.
    ''' Failed starts False, and a handler sets it so that the raiser can learn of an error after
    ''' the event returns.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class FileSerializationEventArgs
        Inherits System.EventArgs

        Friend _formatter As System.Runtime.Serialization.IFormatter
        Friend _serializationStream As System.IO.Stream
        Friend _fullFileName As String
        Friend _failed As Boolean
        ''' <summary>
        ''' The stream and formatter are stored as given; opening, positioning and closing the
        ''' stream are left to the code that supplied it.
        ''' </summary>
        Public Sub New(formatter As System.Runtime.Serialization.IFormatter, serializationStream As System.IO.Stream, fullFileName As String)
            _formatter = formatter
            _serializationStream = serializationStream
            _fullFileName = fullFileName
        End Sub

        Public ReadOnly Property Formatter As System.Runtime.Serialization.IFormatter
            Get
                Return _formatter
            End Get
        End Property

        Public ReadOnly Property SerializationStream As System.IO.Stream
            Get
                Return _serializationStream
            End Get
        End Property

        ''' <summary>
        ''' Any handler can set or clear Failed, so the value the raiser reads is the last one
        ''' written.
        ''' </summary>
        Public Property Failed As Boolean
            Get
                Return _failed
            End Get
            Set
                _failed = value
            End Set
        End Property

        Public ReadOnly Property FileName As String
            Get
                Return _fullFileName
            End Get
        End Property
    End Class
#End If

#If False Then ' RoiObjectsEventArgs is built from 016_DALDATORCore/src/EventArgs/ToolBarMenuEvents.vb
    ''' <summary>
    ''' Cancelable event over an array of ROI objects. The DebuggerDisplay attribute shows the
    ''' ToString result, and the array is stored and returned as the same reference.
    ''' </summary>
    <System.Diagnostics.DebuggerDisplayAttribute("{ToString}")> _
    Public Class RoiObjectsEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private _vRoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject()

        Public Sub New(vRoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject())
            _vRoiObjects = vRoiObjects
        End Sub

        Public ReadOnly Property RoiObjects As DALDATOR.Core.INTERFACEs.IRoiObject()
            Get
                Return _vRoiObjects
            End Get
        End Property
    End Class
#End If
End Namespace
