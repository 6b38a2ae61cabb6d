' Builds a control's channels when offline or online data is opened, and re-raises channel events
' as events of the control itself. Both Open overloads copy the data's per-channel arrays into
' locals and pass them ByRef to CreateChannels, whose helper ccOpenInputParam fills in missing
' names, pens and unique states; the filled arrays are then written back with setDataArray.
' CreateChannels runs with _isOpenning set and raises _OpenBegin (which can cancel),
' _ChannelCreated for each channel, then _ChannelsCreated and _Opened. After the channels exist,
' starting channels are selected and optional trailing Y ranges are applied to the shared scaling
' channels.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl, IFotGraphControl, IOsiControl

#Region " IOsiControl "

#Region " Events "

    <Browsable(False)> _
    Public Event _ChannelVisibleChanged As IOsiControl._ChannelVisibleChangedEventHandler Implements IOsiControl._ChannelVisibleChanged

    ''' <summary>
    ''' Handlers report the control, not the originating channel, as the sender, so subscribers only
    ''' need to listen on the control.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelSampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
        RaiseEvent _Sampled(Me, e)
    End Sub

    <Browsable(False)> _
    Public Event _Sampled As IOsiControl._SampledEventHandler Implements IOsiControl._Sampled

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)
        RaiseEvent _ShiftChanged(Me, e)
    End Sub

    Public Event _ShiftChanged As IOsiControl._ShiftChangedEventHandler Implements IOsiControl._ShiftChanged

    ''' <summary>
    ''' Channel range text and unit changes go through the control's own OnRange... methods instead
    ''' of being raised directly.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelRangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)
        OnRangeTextChanged(e)
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelRangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)
        OnRangeUnitChanged(e)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Offline data spans a fixed period, so the X range is the distance from StartDate to EndDate
    ''' in milliseconds and no history interval is used.
    ''' </summary>
    Public Overridable Overloads Sub Open(ByVal offlineData As OsiOfflineData) Implements IOsiControl.Open

        _isOffline = True

        SetOfflineData(offlineData)

        ' History mode depends on the state after SetOfflineData, so this must follow that call.
        _isHistory = (Not HistoryData Is Nothing)

        With offlineData
            ' Locals are used so the defaults that CreateChannels fills in through its ByRef
            ' parameters can be handed back to the data object afterwards.
            Dim rangeYunitArray As String() = .RangeYunitarray
            Dim rangeYnameArray As String() = .RangeYnamearray
            Dim penArray As Pen() = .PenArray
            Dim uniqueArray As UniqueState() = .UniqueArray
            CreateChannels(.ChannelCount, .StartDate, .EndDate.Subtract(.StartDate).TotalMilliseconds, 0, .RangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, .PointMarked, .PointTotalClipVisible, .TabpageSettings, .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, .FlagArray)
            ' Stores the possibly completed arrays, so the data object matches the names, pens and
            ' unique states the channels actually use.
            offlineData.setDataArray(rangeYunitArray, rangeYnameArray, penArray, uniqueArray)
            offlineData.OsiControl = Me
        End With

    End Sub

    ''' <summary>
    ''' Online data has no fixed start, so the X axis starts at the current time and uses the
    ''' configured interval and history interval.
    ''' </summary>
    Public Overridable Overloads Sub Open(ByVal onlineData As OsiOnlineData) Implements IOsiControl.Open

        _isOnline = True
        SetOnlineData(onlineData)

        With onlineData
            Dim rangeYunitArray As String() = .RangeYunitarray
            Dim rangeYnameArray As String() = .RangeYnamearray
            Dim penArray As Pen() = .PenArray
            Dim uniqueArray As UniqueState() = .UniqueArray
            CreateChannels(.ChannelCount, DateTime.Now, .RangeXinterval, .PointHistoryInterval, .RangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, .PointMarked, .PointTotalClipVisible, .TabpageSettings, .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, .FlagArray)
            onlineData.setDataArray(rangeYunitArray, rangeYnameArray, penArray, uniqueArray)
            onlineData.OsiControl = Me
        End With

    End Sub

    ''' <summary>
    ''' The validation below runs before any event is raised. If _OpenBegin is cancelled, the
    ''' Finally block still clears _isOpenning, but _ChannelsCreated and _Opened are not raised.
    ''' </summary>
    Protected Overridable Sub CreateChannels(ByVal channelCount As Integer, ByVal startDate As DateTime,
                                                 ByVal rangeXinterval As Double, ByVal pointHistoryInterval As Double,
                                                 ByVal rangeYarray() As RangeF, Optional ByRef rangeYunitArray() As String = Nothing,
                                                 Optional ByRef rangeYnameArray() As String = Nothing, Optional ByRef penArray() As Pen = Nothing,
                                                 Optional ByRef uniqueArray() As UniqueState = Nothing, Optional ByRef pointMarked As Boolean = Nothing,
                                                 Optional ByRef pointTotalClipVisible As Boolean = Nothing, Optional ByRef tabpageSettings As OsiTabpageSettings = Nothing,
                                                 Optional ByVal rangeXgridCount As Integer = 3, Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, Optional ByVal rangeXzoomMinDif As Integer = Nothing, Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}",
                                                 Optional ByVal flagArray As OsiFlagData()() = Nothing)

        ' A zero count is allowed. rangeYarray is required only when channels are created with a
        ' non-zero X interval, since Nothing for a Double compares as 0.
        If channelCount < 0 Then
            Throw New Exception("the parameter 'ChannelCount' must be a positiv number")
        ElseIf channelCount > 0 AndAlso rangeXinterval <> Nothing Then
            If rangeYarray Is Nothing Then Throw New ExNullParamException("rangeYarray")
        End If

        Try
            _isOpenning = True

            ' Cancellation is checked before any input is defaulted or any channel is created, so
            ' a cancelled open leaves the existing channels untouched.
            If OnOpenBegin(New System.ComponentModel.CancelEventArgs) Then Exit Sub

            ' Must run before the loop, which indexes rangeYnameArray and uniqueArray without
            ' checking for Nothing.
            ccOpenInputParam(channelCount, rangeYunitArray, rangeYnameArray, penArray,
                             uniqueArray)

            'zoom neu setzen
            If Zoomed Then
                ' Toggling zoom off and on, then showing the total clip, resets an active zoom
                ' before the new ranges are set.
                Me.SetZoomEnabled(False)
                Me.SetZoomEnabled(True)
                ShowTotalClip()
            End If

            Dim rangeXcount As Integer = RangeXcounted
            ' The stepped mode is captured before the channels are created and restored after the
            ' grid settings below.
            Dim bSteps As Boolean = RangeXstepped


            Dim osichannel As IOsiChannel = Nothing
            For c As Integer = 1 To channelCount
                ' A template channel is copied by type through its parameterless constructor; its
                ' property values are not copied. The result is later cast to Control, so the
                ' channel type must be a Control.
                If Not OsiChannelTemplate Is Nothing Then
                    osichannel = DirectCast(Activator.CreateInstance(OsiChannelTemplate.GetType()), IOsiChannel)
                Else
                    osichannel = CreateOsiChannel()
                End If
                If osichannel Is Nothing Then
                    Throw New ExNullParamException(NameOf(OsiChannel))
                Else

                    With osichannel

                        DirectCast(osichannel, Control).Font = Font
                        .SetRangeYtext(rangeYnameArray(c - 1))

                        ' ccOpenInputParam may return fewer pens than channels when it built them
                        ' from _penArray, so channels past the end get a new pen in
                        ' DefaultChannelForeColor.
                        If c <= penArray.Length Then
                            .SetPen(penArray(c - 1))
                        Else
                            .SetPen(New Pen(DefaultChannelForeColor))
                        End If

                        .SetRangeXstartDate(startDate)

                        ' Each channel's total X range starts at 0. For example, a 10-minute
                        ' offline period gives 0 to 600000.
                        Dim rangeX As New RangeF(0, rangeXinterval)
                        Dim rangeY As RangeF = rangeYarray(c - 1)
                        .SetRangeTotal(rangeX, rangeY)

                        ' Names are 1-based: the first channel is "channel_1".
                        DirectCast(osichannel, Control).Name = "channel_" & c

                        If rangeYunitArray IsNot Nothing Then
                            .SetRangeYunit(rangeYunitArray(c - 1))
                        End If
                        ' When uniqueArray was created by ccOpenInputParam, each entry is the
                        ' enum's default value.
                        .SetUnique(uniqueArray(c - 1))

                        ' Flags are replaced only by appending. A missing entry clears them, so a
                        ' reused channel type starts without flags.
                        If flagArray IsNot Nothing AndAlso flagArray(c - 1) IsNot Nothing Then
                            .Flags.AddRange(flagArray(c - 1))
                        Else
                            .Flags.Clear()
                        End If

                        ' Subscribers see the channel fully configured but before it is added to
                        ' OsiChannels.
                        OnChannelCreated(New OsiChannelEventArgs(osichannel))
                        OsiChannels.Add(osichannel)
                    End With
                End If

            Next

            ' The last created channel's X range is copied to every channel, including any that
            ' existed before this call, so all channels share one X axis. With zero channels,
            ' osichannel stays Nothing and this is skipped.
            If osichannel IsNot Nothing Then
                For Each channel As IOsiChannel In AllOsiChannels
                    If channel.RangeX <> osichannel.RangeX Then
                        channel.SetRangeX(osichannel.RangeX)
                    End If
                    channel.SetRangeXzoomMinDif(rangeXzoomMinDif)
                Next
            End If


            '###########################################
            'Tabpage Setting
            SetPointHistoryInterval(pointHistoryInterval)
            SetPointMarked(pointMarked)
            SetStateTabpage(tabpageSettings, False)
            SetRangeXgridHistoryBoardCount(rangeXgridHistoryBoardCount)

            SetRangeXgridCount(rangeXgridCount)
            SetRangeXgridUserStep(Nothing)
            SetRangeXstepped(bSteps)


            SetPointTotalClipVisible(pointTotalClipVisible)

            SetRangeXdisplayFormat(rangeXdisplayFormat)

            osichannel = Nothing

            Refresh()
        Finally
            ' Cleared in Finally, so an exception or a cancel never leaves the control marked as
            ' opening.
            _isOpenning = False
        End Try

        OnChannelsCreated(System.EventArgs.Empty)

        SelectChannelsForStart()

        ' One Y range per channel plus three extra entries sets the scaling channel of the default
        ' group, NotGiven and Unique, in that order. For example, 4 channels with 7 ranges use
        ' indices 4, 5 and 6.
        If rangeYarray IsNot Nothing AndAlso
        rangeYarray.Length = OsiChannelCount + 3 Then
            Dim scale0 As IOsiChannel = SameScalingChannel(Nothing)
            Dim scale1 As IOsiChannel = SameScalingChannel(UniqueState.NotGiven)
            Dim scale2 As IOsiChannel = SameScalingChannel(UniqueState.Unique)
            scale0.SetRangeY(rangeYarray(rangeYarray.Length - 3))
            scale1.SetRangeY(rangeYarray(rangeYarray.Length - 2))
            scale2.SetRangeY(rangeYarray(rangeYarray.Length - 1))
            scale0 = Nothing
            scale1 = Nothing
            Refresh()
        End If


        ' Raised last, after selection and any shared scaling, so handlers see the final state.
        OnOpened(System.EventArgs.Empty)

    End Sub

    Protected Overridable Sub SelectChannelsForStart()
        ' Count = Nothing is a test for zero.
        If OsiChannels.Count = Nothing Then Exit Sub

        ' The NotGiven group is selected first, then the group with the enum's default value.
        SelectChannelsForStart(UniqueState.NotGiven)
        SelectChannelsForStart(Nothing)
    End Sub
    ''' <summary>
    ''' A group with one channel selects that channel; larger groups select their shared scaling
    ''' channel. Empty groups select nothing.
    ''' </summary>
    Protected Overridable Sub SelectChannelsForStart(ByVal unique As UniqueState)
        Dim total As Integer = OsiChannels(unique).Count
        If total = Nothing Then Exit Sub

        If total = 1 Then
            SelectChannel(FirstChannel(unique))
        Else
            SelectChannel(SameScalingChannel(unique))
        End If

    End Sub

    Private Sub ccOpenInputParam(ByVal channelCount As Integer, ByRef rangeYunitArray() As String,
                                 ByRef rangeYnameArray() As String, ByRef penArray() As Pen,
                                 ByRef uniqueArray() As UniqueState)

        ' Missing names get "#" and their 1-based position. For example, a Nothing array for 3
        ' channels becomes "#1", "#2", "#3", and an empty second entry in a supplied array becomes
        ' "#2".
        If rangeYnameArray Is Nothing Then
            Array.Resize(rangeYnameArray, channelCount)
            For a As Integer = 1 To channelCount
                rangeYnameArray(a - 1) = "#" & a
            Next
        Else
            For a As Integer = 1 To rangeYnameArray.Length
                If String.IsNullOrEmpty(rangeYnameArray(a - 1)) Then
                    rangeYnameArray(a - 1) = "#" & a
                End If
            Next
        End If


        ' Default pens are new Pen objects with the colours of _penArray, so later changes to them
        ' do not touch the control's own pens. This array has _penArray.Length entries, not
        ' channelCount.
        If penArray Is Nothing Then
            penArray = Nothing
            Array.Resize(penArray, _penArray.Length)
            For a As Integer = 1 To _penArray.Length
                penArray(a - 1) = New Pen(_penArray(a - 1).Color)
            Next
        Else
            ' A missing pen in a supplied array takes the _penArray colour at the same position,
            ' or DefaultChannelForeColor past its end.
            For a As Integer = 1 To penArray.Length
                If penArray(a - 1) Is Nothing Then
                    penArray(a - 1) = New Pen(If(a <= _penArray.Length, _penArray(a - 1).Color, DefaultChannelForeColor))
                End If
            Next
        End If

        ' A new array holds channelCount default enum values. A supplied array is not resized.
        If uniqueArray Is Nothing Then
            Array.Resize(uniqueArray, channelCount)
        End If

    End Sub

#End Region

#Region " Properties "

    <Category("Appearance"), Description("Specifies the primary x-axis label."), DefaultValue("")> _
    Public Overloads ReadOnly Property RangeYunit(ByVal unique As UniqueState) As String Implements IOsiControl.RangeYunit
        Get
            ' The marker tells "no channel seen yet" apart from a real unit. If the group has no
            ' channels, the marker itself is returned.
            Dim startValue As String = "..ctr"
            Dim result As String = startValue
            For Each channel As IOsiChannel In OsiChannels(unique)
                ' The first channel's unit is kept, and any later mismatch turns the result empty.
                ' For example, "V","V" gives "V", while "V","A","V" gives an empty string.
                If result = startValue Then
                    result = channel.RangeYunit
                Else
                    If result <> channel.RangeYunit Then
                        result = String.Empty
                    End If
                End If
            Next

            Return result
        End Get

    End Property

    ''' <summary>
    ''' Used by ccOpenInputParam and CreateChannels as the colour for channels that get no pen from
    ''' the data or from _penArray.
    ''' </summary>
    <Browsable(True)> _
    Public ReadOnly Property DefaultChannelForeColor As Color Implements IOsiControl.DefaultChannelForeColor
        Get
            Return _defaultChannelForeColor
        End Get
    End Property

    ''' <summary>
    ''' Only affects channels created by later opens; existing pens are not recoloured.
    ''' </summary>
    Public Sub SetDefaultChannelForeColor(ByVal value As Color) Implements IOsiControl.SetDefaultChannelForeColor
        _defaultChannelForeColor = value
    End Sub

#End Region

#End Region

#Region " IDynOsiControl "

#Region " Events "

    <Browsable(False)> _
    Public Event _OpenBegin As IOsiControl._OpenBeginEventHandler Implements IOsiControl._OpenBegin

    <Browsable(False)> _
    Public Event _ChannelCreated As IOsiControl._ChannelCreatedEventHandler Implements IOsiControl._ChannelCreated

    <Browsable(False)> _
    Public Event _Opened As IOsiControl._OpenedEventHandler Implements IOsiControl._Opened
    <Browsable(False)> _
    Public Event _ChannelsCreated As IOsiControl._ChannelsCreatedEventHandler Implements IOsiControl._ChannelsCreated

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelCreated(ByVal e As OsiChannelEventArgs)
        RaiseEvent _ChannelCreated(Me, e)
    End Sub

    ''' <summary>
    ''' Handlers set e.Cancel to stop CreateChannels, which exits when this returns True.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Function OnOpenBegin(ByVal e As CancelEventArgs) As Boolean
        RaiseEvent _OpenBegin(Me, e)
        Return e.Cancel
    End Function

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnOpened(ByVal e As System.EventArgs)
        RaiseEvent _Opened(Me, e)
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelsCreated(ByVal e As System.EventArgs)
        RaiseEvent _ChannelsCreated(Me, e)
    End Sub

#End Region

#End Region

End Class
End Namespace
