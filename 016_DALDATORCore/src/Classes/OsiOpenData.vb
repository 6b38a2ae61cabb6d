' Holds a view's channel data and display settings, either as stored values or read live from an
' attached IOsiControl. Without a control, the properties return what the constructor,
' setDataArray or the setters stored. Once OsiControl is set, most getters read from the control's
' channels and overwrite the stored per-channel arrays in place before returning them, so a caller
' keeps the same array object that is refreshed on each read. Setting OsiControl resizes those
' arrays to the control's channel count and passes the control on to the tab page settings.
' Dispose deletes the tab page settings, detaches the control and drops the flag array.
Namespace Classes
<DebuggerNonUserCode()> _
Public Class OsiOpenData : Implements INTERFACEs.IDisposableEx

#Region "Fields"

    '-------------------------FILEDS-------------------------

    '----------------------DATA FIELDS-------------------------

    Friend _channelCount As Integer
    ''' <summary>
    ''' The five per-channel arrays below are index-aligned: entry i belongs to channel i of the
    ''' attached control, and the OsiControl setter and the getters resize them to OsiChannelCount.
    ''' </summary>
    Friend _rangeYarray As Structures.RangeF()
    Friend _rangeYunitArray As String()
    Friend _rangeYnameArray As String()
    Friend _penArray As Pen()
    Friend _uniqueArray As Enums.UniqueState()
    Friend _osiControl As INTERFACEs.IOsiControl
    Friend _sampleCount As Integer
    ''' <summary>
    ''' Starts as True only for the parameterless constructor; the full constructor overwrites it
    ''' with its argument, which is False when omitted.
    ''' </summary>
    Friend _pointMarked As Boolean = True
    Friend _tabpageSettings As OsiTabpageSettings
    Friend _rangeXgridCount As Integer
    Friend _rangeXgridHistoryBoardCount As Integer
    ''' <summary>
    ''' Jagged array: one inner array per channel, holding that channel's flags in the same order as
    ''' its Flags collection.
    ''' </summary>
    Friend _flagArray As OsiFlagData()()
    Friend _pointTotalClipVisible As Boolean

    '------------------------DEFAULTS-----------------------

    Public Const DefaultPointTotalClipVisible As Boolean = False

    '--------------------DATA IDENTIFIERS---------------------

    Friend _rangeXdisplayFormat As String
    ''' <summary>
    ''' Tokens that make up the RangeXdisplayFormat strings; sNewLine "/" separates the lines of a
    ''' format.
    ''' </summary>
    Public Const sDate As String = "{date}"
    Public Const sDay As String = "{day}"
    Public Const sTime As String = "{time}"
    Public Const sStopwatch As String = "{sw}"
    Public Const sTotalMS As String = "{ms}"
    Public Const sNewLine As String = "/"
    Friend _rangeXzoomMinDiff As Integer

    ''' <summary>
    ''' Expands to "{time}/{date}/{sw}"; the _FOT variant puts a single space where the stopwatch
    ''' token would be.
    ''' </summary>
    Public Const DefaultRangeXdisplayFormat As String = sTime & sNewLine & sDate & sNewLine & sStopwatch
    Public Const DefaultRangeXdisplayFormat_FOT As String = sTime & sNewLine & sDate & sNewLine & " "
    Public Const DefaultRangeXgridHistoryBoardCount As Integer = 1
    Public Const DefaultRangeXgridCount As Integer = 3
    Public Const DefaultRangeXzoomMinDiff As Integer = 1000

#End Region

#Region "New"

    ''' <summary>
    ''' Leaves every field at its default: arrays Nothing, counts zero, _pointMarked True, no
    ''' control.
    ''' </summary>
    Public Sub New()
        'blanck values should not set any
    End Sub

    ''' <summary>
    ''' Assigning through the OsiControl property resizes the per-channel arrays to the control's
    ''' channel count; _tabpageSettings is still Nothing here, so no settings are linked.
    ''' </summary>
    Public Sub New(osiControl As INTERFACEs.IOsiControl)
        If osiControl Is Nothing Then Throw New ExNullParamException("osiControl")
        Me.OsiControl = osiControl
    End Sub

    ''' <summary>
    ''' Omitted Boolean and Integer arguments passed as Nothing arrive as False and 0. Fields are
    ''' assigned directly, bypassing the OsiControl setter, so array lengths are not checked against
    ''' channelCount and the arrays are stored by reference.
    ''' </summary>
    Public Sub New(channelCount As Integer, _
                   rangeYarray As Structures.RangeF(), _
                   Optional rangeYunitArray As String() = Nothing, _
                   Optional rangeYnameArray As String() = Nothing, _
                   Optional penArray As Pen() = Nothing, _
                   Optional uniqueArray As Enums.UniqueState() = Nothing, _
                   Optional sampleCount As Integer = Nothing, _
                   Optional pointMarked As Boolean = Nothing, _
                   Optional pointTotalClipVisible As Boolean = Nothing, _
                   Optional tabpageSettings As OsiTabpageSettings = Nothing, _
                   Optional flagArray As OsiFlagData()() = Nothing, _
                   Optional rangeXgridCount As Integer = DefaultRangeXgridCount, _
                   Optional rangeXgridHistoryBoardCount As Integer = DefaultRangeXgridHistoryBoardCount, _
                   Optional rangeXdisplayFormat As String = DefaultRangeXdisplayFormat, _
                   Optional rangeXzoomMinDiff As Integer = DefaultRangeXzoomMinDiff)

        'handle param
        Me._channelCount = channelCount
        Me._rangeYarray = rangeYarray
        Me._rangeYunitArray = rangeYunitArray
        Me._rangeYnameArray = rangeYnameArray
        Me._penArray = penArray
        Me._uniqueArray = uniqueArray
        Me._sampleCount = sampleCount
        Me._pointMarked = pointMarked
        Me._tabpageSettings = tabpageSettings
        Me._rangeXgridCount = rangeXgridCount
        Me._rangeXgridHistoryBoardCount = rangeXgridHistoryBoardCount
        Me._flagArray = flagArray
        Me._pointTotalClipVisible = pointTotalClipVisible

        'handle param
        Me._rangeXdisplayFormat = rangeXdisplayFormat
        Me._rangeXzoomMinDiff = rangeXzoomMinDiff

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Only non-Nothing arguments replace the stored arrays, so this method cannot clear an array;
    ''' ByRef has no effect because no parameter is reassigned.
    ''' </summary>
    Public Sub setDataArray(Optional ByRef rangeYunitArray As String() = Nothing, _
                       Optional ByRef rangeYnameArray As String() = Nothing, _
                       Optional ByRef penArray As Pen() = Nothing, _
                       Optional ByRef uniqueArray As Enums.UniqueState() = Nothing)
        If Not rangeYunitArray Is Nothing Then
            Me._rangeYunitArray = rangeYunitArray
        End If

        If Not rangeYnameArray Is Nothing Then
            Me._rangeYnameArray = rangeYnameArray
        End If

        If Not penArray Is Nothing Then
            Me._penArray = penArray
        End If

        If Not uniqueArray Is Nothing Then
            Me._uniqueArray = uniqueArray
        End If

    End Sub

    ''' <summary>
    ''' Disposes the instance if present and sets the caller's variable to Nothing through ByRef, so
    ''' repeated calls are harmless.
    ''' </summary>
    Public Shared Sub Delete(ByRef openData As OsiOpenData)
        'handle param
        If (Not openData Is Nothing) Then openData.Dispose()
        openData = Nothing
    End Sub

#Region "PointMarked"

    ''' <summary>
    ''' Forwards to the control first, then keeps the value locally so it is still there after the
    ''' control is detached.
    ''' </summary>
    Public Sub SetPointMarked(value As Boolean)

        'handle osiControl
        If Not Me._osiControl Is Nothing Then
            Me.OsiControl.SetPointMarked(value)
        End If

        Me._pointMarked = value
    End Sub

#End Region

#Region "TabpageSettings"

    ''' <summary>
    ''' Assigning the same reference returns early. A new settings object is given the current
    ''' OsiControl, which may be Nothing.
    ''' </summary>
    Public Sub SetTabpageSettings(value As OsiTabpageSettings)
        'validate
        If (Me._tabpageSettings Is value) Then Exit Sub

        'handle tabpageSettings
        Me._tabpageSettings = value
        If (Not value Is Nothing) Then value.OsiControl = Me.OsiControl
    End Sub

#End Region

#End Region

#Region "IDisposableEx"

    Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property
    Private _IsDisposed As Boolean

    ''' <summary>
    ''' Cleanup runs only on the first call with disposing True; _IsDisposed becomes True either
    ''' way, so later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._IsDisposed Then
            If disposing Then
                Me.disposeTabpageSettings()
                ' Going through the property resizes all per-channel arrays to length zero and
                ' hands Nothing to any tab settings that are still attached.
                Me.OsiControl = Nothing
                Me._flagArray = Nothing
            End If
        End If
        Me._IsDisposed = True
    End Sub

    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "Dispose..."

    ''' <summary>
    ''' Overridable so derived classes can change how their tab page settings are released during
    ''' Dispose.
    ''' </summary>
    Protected Overridable Sub disposeTabpageSettings()
        OsiTabpageSettings.Delete(Me._tabpageSettings)
    End Sub

#End Region

#End Region

#Region "Properties"

    Public Overridable ReadOnly Property ChannelCount As Integer
        Get
            ' Counts OsiChannels, while the array getters size themselves by OsiChannelCount.
            Return If(
                Me._osiControl IsNot Nothing,
                Me._osiControl.OsiChannels.Count,
                Me._channelCount)
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYarray As Structures.RangeF()
        Get
            If Me._osiControl IsNot Nothing Then
                ' The array is first resized to the current OsiChannelCount, so channels added after
                ' OsiControl was assigned are covered. The returned array is the stored one and is
                ' overwritten in place on the next read.
                Array.Resize(Me._rangeYarray, Me._osiControl.OsiChannelCount)
                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    Me._rangeYarray(i) = Me._osiControl.OsiChannel(i).RangeY
                Next
            End If
            Return Me._rangeYarray
        End Get
    End Property

    ''' <summary>
    ''' Same refresh-in-place pattern as RangeYarray, filled from each channel's RangeYunit.
    ''' </summary>
    Public Overridable ReadOnly Property RangeYunitarray As String()
        Get
            If Me._osiControl IsNot Nothing Then
                Array.Resize(Me._rangeYunitArray, Me._osiControl.OsiChannelCount)
                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    Me._rangeYunitArray(i) = Me._osiControl.OsiChannel(i).RangeYunit
                Next
            End If
            Return Me._rangeYunitArray
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYnamearray As String()
        Get
            If Me._osiControl IsNot Nothing Then
                Array.Resize(Me._rangeYnameArray, Me._osiControl.OsiChannelCount)
                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    ' The names come from each channel's RangeYtext.
                    Me._rangeYnameArray(i) = Me._osiControl.OsiChannel(i).RangeYtext
                Next
            End If
            Return Me._rangeYnameArray
        End Get
    End Property

    Public Overridable ReadOnly Property PenArray As Pen()
        Get
            If Me._osiControl IsNot Nothing Then
                Array.Resize(Me._penArray, Me._osiControl.OsiChannelCount)
                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    ' Stores the channel's own Pen reference; no copy is made.
                    Me._penArray(i) = Me._osiControl.OsiChannel(i).Pen
                Next
            End If
            Return Me._penArray
        End Get
    End Property

    Public Overridable ReadOnly Property UniqueArray As Enums.UniqueState()
        Get
            If Me._osiControl IsNot Nothing Then
                Array.Resize(Me._uniqueArray, Me._osiControl.OsiChannelCount)
                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    Me._uniqueArray(i) = Me._osiControl.OsiChannel(i).Unique
                Next
            End If
            Return Me._uniqueArray
        End Get
    End Property

    ''' <summary>
    ''' With a control attached: while logging is running, the data logger's writer sample count;
    ''' otherwise the PointCount of the first channel in OsiChannels(All), or 0 when there are none.
    ''' The stored _sampleCount is used only without a control.
    ''' </summary>
    Public Overridable ReadOnly Property SampleCount As Integer
        Get
            If Me._osiControl IsNot Nothing Then
                If Me._osiControl.DataLoggingRunning Then
                    Return Me._osiControl.DataLogger.WriterSampleCount
                Else
                    ' The loop returns on its first pass, so only the first channel is read.
                    For Each osiChannel As INTERFACEs.IOsiChannel In Me.OsiControl.OsiChannels(Enums.UniqueState.All)
                        Return osiChannel.PointCount
                    Next
                    Return Nothing
                End If
            End If
            Return Me._sampleCount
        End Get
    End Property

    ''' <summary>
    ''' Reads from the control when one is attached; writes go through SetPointMarked, so both the
    ''' control and the local field are updated.
    ''' </summary>
    Public Overridable Property PointMarked As Boolean
        Get
            If Me._osiControl IsNot Nothing Then
                Return Me.OsiControl.PointMarked
            Else
                Return Me._pointMarked
            End If
        End Get
        Set(value As Boolean)
            Me.SetPointMarked(value)
        End Set
    End Property

    ''' <summary>
    ''' The setter returns early for the same reference. Array.Resize keeps existing entries: with 3
    ''' stored pens and a control with 5 channels, the pen array becomes length 5 with the last two
    ''' Nothing until PenArray is read. Detaching resizes every array to length zero.
    ''' </summary>
    Public Overridable Property OsiControl As INTERFACEs.IOsiControl
        Get
            Return Me._osiControl
        End Get
        Set(value As INTERFACEs.IOsiControl)
            If Me._osiControl Is value Then Return
            Me._osiControl = value

            Dim arrayCount As Integer = 0
            If Me._osiControl IsNot Nothing Then arrayCount = Me._osiControl.OsiChannelCount
            Array.Resize(Me._penArray, arrayCount)
            Array.Resize(Me._rangeYarray, arrayCount)
            Array.Resize(Me._rangeYnameArray, arrayCount)
            Array.Resize(Me._rangeYunitArray, arrayCount)
            Array.Resize(Me._uniqueArray, arrayCount)

            ' Settings are only updated when they point to a different control, so an unchanged
            ' link is not reassigned.
            If (Not Me._tabpageSettings Is Nothing AndAlso Not Me._tabpageSettings.OsiControl Is value) Then
                Me._tabpageSettings.OsiControl = value
            End If
        End Set
    End Property

    Public Overridable Property TabpageSettings As OsiTabpageSettings
        Get
            Return Me._tabpageSettings
        End Get
        Set(value As OsiTabpageSettings)
            Me.SetTabpageSettings(value)
        End Set
    End Property

    ''' <summary>
    ''' Takes the value from the first channel; a control with no channels falls through to the
    ''' stored count.
    ''' </summary>
    Public ReadOnly Property RangeXgridCount As Integer
        Get
            If Me._osiControl IsNot Nothing Then
                For Each osiChannel As INTERFACEs.IOsiChannel In Me._osiControl.OsiChannels
                    Return osiChannel.RangeXgridCount
                Next
            End If
            Return Me._rangeXgridCount
        End Get
    End Property

    ''' <summary>
    ''' Same first-channel rule as RangeXgridCount.
    ''' </summary>
    Public ReadOnly Property RangeXgridHistoryBoardCount As Integer
        Get
            If Me._osiControl IsNot Nothing Then
                For Each osiChannel As INTERFACEs.IOsiChannel In Me._osiControl.OsiChannels
                    Return osiChannel.RangeXgridHistoryBoardCount
                Next
            End If
            Return Me._rangeXgridHistoryBoardCount
        End Get
    End Property

    ''' <summary>
    ''' The outer array is resized to the channel count and each inner array to that channel's flag
    ''' count, then every element is overwritten. For example, 2 channels with 3 and 0 flags give
    ''' inner lengths 3 and 0. Without a control the stored jagged array is returned unchanged.
    ''' </summary>
    Public ReadOnly Property FlagArray As OsiFlagData()()
        Get
            If Me._osiControl IsNot Nothing Then
                Dim channelCount As Integer = Me._osiControl.OsiChannelCount
                If (Me._flagArray Is Nothing OrElse
                    Me._flagArray.Length <> channelCount) Then
                    Array.Resize(Me._flagArray, channelCount)
                End If

                For i As Integer = 0 To Me._osiControl.OsiChannelCount - 1
                    Dim flagCount As Integer = Me._osiControl.OsiChannel(i).Flags.Count

                    If (Me._flagArray(i) Is Nothing OrElse
                        Me._flagArray(i).Length <> flagCount) Then
                        ' Array.Resize on a Nothing inner entry creates a new array of flagCount
                        ' elements.
                        Array.Resize(Me._flagArray(i), flagCount)
                    End If

                    For j As Integer = 0 To flagCount - 1
                        Me._flagArray(i)(j) = Me._osiControl.OsiChannel(i).Flags(j)
                    Next
                Next
            End If
            Return Me._flagArray
        End Get
    End Property

    ''' <summary>
    ''' The control's value wins whenever one is attached.
    ''' </summary>
    Public Overridable ReadOnly Property PointTotalClipVisible As Boolean
        Get
            If Me._osiControl IsNot Nothing Then Return Me._osiControl.PointTotalClipVisible

            Return Me._pointTotalClipVisible
        End Get
    End Property

    ''' <summary>
    ''' The setter writes both the control and the field, so the format survives detaching the
    ''' control.
    ''' </summary>
    Public Overridable Property RangeXdisplayFormat As String
        Get
            If Me._osiControl IsNot Nothing Then Return Me._osiControl.RangeXdisplayFormat

            Return Me._rangeXdisplayFormat
        End Get
        Set(value As String)
            If Me._osiControl IsNot Nothing Then Me._osiControl.RangeXdisplayFormat = value

            Me._rangeXdisplayFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Not linked to the control; only the stored value is read and written.
    ''' </summary>
    Public Overridable Property RangeXzoomMinDiff As Integer
        Get
            Return Me._rangeXzoomMinDiff
        End Get
        Set(value As Integer)
            Me._rangeXzoomMinDiff = value
        End Set
    End Property

#End Region

End Class
End Namespace
