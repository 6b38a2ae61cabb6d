' Carries the settings needed to open an osi graphic, in two modes: detached, where values passed
' to a constructor sit in the fields, and attached to an IOsiControl, where many getters read live
' values from the control and its channels, and the array getters copy them back into the fields.
' Assigning OsiControl resizes the five per-channel arrays to the control's channel count and
' hands the control to the tabpage settings. OsiOnlineData adds x and history intervals, checked
' at construction, and derives a save mode from a file name and an interval. OsiOfflineData adds
' start and end dates and a file name, and keeps its sample count fixed. Disposing deletes the
' owned tabpage settings, detaches the control and drops the flags.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures

Namespace Classes
    ''' <summary>
    ''' General informations to create an osi graphic instance.
    ''' </summary>
    ''' <remarks>
    ''' This class is entiry accessible (all properties and field variables).
    ''' But, it contains a Property <c>OsiControl</c> which can set to a existing OsiControl.
    ''' If, <c>OsiControl</c> are set, all other values ar loaded from the existing OsiControl.
    ''' This is usefull, if you safe a graphic to an xml file and save only PointStreamName.
    ''' </remarks>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class OsiOpenData : Implements IDisposableEx

        ''' <summary>
        ''' Used only while detached; once a control is attached, ChannelCount reports the control's
        ''' channel count instead, and this field is left untouched.
        ''' </summary>
        Friend _channelCount As Integer
        ''' <summary>
        ''' Per-channel value ranges, one entry per channel index; this array and the four below are
        ''' resized together whenever OsiControl changes.
        ''' </summary>
        Friend _rangeYarray() As RangeF
        Friend _rangeYunitArray() As String
        Friend _rangeYnameArray() As String
        Friend _penArray() As Pen
        Friend _uniqueArray() As UniqueState
        Friend _osiControl As IOsiControl
        Friend _sampleCount As Integer
        ''' <summary>
        ''' Starts True, so an instance built with the parameterless constructor reports points as
        ''' marked, while the parameterized constructor defaults the same setting to False.
        ''' </summary>
        Friend _pointMarked As Boolean = True
        ''' <summary>
        ''' Owned by this object: Dispose deletes it through disposeTabpageSettings.
        ''' </summary>
        Friend _tabpageSettings As OsiTabpageSettings
        Friend _rangeXgridCount As Integer
        Friend _rangeXgridHistoryBoardCount As Integer
        ''' <summary>
        ''' Jagged: the outer index is the channel and the inner array holds that channel's flags,
        ''' so _flagArray(1)(0) is the first flag of the second channel; the OsiControl setter does
        ''' not resize it, only the FlagArray getter does.
        ''' </summary>
        Friend _flagArray()() As OsiFlagData
        Friend _pointTotalClipVisible As Boolean
        Public Const DefaultPointTotalClipVisible As Boolean = False
        Friend _rangeXdisplayFormat As String
        Friend _rangeXzoomMinDiff As Integer

#Region " Constants "

        ''' <summary>
        ''' Placeholder tokens concatenated into the x-axis display format defaults below, with
        ''' sNewLine separating their parts.
        ''' </summary>
        Public Const sDate As String = "{date}"
        Public Const sDay As String = "{day}"
        Public Const sTime As String = "{time}"
        Public Const sStopwatch As String = "{sw}"
        Public Const sTotalMS As String = "{ms}"
        Public Const sNewLine As String = "/"

        ''' <summary>
        ''' Evaluates to "{time}/{date}/{sw}", three parts joined by the separator.
        ''' </summary>
        Public Const DefaultRangeXdisplayFormat As String = sTime & sNewLine & _
                                                            sDate & sNewLine & _
                                                            sStopwatch
        ''' <summary>
        ''' Same as the default except that the last part is a single space instead of the stopwatch
        ''' token: "{time}/{date}/ ".
        ''' </summary>
        Public Const DefaultRangeXdisplayFormat_FOT As String = sTime & sNewLine & _
                                                                sDate & sNewLine & _
                                                                " "

        ''' <summary>
        ''' Base default of 1; OsiOnlineData uses Int32.MaxValue as its own default, and the
        ''' header-based OsiOfflineData constructor passes 1 explicitly.
        ''' </summary>
        Public Const DefaultRangeXgridHistoryBoardCount As Integer = 1

        Public Const DefaultRangeXgridCount As Integer = 3

        Public Const DefaultRangeXzoomMinDiff As Integer = 1000

#End Region

        ''' <summary>
        ''' Leaves every array and the control as Nothing and all counts at zero; only the field
        ''' initializer for _pointMarked applies.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal osiControl As IOsiControl)
            If osiControl Is Nothing Then Throw New ExNullParamException(NameOf(osiControl))

            ' Assigned through the property rather than the field, so the per-channel arrays are
            ' sized to the control's channels and any tabpage settings receive the control.
            Me.OsiControl = osiControl
        End Sub

        ''' <summary>
        ''' Stores every argument as given: arrays are kept by reference rather than copied, and
        ''' their lengths are not checked against channelCount, so a caller that later edits an
        ''' array changes this object's detached values.
        ''' </summary>
        Public Sub New(ByVal channelCount As Integer, _
                       ByVal rangeYarray() As RangeF, _
                       Optional ByVal rangeYunitArray() As String = Nothing, _
                       Optional ByVal rangeYnameArray() As String = Nothing, _
                       Optional ByVal penArray() As Pen = Nothing, _
                       Optional ByVal uniqueArray() As UniqueState = Nothing, _
                       Optional ByVal sampleCount As Integer = 0, _
                       Optional ByVal pointMarked As Boolean = False, _
                       Optional ByVal pointTotalClipVisible As Boolean = False, _
                       Optional ByVal tabpageSettings As OsiTabpageSettings = Nothing, _
                       Optional ByVal flagArray()() As OsiFlagData = Nothing, _
                       Optional ByVal rangeXgridCount As Integer = DefaultRangeXgridCount, _
                       Optional ByVal rangeXgridHistoryBoardCount As Integer = DefaultRangeXgridHistoryBoardCount, _
                       Optional ByVal rangeXdisplayFormat As String = DefaultRangeXdisplayFormat, _
                       Optional ByVal rangeXzoomMinDiff As Integer = DefaultRangeXzoomMinDiff)
            _channelCount = channelCount
            _rangeYarray = rangeYarray
            _rangeYunitArray = rangeYunitArray
            _rangeYnameArray = rangeYnameArray
            _penArray = penArray
            _uniqueArray = uniqueArray
            _sampleCount = sampleCount
            _pointMarked = pointMarked
            _tabpageSettings = tabpageSettings
            _rangeXgridCount = rangeXgridCount
            _rangeXgridHistoryBoardCount = rangeXgridHistoryBoardCount
            _flagArray = flagArray
            _pointTotalClipVisible = pointTotalClipVisible
            _rangeXdisplayFormat = rangeXdisplayFormat
            _rangeXzoomMinDiff = rangeXzoomMinDiff
        End Sub

        ''' <summary>
        ''' Replaces only the arrays that are passed and not Nothing, and leaves the rest as they
        ''' were; the ByRef arguments are never written back to the caller. While a control is
        ''' attached, these values are overwritten on the next read of the matching property.
        ''' </summary>
        Public Sub setDataArray(Optional ByRef rangeYunitArray() As String = Nothing, _
                                Optional ByRef rangeYnameArray() As String = Nothing, _
                                Optional ByRef penArray() As Pen = Nothing, _
                                Optional ByRef uniqueArray() As UniqueState = Nothing)
            If rangeYunitArray Is Nothing Then
            Else
                Me._rangeYunitArray = rangeYunitArray
            End If
            If rangeYnameArray Is Nothing Then
            Else
                Me._rangeYnameArray = rangeYnameArray
            End If
            If penArray Is Nothing Then
            Else
                Me._penArray = penArray
            End If
            If uniqueArray Is Nothing Then
            Else
                Me._uniqueArray = uniqueArray
            End If
        End Sub

        ''' <summary>
        ''' Delete, set to nothing and understand dispose this object
        ''' </summary>
        Public Shared Sub Delete(ByRef openData As OsiOpenData)
            ' Disposing first lets the instance release its tabpage settings and control before
            ' the caller's reference is cleared; with a Nothing argument only the assignment runs.
            If openData IsNot Nothing Then openData.Dispose()
            openData = Nothing
        End Sub

        Public Sub SetPointMarked(ByVal value As Boolean)
            ' Pushes the value to the attached control when there is one, and stores it locally in
            ' either case so it survives a later detach.
            If Me._osiControl IsNot Nothing Then Me.OsiControl.SetPointMarked(value)
            Me._pointMarked = value
        End Sub

        Public Sub SetTabpageSettings(ByVal value As OsiTabpageSettings)
            ' Reassigning the same instance does nothing. A different one replaces the field
            ' without deleting the previous settings object, and is then linked to the current
            ' control, which may be Nothing.
            If Me._tabpageSettings Is value Then Exit Sub
            Me._tabpageSettings = value
            If value Is Nothing Then
            Else
                value.OsiControl = Me.OsiControl
            End If
        End Sub

        Private _IsDisposed As Boolean
        ''' <summary>
        ''' Gets the disposed state
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean
            <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Get
                Return _IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Disposes this instance
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Cleanup runs only once, and only for an explicit Dispose; the disposed flag is set
            ' even when disposing is False.
            If Not Me._IsDisposed AndAlso disposing Then

                ' Tabpage settings are released first. The control is then detached through its
                ' property, whose setter resizes the five per-channel arrays to length zero.
                Me.disposeTabpageSettings()
                Me.OsiControl = Nothing
                Me._flagArray = Nothing
            End If
            Me._IsDisposed = True
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Overridable hook so derived types can change how the owned tabpage settings are
        ''' released.
        ''' </summary>
        Protected Overridable Sub disposeTabpageSettings()
            OsiTabpageSettings.Delete(Me._tabpageSettings)
        End Sub

        Public Overridable ReadOnly Property ChannelCount As Integer
            Get
                ' Detached, returns the constructor's count; attached, counts OsiChannels live, so
                ' the value follows channels added or removed after attaching.
                If _osiControl Is Nothing Then
                    Return _channelCount
                Else
                    Return _osiControl.OsiChannels.Count
                End If
            End Get
        End Property

        ''' <summary>
        ''' With a control attached, the stored array is overwritten in place from each channel and
        ''' then returned. It is first resized to the current OsiChannelCount, so channels added
        ''' after attaching are covered. The four array properties below follow the same pattern.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYarray As RangeF()
            Get
                If _osiControl Is Nothing Then
                Else
                    Array.Resize(Me._rangeYarray, Me._osiControl.OsiChannelCount)
                    For index As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                        Me._rangeYarray(index) = Me._osiControl.OsiChannel(index).RangeY
                    Next
                End If
                ' The field itself is returned, not a copy, so callers share it with this object;
                ' an Array.Resize on a later read may replace it with a new array.
                Return Me._rangeYarray
            End Get
        End Property

        Public Overridable ReadOnly Property RangeYunitarray As String()
            Get
                If _osiControl Is Nothing Then
                Else
                    Array.Resize(Me._rangeYunitArray, Me._osiControl.OsiChannelCount)
                    For index As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                        Me._rangeYunitArray(index) = Me._osiControl.OsiChannel(index).RangeYunit
                    Next
                End If
                Return Me._rangeYunitArray
            End Get
        End Property

        Public Overridable ReadOnly Property RangeYnamearray As String()
            Get
                If _osiControl Is Nothing Then
                Else
                    Array.Resize(Me._rangeYnameArray, Me._osiControl.OsiChannelCount)
                    For index As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                        ' Names are taken from each channel's RangeYtext.
                        Me._rangeYnameArray(index) = Me._osiControl.OsiChannel(index).RangeYtext
                    Next
                End If
                Return Me._rangeYnameArray
            End Get
        End Property

        Public Overridable ReadOnly Property PenArray As Pen()
            Get
                If _osiControl Is Nothing Then
                Else
                    Array.Resize(Me._penArray, Me._osiControl.OsiChannelCount)
                    For index As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                        Me._penArray(index) = Me._osiControl.OsiChannel(index).Pen
                    Next
                End If
                Return Me._penArray
            End Get
        End Property

        Public Overridable ReadOnly Property UniqueArray As UniqueState()
            Get
                If _osiControl Is Nothing Then
                Else
                    Array.Resize(Me._uniqueArray, Me._osiControl.OsiChannelCount)
                    For index As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                        Me._uniqueArray(index) = Me._osiControl.OsiChannel(index).Unique
                    Next
                End If
                Return Me._uniqueArray
            End Get
        End Property

        Public Overridable ReadOnly Property SampleCount As Integer
            Get
                If Me._osiControl Is Nothing Then
                    Return Me._sampleCount
                Else
                    ' While data logging runs, the logger's writer sample count is used. Otherwise
                    ' the first channel yielded by OsiChannels(UniqueState.All) supplies its
                    ' PointCount; with no channels the loop is skipped and 0 is returned.
                    If Me._osiControl.DataLoggingRunning Then Return Me._osiControl.DataLogger.WriterSampleCount
                    For Each channel As IOsiChannel In Me.OsiControl.OsiChannels(Enums.UniqueState.All)
                        Return channel.PointCount
                    Next
                End If
                Return 0
            End Get
        End Property

        Public Overridable Property PointMarked As Boolean
            Get
                If Me._osiControl Is Nothing Then
                    Return Me._pointMarked
                Else
                    Return Me.OsiControl.PointMarked
                End If
            End Get
            Set(ByVal value As Boolean)
                Me.SetPointMarked(value)
            End Set
        End Property

        Public Overridable Property OsiControl As IOsiControl
            Get
                Return Me._osiControl
            End Get
            Set(ByVal value As IOsiControl)
                ' Reassigning the same control returns early, so the arrays keep their contents
                ' and length.
                If Me._osiControl Is value Then Exit Property
                Me._osiControl = value
                Dim count As Integer = 0
                If Me._osiControl Is Nothing Then
                Else
                    count = Me._osiControl.OsiChannelCount
                End If
                ' Array.Resize keeps existing entries up to the new length, fills new slots with
                ' default values and creates the array if it is Nothing. Example: a detached
                ' instance holding four ranges that is attached to a two-channel control keeps the
                ' first two until the getters overwrite them. Detaching yields zero-length arrays,
                ' not Nothing. _channelCount and _flagArray are not touched.
                Array.Resize(Me._penArray, count)
                Array.Resize(Me._rangeYarray, count)
                Array.Resize(Me._rangeYnameArray, count)
                Array.Resize(Me._rangeYunitArray, count)
                Array.Resize(Me._uniqueArray, count)

                If Me._tabpageSettings Is Nothing Then
                Else
                    ' Passes the control to the tabpage settings only when they do not already
                    ' reference it; on detach this passes Nothing.
                    If Me._tabpageSettings.OsiControl Is value Then
                    Else
                        Me._tabpageSettings.OsiControl = value
                    End If
                End If
            End Set
        End Property

        Public Overridable Property TabpageSettings As OsiTabpageSettings
            Get
                Return Me._tabpageSettings
            End Get
            Set(ByVal value As OsiTabpageSettings)
                Me.SetTabpageSettings(value)
            End Set
        End Property

        Public ReadOnly Property RangeXgridCount As Integer
            Get
                If _osiControl IsNot Nothing Then
                    ' The loop returns on its first element, so the first channel's value is used;
                    ' with no channels the stored field is returned.
                    For Each channel As IOsiChannel In Me._osiControl.OsiChannels
                        Return channel.RangeXgridCount
                    Next
                End If
                Return _rangeXgridCount
            End Get
        End Property

        Public ReadOnly Property RangeXgridHistoryBoardCount As Integer
            Get
                If _osiControl IsNot Nothing Then
                    ' Same first-channel rule as RangeXgridCount.
                    For Each channel As IOsiChannel In Me._osiControl.OsiChannels
                        Return channel.RangeXgridHistoryBoardCount
                    Next
                End If
                Return _rangeXgridHistoryBoardCount
            End Get
        End Property

        Public ReadOnly Property FlagArray As OsiFlagData()()
            Get
                If _osiControl IsNot Nothing Then
                    Dim size As Integer = _osiControl.OsiChannelCount
                    ' The outer array is resized only if it is Nothing or its length differs from
                    ' the channel count, so inner arrays that still fit stay in place.
                    If _flagArray Is Nothing OrElse Not _flagArray.Length = size Then Array.Resize(Of OsiFlagData())(_flagArray, size)
                    For c As Integer = 0 To _osiControl.OsiChannelCount - 1
                        size = _osiControl.OsiChannel(c).Flags.Count
                        ' Each inner array is sized to that channel's flag count before copying.
                        ' Example: three channels holding 2, 0 and 5 flags give inner lengths 2, 0
                        ' and 5; a channel with no flags gets an empty array rather than Nothing.
                        If _flagArray(c) Is Nothing OrElse Not _flagArray(c).Length = size Then Array.Resize(Of OsiFlagData)(_flagArray(c), size)
                        For i As Integer = 0 To size - 1
                            _flagArray(c)(i) = _osiControl.OsiChannel(c).Flags(i)
                        Next i
                    Next c
                End If
                Return _flagArray
            End Get
        End Property

        Public Overridable ReadOnly Property PointTotalClipVisible As Boolean
            Get
                ' Attached, the control's setting is returned; the field matters only while
                ' detached.
                If _osiControl IsNot Nothing Then Return _osiControl.PointTotalClipVisible
                Return _pointTotalClipVisible
            End Get
        End Property

        Public Overridable Property RangeXdisplayFormat As String
            Get
                If _osiControl IsNot Nothing Then Return _osiControl.RangeXdisplayFormat
                Return _rangeXdisplayFormat
            End Get
            Set(value As String)
                ' Writes through to the control when attached and always keeps a local copy, so
                ' the value is still there after detaching.
                If _osiControl IsNot Nothing Then _osiControl.RangeXdisplayFormat = value
                _rangeXdisplayFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Purely stored: never read from or forwarded to the control, so it keeps the constructor
        ''' value or the last value set.
        ''' </summary>
        Public Overridable Property RangeXzoomMinDiff As Integer
            Get
                Return _rangeXzoomMinDiff
            End Get
            Set(value As Integer)
                _rangeXzoomMinDiff = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' General informations to create an online osi graphic instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class OsiOnlineData : Inherits OsiOpenData

        ''' <summary>
        ''' X-axis interval in milliseconds, as the constructor documentation states; read-only
        ''' after construction.
        ''' </summary>
        Friend _rangeXinterval As Double
        ''' <summary>
        ''' Zero means the history uses the x-axis interval; the constructor stores 0 when the two
        ''' are equal.
        ''' </summary>
        Friend _pointHistoryInterval As Double
        ''' <summary>
        ''' Nothing or an empty string turns saving off; see SaveFileMode.
        ''' </summary>
        Friend _saveFullFilename As String
        Friend _historyTabpageSettings As OsiTabpageSettings
        Friend _saveFileInterval As Integer
        Public Const ConstDisableAutoSaveValue As Integer = 0
        Friend _historyStandardSource As OsiHistoryStandardSource

        ''' <summary>
        ''' Creates a standard osi online openData class. 
        ''' </summary>
        ''' <param name="channelCount">The count of active channels</param>
        ''' <param name="rangeXinterval">Interval of the x-Axis in [ms]</param>
        ''' <param name="rangeYarray">Array of value ranges of channels</param>
        ''' <param name="pointHistoryInterval">
        ''' Standard value is 0. 
        ''' If this parameter is zero or not declared, the interval of the pouint history is same than the interval of the x-Axis (rangeXinterval)
        ''' </param>
        ''' <param name="saveFullFilename">
        ''' Shold be nothing, if realtime graphic should not be saved to disk. 
        ''' All minimal changes to the graphic in screen (adding or deleting channels) should be reflected in saved file on disk.
        ''' </param>
        ''' <param name="saveFileInterval">
        ''' Standard value is 0. 
        ''' If this parameter is zero or not declared, AutoSaveMode is disable.
        ''' If parameter has a positive entire number the Graphic should be written in interval of given milliseconds.
        ''' </param>
        ''' <param name="pointMarked">
        ''' Set the initial value of pointMarked
        ''' </param>
        Public Sub New(
            channelCount As Integer,
            rangeXinterval As Double,
            rangeYarray() As Structures.RangeF,
            Optional rangeYunitArray() As String = Nothing,
            Optional rangeYnameArray() As String = Nothing,
            Optional penArray() As Pen = Nothing,
            Optional uniqueArray() As UniqueState = Nothing,
            Optional pointHistoryInterval As Double = 0D,
            Optional saveFullFilename As String = Nothing,
            Optional saveFileInterval As Integer = OsiOnlineData.ConstDisableAutoSaveValue,
            Optional pointMarked As Boolean = False,
            Optional pointTotalClipVisible As Boolean = False,
            Optional onlineTabpageSettings As OsiTabpageSettings = Nothing,
            Optional historyTabpageSettings As OsiTabpageSettings = Nothing,
            Optional historyStandardSource As OsiHistoryStandardSource = OsiHistoryStandardSource.Auto,
            Optional flagArray()() As OsiFlagData = Nothing,
            Optional rangeXgridCount As Integer = DefaultRangeXgridCount,
            Optional rangeXgridHistoryBoardCount As Integer = Int32.MaxValue,
            Optional rangeXdisplayFormat As String = DefaultRangeXdisplayFormat,
            Optional rangeXzoomMinDiff As Integer = DefaultRangeXzoomMinDiff)
            ' VB requires the base call to come first, so the interval check below runs after the
            ' base fields are set. The sample count is fixed at 0 here.
            MyBase.New(channelCount, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, 0, pointMarked, pointTotalClipVisible, onlineTabpageSettings, flagArray, rangeXgridCount, rangeXgridHistoryBoardCount, rangeXdisplayFormat, rangeXzoomMinDiff)

            ' A nonzero history interval equal to the x interval is normalized to 0, a smaller one
            ' is rejected, and a larger one is kept. Example with rangeXinterval 1000: 1000
            ' becomes 0, 500 throws ArgumentException, and 5000 stays 5000.
            If Not pointHistoryInterval = 0D Then
                If pointHistoryInterval = rangeXinterval Then
                    pointHistoryInterval = 0D
                ElseIf pointHistoryInterval < rangeXinterval Then
                    Throw New ArgumentException(String.Format("{0} must be greater than {1}", NameOf(pointHistoryInterval), NameOf(rangeXinterval)))
                End If
            End If

            _rangeXinterval = rangeXinterval
            _pointHistoryInterval = pointHistoryInterval
            _saveFullFilename = saveFullFilename
            _historyTabpageSettings = historyTabpageSettings
            _saveFileInterval = saveFileInterval
            _historyStandardSource = historyStandardSource
        End Sub

        ''' <summary>
        ''' Create a online graphic with settings from a demo graphic
        ''' </summary>
        Public Sub New(ByVal demoStream As IPointStreamDemo)
            ' Layout data (channels, ranges, units, names, pens, unique states, flags) comes from
            ' the demo's OfflineData; timing, save and tab settings come from its DemoData.
            Me.New(
                demoStream.OfflineData.ChannelCount,
                demoStream.DemoData.RangeXinterval,
                demoStream.OfflineData.RangeYarray,
                demoStream.OfflineData.RangeYunitarray,
                demoStream.OfflineData.RangeYnamearray,
                demoStream.OfflineData.PenArray,
                demoStream.OfflineData.UniqueArray,
                demoStream.DemoData.PointHistoryInterval,
                demoStream.DemoData.SaveFullFilename,
                demoStream.DemoData.SaveFileInterval,
                demoStream.DemoData.PointMarked,
                demoStream.DemoData.PointTotalClipVisible,
                demoStream.DemoData.TabpageSettings,
                demoStream.DemoData.HistoryTabpageSettings,
                demoStream.DemoData.HistoryStandardSource,
                demoStream.OfflineData.FlagArray,
                demoStream.DemoData.RangeXgridCount,
                demoStream.DemoData.RangeXgridHistoryBoardCount,
                demoStream.DemoData.RangeXdisplayFormat,
                demoStream.DemoData.RangeXzoomMinDiff)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' History tabpage settings are deleted before the base cleanup of the online tabpage
            ' settings and the control.
            OsiTabpageSettings.Delete(Me._historyTabpageSettings)
            MyBase.Dispose(disposing)
        End Sub

        Public Sub SetHistorySettings(ByVal value As OsiTabpageSettings)
            If Me._historyTabpageSettings Is value Then Exit Sub
            ' Unlike SetTabpageSettings, this does not link the new settings to the control and
            ' does not delete the replaced ones.
            Me._historyTabpageSettings = value
            If value Is Nothing Then
            Else
            End If
        End Sub

        Public Property HistoryTabpageSettings As OsiTabpageSettings
            Get
                Return Me._historyTabpageSettings
            End Get
            Set(ByVal value As OsiTabpageSettings)
                Me.SetHistorySettings(value)
            End Set
        End Property

        Public ReadOnly Property RangeXinterval As Double
            Get
                Return Me._rangeXinterval
            End Get
        End Property

        Public Sub SetSaveFullFilename(ByVal value As String)
            Me._saveFullFilename = value
        End Sub

        Public ReadOnly Property SaveFullFilename As String
            Get
                Return Me._saveFullFilename
            End Get
        End Property

        Public ReadOnly Property PointHistoryInterval As Double
            Get
                If Me._osiControl Is Nothing Then
                    Return Me._pointHistoryInterval
                End If
                ' Attached, the control's interval is returned, which may differ from the
                ' normalized value stored by the constructor.
                Return Me.OsiControl.PointHistoryInterval
            End Get
        End Property

        Public Property SaveFileInterval As Integer
            <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
            Get
                Return Me._saveFileInterval
            End Get
            Set(value As Integer)
                ' Changes are allowed only while already in auto save mode, and only to another
                ' positive interval. A non-positive value then throws InvalidOperationException,
                ' and any other mode throws, so auto save cannot be switched on or off after
                ' construction.
                Dim currentMode = Me.SaveFileMode
                Select Case currentMode
                    Case OsiSaveFileMode.AutoSave
                        If value > 0 Then
                            Me._saveFileInterval = value
                            Exit Property
                        Else
                            Throw New InvalidOperationException("Auto save mode is running. Changing to another mode ist forbidden.")
                        End If
                End Select
                Throw New Exception("Auto save mode not started. Start online grachic with auto save mode and try again later.")
            End Set
        End Property

        Public ReadOnly Property SaveFileMode As OsiSaveFileMode
            Get
                ' The mode follows from stored values: no file name gives None, a positive
                ' interval gives AutoSave, and 0 or a negative interval gives EachSample. Example:
                ' a file name with interval 0 is EachSample, and with 2000 it is AutoSave.
                If String.IsNullOrEmpty(Me.SaveFullFilename) Then Return OsiSaveFileMode.None
                Select Case Me.SaveFileInterval
                    Case Is > 0
                        Return OsiSaveFileMode.AutoSave
                    Case Else
                        Return OsiSaveFileMode.EachSample
                End Select
            End Get
        End Property

        Public Property HistoryStandardSource As OsiHistoryStandardSource
            Get
                Return Me._historyStandardSource
            End Get
            Set(value As OsiHistoryStandardSource)
                Me._historyStandardSource = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Gerneral informations to create an offline osi graphic instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class OsiOfflineData : Inherits OsiOpenData

        ''' <summary>
        ''' Used only while detached or while the control has no channels; otherwise StartDate and
        ''' EndDate are derived from channel 0.
        ''' </summary>
        Friend _StartDate As Date
        Friend _EndDate As Date
        Friend _offlineFullFilename As String

        Public Sub New()
            ' Offline graphics show the total clip by default, unlike the base class field
            ' default.
            Me._pointTotalClipVisible = True
        End Sub

        Public Sub New(ByVal fullfilename As String, _
                       ByVal tabpageSettings As OsiTabpageSettings)
            Me._offlineFullFilename = fullfilename
            ' Goes through the property, so SetTabpageSettings links the settings to OsiControl,
            ' which is still Nothing at this point.
            Me.TabpageSettings = tabpageSettings
            Me._pointTotalClipVisible = True
        End Sub

        Public Sub New(ByVal osiControl As IOsiControl, _
                       ByVal startDate As Date, _
                       ByVal endDate As Date, _
                       ByVal tabpageSettings As OsiTabpageSettings, _
                       ByVal flagData As OsiFlagCollection)
            ' The base constructor attaches the control and throws for Nothing, so osiControl can
            ' be dereferenced below.
            MyBase.New(osiControl)
            Me._sampleCount = 0
            ' Captured once from the first channel; SampleCount in this class never refreshes it.
            If osiControl.OsiChannelCount > 0 Then Me._sampleCount = osiControl.OsiChannel(0).PointCount
            Me._StartDate = startDate
            Me._EndDate = endDate
            ' Reuses the file name of the control's existing offline data, if there is any.
            If osiControl.OfflineData IsNot Nothing Then Me._offlineFullFilename = osiControl.OfflineData.OfflineFullFilename
            ' Assigned to the field directly, so unlike with SetTabpageSettings, the settings are
            ' not linked to the control here.
            Me._tabpageSettings = tabpageSettings
            Me._pointTotalClipVisible = True
        End Sub

        Public Sub New(ByVal fullfilename As String, _
                       ByVal headerData As PointStreamReaderHeaderData, _
                       ByVal tabpageSettings As OsiTabpageSettings, _
                       ByVal flagData As OsiFlagCollection)
            ' Header-based construction passes 0 as the grid count and 1 as the history board
            ' count instead of DefaultRangeXgridCount, and turns point marking off.
            MyBase.New(headerData.ChannelCount, headerData.RangeYarray, headerData.RangeYunitArray, headerData.RangeYnameArray, headerData.PenArray, headerData.UniqueArray, headerData.SampleCount, False, False, tabpageSettings, headerData.flagArray, 0, 1, DefaultRangeXdisplayFormat, DefaultRangeXzoomMinDiff)
            Me._sampleCount = headerData.SampleCount
            Me._StartDate = headerData.StartDate
            Me._EndDate = headerData.EndDate
            Me._offlineFullFilename = headerData.OfflineFullFilename
            Me._pointTotalClipVisible = True
        End Sub

        Public Sub New(ByVal offlineData As OsiOfflineData)
            ' Values are read through the source's properties, so an attached source contributes
            ' its live values. The arrays passed on are the source's own arrays, and the tabpage
            ' settings object is the same instance. RangeXgridHistoryBoardCount is not carried
            ' over and falls back to its default of 1.
            Me.New(offlineData.OfflineFullFilename, _
                   offlineData.ChannelCount, _
                   offlineData.SampleCount, _
                   offlineData.StartDate, _
                   offlineData.EndDate, _
                   offlineData.RangeYarray, _
                   offlineData.RangeYunitarray, _
                   offlineData.RangeYnamearray, _
                   offlineData.PenArray, _
                   offlineData.UniqueArray, _
                   offlineData.PointMarked, _
                   offlineData.PointTotalClipVisible, _
                   offlineData.TabpageSettings, _
                   offlineData.FlagArray, _
                   offlineData.RangeXgridCount, _
                   offlineData.RangeXdisplayFormat, _
                   offlineData.RangeXzoomMinDiff)
        End Sub

        Public Sub New(ByVal offlineFullFilename As String, _
                       ByVal channelCount As Integer, _
                       ByVal sampleCount As Integer, _
                       ByVal startDate As Date, _
                       ByVal endDate As Date, _
                       ByVal rangeYarray() As RangeF, _
                       Optional ByVal rangeYunitArray() As String = Nothing, _
                       Optional ByVal rangeYnameArray() As String = Nothing, _
                       Optional ByVal penArray() As Pen = Nothing, _
                       Optional ByVal uniqueArray() As UniqueState = Nothing, _
                       Optional ByVal pointMarked As Boolean = False, _
                       Optional ByVal pointTotalClipVisible As Boolean = True, _
                       Optional ByVal tabpageSettings As OsiTabpageSettings = Nothing, _
                       Optional ByVal flagArray()() As OsiFlagData = Nothing, _
                       Optional ByVal rangeXgridCount As Integer = DefaultRangeXgridCount, _
                       Optional ByVal rangeXdisplayFormat As String = DefaultRangeXdisplayFormat, _
                       Optional ByVal rangeXzoomMinDiff As Integer = DefaultRangeXzoomMinDiff)
            ' The history board count is fixed at DefaultRangeXgridHistoryBoardCount; this
            ' constructor has no parameter for it.
            MyBase.New(channelCount, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, sampleCount, pointMarked, pointTotalClipVisible, tabpageSettings, flagArray, rangeXgridCount, DefaultRangeXgridHistoryBoardCount, rangeXdisplayFormat, rangeXzoomMinDiff)
            Me._sampleCount = sampleCount
            Me._StartDate = startDate
            Me._EndDate = endDate
            Me._offlineFullFilename = offlineFullFilename
        End Sub

        ''' <summary>
        ''' Gets the start date of the offline osi graphic
        ''' </summary>
        ''' <value>
        ''' If osi control is available, property is load from osiControl.RangeXstartDateBase
        ''' </value>
        Public Overridable ReadOnly Property StartDate As Date
            Get
                If Me._osiControl Is Nothing OrElse Me._osiControl.OsiChannelCount <= 0 Then
                    Return Me._StartDate
                Else
                    Return Me._osiControl.OsiChannel(0).RangeXstartDatebase
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gets the end date of the offline osi graphic
        ''' </summary>
        ''' <value>
        ''' If osi control is available, property is load from StartDate + osiControl.RangeX.Diff
        ''' </value>
        Public Overridable ReadOnly Property EndDate As Date
            Get
                If Me._osiControl Is Nothing OrElse Me._osiControl.OsiChannelCount <= 0 Then
                    Return Me._EndDate
                Else
                    ' Example: channel 0 starting at 10:00:00 with a RangeX.Diff of 90000 yields
                    ' 10:01:30, since Diff is added as milliseconds.
                    Return Me.StartDate.AddMilliseconds(Me._osiControl.OsiChannel(0).RangeX.Diff)
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property SampleCount As Integer
            Get
                ' Always the stored count, never the live logger or channel count that the base
                ' property uses.
                Return Me._sampleCount
            End Get
        End Property

        Public ReadOnly Property OfflineFullFilename As String
            Get
                Return Me._offlineFullFilename
            End Get
        End Property

    End Class

End Namespace
