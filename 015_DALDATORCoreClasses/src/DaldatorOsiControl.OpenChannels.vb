' Builds the control's channels from offline or online open data and exposes them by group,
' together with the mode flags and open events. Both Open overloads store their data object and
' flag, then hand its arrays to CreateChannels. CreateChannels runs inside the _isOpenning window:
' it fills gaps in the input arrays through ccOpenInputParam, builds one channel per index, aligns
' their X ranges and applies control-wide settings. After that window it raises ChannelsCreated,
' selects start channels, may apply three extra Y ranges, and raises Opened. Pause calls are
' forwarded to a Pause object, which ctrPause must create before SetStatePause or SetPaused is
' called, or they throw.
Imports DALDATOR.Core

Imports DALDATOR.Core.Analyse
Imports DALDATOR.Core.CalculationExp
Imports DALDATOR.Core.Data
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Gui
Imports DALDATOR.Core.IO
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Imports System.ComponentModel

Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl
    ''' <summary>
    ''' True only inside CreateChannels' Try block; the Finally resets it even when an exception or
    ''' a cancelled OnOpenBegin ends the method early.
    ''' </summary>
    Private _isOpenning As Boolean
    ''' <summary>
    ''' Stored by setOfflineData in Open; OpenMode checks the online data first, so this object
    ''' decides the mode only while _onlineData is Nothing.
    ''' </summary>
    Protected _offlineData As OsiOfflineData
    Protected _onlineData As OsiOnlineData
    ''' <summary>
    ''' Created and wired by ctrPause and released by disposePause; every public pause method throws
    ''' ExNullParamException while this is Nothing.
    ''' </summary>
    Private _pause As Pause

#Region "+++++++++++++++++++++++++++++++++++++++++++ CREATE / DISPOSE / LOAD / SAVE +++++++++++++++++++++++++++++++++++++++++++"

#Region "----------------------------------------- CREATE OSICHANNELS -----------------------------------------"
#Region "===================================== FIELDs ====================================="

#End Region

#Region "===================================== METHODs ====================================="

    ''' <summary>
    ''' The X range covers the data's time span in milliseconds; a one-hour file gives RangeF(0,
    ''' 3600000). The history interval is passed as 0. The local arrays are passed ByRef, so any
    ''' array CreateChannels fills or replaces comes back here.
    ''' </summary>
    Public Overridable Sub Open(ByVal offlineData As OsiOfflineData) Implements IOsiControl.Open
        _isOffline = True
        setOfflineData(offlineData)

        ' HistoryData is read after setOfflineData has run; IsHistory and OpenMode both depend on
        ' the result.
        _isHistory = Not HistoryData Is Nothing

        Try
            With offlineData
                Dim unitArray() As String = .RangeYunitarray
                Dim nameArray() As String = .RangeYnamearray
                Dim pens() As Pen = .PenArray
                Dim uniqueStates() As Enums.UniqueState = .UniqueArray
                CreateChannels(.ChannelCount, .StartDate, (.EndDate - .StartDate).TotalMilliseconds, 0, _
                       .RangeYarray, unitArray, nameArray, pens, uniqueStates, _
                       .PointMarked, .PointTotalClipVisible, .TabpageSettings, _
                       .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, _
                        .FlagArray)
                ' Writes back the arrays as they are after CreateChannels; a Nothing name array,
                ' for example, returns as "#1", "#2" and so on.
                offlineData.setDataArray(unitArray, nameArray, pens, uniqueStates)
                offlineData.osiControl = Me
            End With
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the offline overload, the start date is the current time and the X width and history
    ''' interval come straight from the online data.
    ''' </summary>
    Public Overridable Sub Open(ByVal onlineData As OsiOnlineData) Implements IOsiControl.Open
        _isOnline = True

        setOnlineData(onlineData)

        Try
            With onlineData
                Dim unitArray() As String = .RangeYunitarray
                Dim nameArray() As String = .RangeYnamearray
                Dim pens() As Pen = .PenArray
                Dim uniqueStates() As Enums.UniqueState = .UniqueArray
                CreateChannels(.ChannelCount, DateTime.Now, .RangeXinterval, .PointHistoryInterval, _
                       .RangeYarray, unitArray, nameArray, pens, uniqueStates, _
                       .PointMarked, .PointTotalClipVisible, .TabpageSettings, _
                       .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, _
                       .FlagArray)

                onlineData.setDataArray(unitArray, nameArray, pens, uniqueStates)
                onlineData.osiControl = Me
            End With
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The ByRef array parameters let ccOpenInputParam replace Nothing arrays, and callers such as
    ''' Open receive those replacements. Zero channels is allowed: no channel is built, but the
    ''' settings and events still run.
    ''' </summary>
    Protected Overridable Sub CreateChannels(ByVal channelCount As Integer, ByVal startDate As DateTime, _
                                             ByVal rangeXinterval As Double, ByVal pointHistoryInterval As Double, _
                                             ByVal rangeYarray() As RangeF, _
                                             Optional ByRef rangeYunitArray() As String = Nothing, Optional ByRef rangeYnameArray() As String = Nothing, _
                                             Optional ByRef penArray() As Pen = Nothing, Optional ByRef uniqueArray() As Enums.UniqueState = Nothing, _
                                             Optional ByRef pointMarked As Boolean = False, _
                                             Optional ByRef pointTotalClipVisible As Boolean = False, _
                                             Optional ByRef tabpageSettings As OsiTabpageSettings = Nothing, _
                                             Optional ByVal rangeXgridCount As Integer = 3, Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, _
                                             Optional ByVal rangeXzoomMinDif As Integer = 0, _
                                             Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
                                             Optional ByVal flagArray()() As OsiFlagData = Nothing)
        ' Y ranges are required only when there are channels and the X interval is non-zero.
        If channelCount < 0 Then Throw New Exception("the parameter 'ChannelCount' must be a positiv number")
        If channelCount <> 0 Then
            If rangeXinterval <> 0 Then
                If rangeYarray Is Nothing Then Throw New ExNullParamException("rangeYarray")
            End If
        End If

        ' An Exit Sub inside this Try still runs the Finally. A cancelled open therefore clears
        ' _isOpenning but skips ChannelsCreated, the start selection and Opened, which all come
        ' after End Try.
        Try
            'begin openning
            _isOpenning = True
            'raise begin open event
            If OnOpenBegin(New CancelEventArgs()) Then Exit Sub

            ' Must run before the loop, which indexes the name, pen and unique arrays for every
            ' channel.
            ccOpenInputParam(channelCount, rangeYunitArray, rangeYnameArray, penArray, uniqueArray)

            ' A zoomed control has its zoom switched off and back on, and ShowTotalClip is called,
            ' before any channel is built.
            If Zoomed Then
                SetZoomEnabled(False)
                SetZoomEnabled(True)
                ShowTotalClip()
            End If

            Dim isRangeXcounted As Boolean = Me.RangeXcounted
            ' Read before the grid calls below and reapplied through SetRangeXstepped afterwards.
            ' The stepped setting after creation is therefore the one from before
            ' SetRangeXgridCount and SetRangeXgridUserStep(0).
            Dim isRangeXstepped As Boolean = Me.RangeXstepped

            Dim lastCh As IOsiChannel = Nothing
            ' The loop counter is 1-based for the channel names, so each array is read at idx - 1.
            For idx As Integer = 1 To channelCount
                'create a new channel
                If OsiChannelTemplate IsNot Nothing Then
                    ' Only the template's runtime type is used: a fresh instance is made through
                    ' its parameterless constructor, and none of the template's settings are
                    ' copied.
                    lastCh = CType(Activator.CreateInstance(OsiChannelTemplate.GetType()), IOsiChannel)
                Else
                    lastCh = CreateOsiChannel()
                End If
                If lastCh Is Nothing Then Throw New ExNullParamException("OsiChannel")

                With lastCh
                    ' Channels must derive from Control; the casts here and in the Name assignment
                    ' throw for any other type.
                    CType(lastCh, Control).Font = Me.Font
                    .SetRangeYtext(rangeYnameArray(idx - 1))
                    ' Pens past the end of the array fall back to the default colour. With 3 pens
                    ' and 5 channels, channels 4 and 5 get DefaultChannelForeColor.
                    If idx <= penArray.Length Then
                        .SetPen(penArray(idx - 1))
                    Else
                        .SetPen(New Pen(DefaultChannelForeColor))
                    End If
                    .SetRangeXstartDate(startDate)
                    ' Every channel gets the same X range, 0 to rangeXinterval; only the Y range
                    ' differs per channel.
                    Dim rangeX As New RangeF(0, rangeXinterval)
                    Dim rangeY As RangeF = rangeYarray(idx - 1)
                    .SetRangeTotal(rangeX, rangeY)
                    CType(lastCh, Control).Name = "channel_" & idx
                    If Not rangeYunitArray Is Nothing Then .SetRangeYunit(rangeYunitArray(idx - 1))
                    ' When the caller passed no unique array, ccOpenInputParam supplies one filled
                    ' with the enum's default value.
                    .SetUnique(uniqueArray(idx - 1))

                    ' A channel with no flag entry has its flag list cleared, so an instance
                    ' carries no flags it did not get here.
                    If (Not flagArray Is Nothing) AndAlso (Not flagArray(idx - 1) Is Nothing) Then
                        .Flags.AddRange(flagArray(idx - 1))
                    Else
                        .Flags.Clear()
                    End If

                    ' ChannelCreated is raised before the channel is added, so handlers do not yet
                    ' find it in OsiChannels.
                    OnChannelCreated(New OsiChannelEventArgs(lastCh))
                    OsiChannels.Add(lastCh)
                End With
            Next

            ' All channels, not only the new ones, take the last channel's X range and the zoom
            ' minimum, so the whole control shares one time axis. The block is skipped when no
            ' channel was built.
            If Not lastCh Is Nothing Then
                For Each ch As IOsiChannel In AllOsiChannels
                    If ch.RangeX <> lastCh.RangeX Then ch.SetRangeX(lastCh.RangeX)
                    ch.SetRangeXzoomMinDif(rangeXzoomMinDif)
                Next
            End If
            ' These control-wide settings are applied only after the channels exist.
            SetPointHistoryInterval(pointHistoryInterval)
            SetPointMarked(pointMarked)
            SetStateTabpage(tabpageSettings, False)
            SetRangeXgridHistoryBoardCount(rangeXgridHistoryBoardCount)
            'show zoomSlider after 'setrangeXGridHistoryCount'
            'hide zoomSlider after 'setrangeXGridCount'
            SetRangeXgridCount(rangeXgridCount)
            SetRangeXgridUserStep(0)
            SetRangeXstepped(isRangeXstepped)
            SetPointTotalClipVisible(pointTotalClipVisible)
            SetRangeXdisplayFormat(rangeXdisplayFormat)

            lastCh = Nothing
            ' Repaints once, after all channels and settings are in place, rather than once per
            ' channel.
            Refresh()
        Finally
            'end openning
            _isOpenning = False
        End Try
        ' Raised only when the Try finished without a cancel or an exception.
        OnChannelsCreated(System.EventArgs.Empty)

        SelectChannelsForStart()

        ' Three extra Y ranges beyond one per channel set the scaling of each group's same-scaling
        ' channel. With 4 channels and 7 ranges, index 4 goes to Stand, 5 to Right and 6 to
        ' Dynamisch.
        If (Not rangeYarray Is Nothing) AndAlso (rangeYarray.Length = OsiChannelCount + 3) Then
            Dim avgL As IOsiChannel = SameScalingChannel(Enums.UniqueState.Stand)
            Dim avgR As IOsiChannel = SameScalingChannel(Enums.UniqueState.Right)
            Dim avgS As IOsiChannel = SameScalingChannel(Enums.UniqueState.Dynamisch)
            avgL.SetRangeY(rangeYarray(rangeYarray.Length - 3))
            avgR.SetRangeY(rangeYarray(rangeYarray.Length - 2))
            avgS.SetRangeY(rangeYarray(rangeYarray.Length - 1))
            avgL = Nothing
            avgR = Nothing
            avgS = Nothing
            Refresh()
        End If

        OnOpened(System.EventArgs.Empty)
    End Sub

#Region "----------------------------------------- SUB METHODEs -----------------------------------------"
    ''' <summary>
    ''' Right is selected before Stand, so Stand is handled last.
    ''' </summary>
    Protected Overridable Sub SelectChannelsForStart()
        If OsiChannels.Count = 0 Then Exit Sub
        SelectChannelsForStart(Enums.UniqueState.Right)
        SelectChannelsForStart(Enums.UniqueState.Stand)
    End Sub

    Protected Overridable Sub SelectChannelsForStart(ByVal unique As Enums.UniqueState)
        ' Reading a group whose collection does not exist throws ExParamNotSupportedException.
        ' Otherwise a group of one selects that channel, several select their same-scaling
        ' channel, and an empty group is skipped.
        Select Case OsiChannels(unique).Count
            Case 0
                Exit Sub
            Case 1
                Me.SelectChannel(FirstChannel(unique))
            Case Else
                Me.SelectChannel(SameScalingChannel(unique))
        End Select
    End Sub

    ''' <summary>
    ''' The arrays are ByRef, so new arrays made here replace the caller's variables; arrays that
    ''' were passed in are filled in place.
    ''' </summary>
    Private Sub ccOpenInputParam(ByVal channelCount As Integer, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As Enums.UniqueState)
        'input parameter

        If rangeYnameArray Is Nothing Then
            ' Resizing a Nothing array creates one of channelCount entries, named "#1", "#2", "#3"
            ' for three channels.
            Array.Resize(rangeYnameArray, channelCount)
            For idx As Integer = 1 To channelCount
                rangeYnameArray(idx - 1) = "#" & idx
            Next
        Else
            ' Only empty entries are replaced; {"U", "", "I"} becomes {"U", "#2", "I"}.
            For idx As Integer = 1 To rangeYnameArray.Length
                If String.IsNullOrEmpty(rangeYnameArray(idx - 1)) Then rangeYnameArray(idx - 1) = "#" & idx
            Next
        End If

        If penArray Is Nothing Then
            penArray = Nothing
            ' New pens are made from the stock colours, so the caller's array shares no Pen
            ' objects with _penArray. This array has _penArray's length, not channelCount;
            ' CreateChannels gives channels past it the default colour.
            Array.Resize(penArray, _penArray.Length)
            For idx As Integer = 1 To _penArray.Length
                penArray(idx - 1) = New Pen(_penArray(idx - 1).Color)
            Next
        Else
            For idx As Integer = 1 To penArray.Length
                ' A missing pen is taken from _penArray at the same index, or uses
                ' DefaultChannelForeColor past its end.
                If penArray(idx - 1) Is Nothing Then penArray(idx - 1) = New Pen(If(idx <= _penArray.Length, _penArray(idx - 1).Color, DefaultChannelForeColor))
            Next
        End If

        ' Resizing Nothing yields channelCount entries of the enum's default value; an existing
        ' array is kept as it is.
        If uniqueArray Is Nothing Then
            Array.Resize(uniqueArray, channelCount)
        End If
    End Sub

#End Region
#End Region

#Region "----------------------------------------- CLASS PROPERTIES -----------------------------------------"
#Region "===================================== FIELDs ====================================="

#End Region

#Region "===================================== PROPERTIEs ====================================="
    'READ
    ''' <summary>
    ''' Gets the common unit of the channels; empty if the units differ.
    ''' </summary>
    Public Overloads ReadOnly Property RangeYunit(ByVal unique As Enums.UniqueState) As String Implements INTERFACEs.IOsiControl.RangeYunit
        Get
            ' The sentinel marks that no channel has been read yet. For a group without
            ' channels the result is empty. Once units differ, the result stays empty.
            Dim noUnitYet As String = "..ctr"
            Dim unit As String = noUnitYet
            ' For units "V", "V", "A" the result is "V", then "V", then empty.
            For Each ch As IOsiChannel In OsiChannels(unique)
                If unit = noUnitYet Then
                    unit = ch.RangeYunit
                ElseIf unit <> ch.RangeYunit Then
                    unit = String.Empty
                End If
            Next
            If unit = noUnitYet Then unit = String.Empty
            Dim result As String = unit
            noUnitYet = Nothing
            unit = Nothing
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Gets the  default ChannelForeColor.
    ''' </summary>
    Public ReadOnly Property DefaultChannelForeColor() As Color Implements INTERFACEs.IOsiControl.DefaultChannelForeColor
        Get
            Return _defaultChannelForeColor
        End Get
    End Property

#End Region

#Region "===================================== METHODs ====================================="
    'channel
    Public Sub SetDefaultChannelForeColor(ByVal value As Color) Implements INTERFACEs.IOsiControl.SetDefaultChannelForeColor
        ' Only channels created later see the new colour, and only those whose index is past the
        ' end of the pen array.
        _defaultChannelForeColor = value
    End Sub

#Region "----------------------------------------- IOsi.EVENT's -----------------------------------------"
    ''' <summary>
    ''' Raises the open the begin.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Function OnOpenBegin(ByVal e As CancelEventArgs) As Boolean
        ' A handler cancels the open by setting e.Cancel; the returned value makes CreateChannels
        ' stop before it touches any channel.
        RaiseEvent _OpenBegin(Me, e)
        Return e.Cancel
    End Function

    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelCreated(ByVal e As OsiChannelEventArgs)
        RaiseEvent _ChannelCreated(Me, e)
    End Sub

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
#End Region

#Region "----------------------------------------- INTERFACE -----------------------------------------"

#Region "===================================== IOsiControl ====================================="
#Region "----------------------------------------- EVENTs -----------------------------------------"
    Public Event _ChannelCreated As IOsiControl._ChannelCreatedEventHandler Implements IOsiControl._ChannelCreated
    Public Event _OpenBegin As IOsiControl._OpenBeginEventHandler Implements IOsiControl._OpenBegin

    Public Event _Opened As IOsiControl._OpenedEventHandler Implements IOsiControl._Opened
    Public Event _ChannelsCreated As IOsiControl._ChannelsCreatedEventHandler Implements IOsiControl._ChannelsCreated
#End Region

#Region "----------------------------------------- PROPERTIEs -----------------------------------------"


    'READ
    <DebuggerNonUserCode()> _
    ReadOnly Property IsOpenning() As Boolean Implements IOsiControl.IsOpenning
        Get
            Return _isOpenning
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this instance is open.<br></br> at least one channel exists
    ''' </summary>
    ''' <value>
    ''' <c>true</c> if this instance is open; otherwise, <c>false</c>.
    ''' </value>
    Public Overridable ReadOnly Property IsOpen() As Boolean Implements IOsiControl.IsOpen
        Get
            ' During closing the control counts as not open even while channels remain.
            If (IsClosing) Then Return False

            Return OsiChannelCount > 0
        End Get
    End Property


    <DebuggerNonUserCode()> _
    ReadOnly Property OfflineData() As OsiOfflineData Implements IOsiControl.OfflineData
        Get
            Return _offlineData
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property OnlineData() As OsiOnlineData Implements IOsiControl.OnlineData
        Get
            Return _onlineData
        End Get
    End Property


    Overridable ReadOnly Property OpenMode() As Enums.OsiOpenMode Implements IOsiControl.OpenMode
        Get
            ' Online data takes precedence. Offline data counts as History when HistoryData is
            ' set. The base property never returns Demo itself.
            If Not OnlineData Is Nothing Then Return Enums.OsiOpenMode.online
            If Not OfflineData Is Nothing Then
                If Not HistoryData Is Nothing Then Return Enums.OsiOpenMode.History
                Return Enums.OsiOpenMode.Offline
            End If
            Return Enums.OsiOpenMode.None
        End Get
    End Property

    ''' <summary>
    ''' Returns the data object matching OpenMode, or Nothing when nothing is open. Any mode value
    ''' not listed throws NotImplementedException.
    ''' </summary>
    Overridable ReadOnly Property OpenData() As OsiOpenData Implements IOsiControl.OpenData
        Get
            Select Case OpenMode
                Case Enums.OsiOpenMode.online, Enums.OsiOpenMode.Demo
                    Return OnlineData
                Case Enums.OsiOpenMode.History
                    Return HistoryData
                Case Enums.OsiOpenMode.Offline
                    Return OfflineData
                Case Enums.OsiOpenMode.None
                    Return Nothing
                Case Else
                    Throw New NotImplementedException
            End Select
        End Get
    End Property

    Private _isOffline As Boolean
    Overridable ReadOnly Property IsOffline() As Boolean Implements IOsiControl.IsOffline
        Get
            ' IsOpen is False during closing, so the raw flag is returned then; otherwise closing
            ' code could never see the mode.
            If (IsClosing) Then Return _isOffline

            ' Outside closing, the flag counts only while at least one channel exists.
            If _isOffline = False OrElse IsOpen = False Then Return False
            Return True
        End Get
    End Property

    Private _isOnline As Boolean
    Overridable ReadOnly Property IsOnline() As Boolean Implements IOsiControl.IsOnline
        Get
            ' Same rule as IsOffline: the raw flag during closing, otherwise only while open.
            If (IsClosing) Then Return _isOnline

            If _isOnline = False OrElse IsOpen = False Then Return False
            Return True
        End Get
    End Property

    Private _isDemo As Boolean
    Overridable ReadOnly Property IsDemo() As Boolean Implements IOsiControl.IsDemo
        Get
            ' Same rule as IsOffline, applied to the demo flag.
            If (IsClosing) Then Return _isDemo

            If _isDemo = False OrElse IsOpen = False Then Return False
            Return True
        End Get
    End Property

    Private _isHistory As Boolean
    Overridable ReadOnly Property IsHistory() As Boolean Implements IOsiControl.IsHistory
        Get
            ' Same rule as IsOffline, applied to the flag set from HistoryData in the offline
            ' Open.
            If (IsClosing) Then Return _isHistory

            If _isHistory = False OrElse IsOpen = False Then Return False
            Return True
        End Get
    End Property


#End Region
#End Region

#End Region
    Public Sub SetChannelsVisible(ByVal value As Boolean) Implements INTERFACEs.IOsiControl.SetChannelsVisible
        ' Dynamisch falls into the Case Else of OsiChannels, so this overload switches every
        ' channel.
        SetChannelsVisible(Enums.UniqueState.Dynamisch, value)
    End Sub

    Public Sub SetChannelsVisible(ByVal unique As Enums.UniqueState, ByVal value As Boolean) Implements INTERFACEs.IOsiControl.SetChannelsVisible
        Try
            ' Channel handlers are removed while Visible is set and added back in the Finally,
            ' even if a set throws. The single OnChannelVisibleChanged after the loop runs only
            ' when no exception occurred.
            RemoveChannelsHandlers(unique)

            For Each ch As Control In OsiChannels(unique)
                ch.Visible = value
            Next
        Finally
            AddChannelsHandlers(unique)
        End Try

        OnChannelVisibleChanged(Me, System.EventArgs.Empty)
    End Sub

#End Region

#End Region 'create,dispose,load,save

#Region "+++++++++++++++++++++++++APPLY CARSYSTEMCOLLECTIONS+++++++++++++++++++++++++"
#Region "------------------------------------- INTERFACE IOsiControl -------------------------------------"
#Region "============================= IOSICONTROL PROPERTIES ============================="
    'READ
    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannels() As IOsiChannelCollection Implements IOsiControl.OsiChannels
        Get
            Return _osiChannelCollection
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannelCount() As Integer Implements IOsiControl.OsiChannelCount
        Get
            ' Returns 0 rather than failing when the collection has not been created.
            If _osiChannelCollection Is Nothing Then Return 0
            Return _osiChannelCollection.Count
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannel(ByVal channelIndex As Integer) As IOsiChannel Implements IOsiControl.OsiChannel
        Get
            If _osiChannelCollection Is Nothing Then Return Nothing
            ' Indexes outside 0 to Count - 1 throw here, before the collection is read.
            If channelIndex < 0 Then Throw New ArgumentOutOfRangeException("channelIndex")
            If channelIndex > _osiChannelCollection.Count - 1 Then Throw New ArgumentOutOfRangeException("channelIndex")
            Return _osiChannelCollection.Item(channelIndex)
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property FirstChannel() As IOsiChannel Implements IOsiControl.FirstChannel
        Get
            ' Returns Nothing for an empty control instead of letting OsiChannel(0) throw.
            If OsiChannels Is Nothing Then Return Nothing
            If OsiChannels.Count = 0 Then Return Nothing
            Return OsiChannel(0)
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property LastChannel() As IOsiChannel Implements IOsiControl.LastChannel
        Get
            If OsiChannels Is Nothing Then Return Nothing
            With OsiChannels
                If .Count = 0 Then Return Nothing
                Return OsiChannel(.Count - 1)
            End With
        End Get
    End Property
#End Region

#End Region 'Apply IoSiCONTROL

#Region "for Unique"
#Region "============================= ICARSYSTEMCOLLECTION PROPERTIES ============================="
    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannels(ByVal unique As Enums.UniqueState) As IOsiChannelCollection Implements INTERFACEs.IOsiControl.OsiChannels
        Get
            ' Right maps to the right collection and Stand to the left collection. Every other
            ' value, Dynamisch included, returns the full collection. A missing group collection
            ' throws instead of returning Nothing.
            Select Case unique
                Case Enums.UniqueState.Right
                    If _osiChannelCollection_right Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
                    Return _osiChannelCollection_right
                Case Enums.UniqueState.Stand
                    If _osiChannelCollection_left Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
                    Return _osiChannelCollection_left
                Case Else
                    Return _osiChannelCollection
            End Select
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannelCount(ByVal unique As Enums.UniqueState) As Integer Implements INTERFACEs.IOsiControl.OsiChannelCount
        Get
            Return OsiChannels(unique).Count
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property OsiChannel(ByVal unique As Enums.UniqueState, ByVal ChannelIndex As Integer) As IOsiChannel Implements INTERFACEs.IOsiControl.OsiChannel
        Get
            ' Unlike the index-only overload, there is no range check here; a bad index is left to
            ' the collection's Item.
            Return OsiChannels(unique).Item(ChannelIndex)
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property FirstChannel(ByVal unique As Enums.UniqueState) As IOsiChannel Implements INTERFACEs.IOsiControl.FirstChannel
        Get
            With OsiChannels(unique)
                If .Count = 0 Then Return Nothing
                ' Empty groups give Nothing; otherwise the first entry of the group's Items.
                Return .Items(0)
            End With
        End Get
    End Property

    <DebuggerNonUserCode()> _
    ReadOnly Property LastChannel(ByVal unique As Enums.UniqueState) As IOsiChannel Implements INTERFACEs.IOsiControl.LastChannel
        Get
            With OsiChannels(unique)
                If .Count = 0 Then Return Nothing
                Return .Items(.Count - 1)
            End With
        End Get
    End Property
#End Region

#End Region
#End Region

#Region "+++++++++++++++++++++++++ PAUSE +++++++++++++++++++++++++"
#Region "------------------------------------- INTERFACE IPause -------------------------------------"
#Region "============================= METHODs ============================="
#End Region

#End Region

#End Region

#Region "EVENTS"
    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

#End Region

#Region "----------------------------------------- COPY from CarSystemControl -----------------------------------------"
#Region "------------------------------------- PAUSE -------------------------------------"
    ''' <summary>
    ''' _PauseBegin and _PauseEnd are reached on the Pause type directly, while _Paused and
    ''' _PauseChanged are reached through IPause. disposePause removes the same four handlers and
    ''' must use the same casts.
    ''' </summary>
    Private Sub ctrPause()
        _pause = New Pause()
        AddHandler _pause._PauseBegin, AddressOf OnPauseBegin
        AddHandler DirectCast(_pause, IPause)._Paused, AddressOf OnPaused
        AddHandler _pause._PauseEnd, AddressOf OnPauseEnd
        AddHandler DirectCast(_pause, IPause)._PauseChanged, AddressOf OnPauseChanged
    End Sub

    ''' <summary>
    ''' Handlers are detached before Dispose, so a disposed Pause no longer calls back into this
    ''' control. A second call finds Nothing and only clears the field again.
    ''' </summary>
    Private Sub disposePause()
        If Not _pause Is Nothing Then
            RemoveHandler _pause._PauseBegin, AddressOf OnPauseBegin
            RemoveHandler DirectCast(_pause, IPause)._Paused, AddressOf OnPaused
            RemoveHandler _pause._PauseEnd, AddressOf OnPauseEnd
            RemoveHandler DirectCast(_pause, IPause)._PauseChanged, AddressOf OnPauseChanged

            _pause.Dispose()
        End If

        _pause = Nothing
    End Sub

    ''' <summary>
    ''' Returns early while nChannel is below OsiChannelCount; with 4 channels, calls for 0 to 3
    ''' return and a call for 4 proceeds. When PauseRequired is set, each channel holding a sync_C
    ''' flag then gets a sample at sampleDate with that flag's value, before the pause state is
    ''' updated.
    ''' </summary>
    Private Sub setStatePause(ByVal nChannel As Integer, ByVal sampleDate As DateTime)
        If nChannel < OsiChannelCount Then Exit Sub
        If _pause Is Nothing Then Throw New ExNullParamException("_pause")

        If PauseRequired Then
            For Each ci As IOsiChannel In OsiChannels(Enums.UniqueState.Dynamisch)
                Dim flag As OsiFlagData = ci.Flags.Flag(Enums.OsiSampleFlag.sync_C.ToString)
                If Not flag Is Nothing Then ci.SetSample(sampleDate, flag.Value)
            Next
        End If

        SetStatePause()
    End Sub

    Public Overridable Sub SetStatePause() Implements INTERFACEs.IPause.SetStatePause
        ' Forwards to the Pause object; throws when ctrPause has not run or disposePause has
        ' already run.
        If _pause Is Nothing Then Throw New ExNullParamException("_pause")
        _pause.SetStatePause()
    End Sub

    Public Overridable Sub SetPaused(ByVal value As Boolean) Implements INTERFACEs.IPause.SetPaused
        If _pause Is Nothing Then Throw New ExNullParamException("_pause")
        ' Same forwarding and Nothing check as SetStatePause.
        _pause.SetPaused(value)
    End Sub

#Region "EVENTs"
    Public Event _PauseBegin As IPause._PauseBeginEventHandler Implements IPause._PauseBegin

    ''' <summary>
    ''' Relays the Pause object's event with this control as sender; e is passed on unchanged, so a
    ''' handler's Cancel reaches the Pause object.
    ''' </summary>
    Protected Overridable Sub OnPauseBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RaiseEvent _PauseBegin(Me, e)
    End Sub

#End Region

#End Region
#End Region

End Class
