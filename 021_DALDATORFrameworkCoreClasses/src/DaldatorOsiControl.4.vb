' Builds and describes the channels of the control, then keeps track of the mode it was opened in
' and of its pause state. Open takes the values from an OsiOnlineData, passes them to
' CreateChannels, hands the filled-in arrays back to that data and links the data to this control.
' CreateChannels creates one channel per index, either from the runtime type of OsiChannelTemplate
' or from CreateOsiChannel, and gives every channel the X range object of the last one created. It
' then applies the grid and display settings and raises events before, during and after the build.
' The mode properties read the stored data objects and flags, and the channel properties look up
' channels in the full collection or in the left and right groups. The Pause object must be built
' by ctrPause before SetStatePause or SetPaused is called, otherwise both throw.
#Region "Imports"

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Common
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports System.Windows.Forms

#End Region

Namespace DALDATOR.Framework.Core.Classes
    <DebuggerDisplay("{ToString}")> _
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    <ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")> _
    Partial Public Class DaldatorOsiControl
        Inherits DaldatorZoomControl
        Implements IOsiControl
        Implements ICsharpOsiControl '<-- die Schnittelstelle muss separat bleiben, da sich sonst C# und 
        'VisualBasic sich nicht richtig verhalten sofern das Interface ICsharpOsiControl auch Events verwalten soll
        Implements IFotGraphControl

#Region "in Control"

#Region " Open"

        ''' <summary>
        ''' _isOnline is set before the channels are built, so IsOnline can be true as soon as
        ''' OsiChannelCount is greater than zero.
        ''' </summary>
        Public Overridable Sub Open(ByVal onlineData As OsiOnlineData) Implements ICsharpOsiControl.Open
            _isOnline = True

            SetOnlineData(onlineData)
            Try
                With onlineData
                    ' The arrays are copied into locals because CreateChannels takes them ByRef
                    ' and may replace them with defaults, and those completed arrays are what
                    ' setDataArray receives.
                    Dim rangeYunitArray As String() = .RangeYunitarray
                    Dim rangeYnameArray As String() = .RangeYnamearray
                    Dim penArray As Pen() = .PenArray
                    Dim uniqueArray As UniqueState() = .UniqueArray

                    ' The start date of the X axis is the moment Open runs, and it is the same for
                    ' every channel.
                    CreateChannels(.ChannelCount, Date.Now, .RangeXinterval, .PointHistoryInterval, .RangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, .PointMarked, .PointTotalClipVisible, .TabpageSettings, .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, .FlagArray)

                    'wegen Formular !!!
                    onlineData.setDataArray(rangeYunitArray, rangeYnameArray, penArray, uniqueArray) 'RangeY-Array's umwnadeln

                    ' The data is linked back to the control only once every channel has been
                    ' created.
                    onlineData.OsiControl = Me
                End With
            Finally
            End Try
        End Sub

        'beim Offline-Mode kann die Art der Skalierung variieren
        Protected Overridable Sub CreateChannels(ByVal channelCount As Integer, _
                                                ByVal startDate As Date, _
                                                ByVal rangeXinterval As Double, _
                                                ByVal pointHistoryInterval As Double, _
                                                ByVal rangeYarray As RangeF(), _
                                                Optional ByRef rangeYunitArray As String() = Nothing, _
                                                Optional ByRef rangeYnameArray As String() = Nothing, _
                                                Optional ByRef penArray As Pen() = Nothing, _
                                                Optional ByRef uniqueArray As UniqueState() = Nothing, _
                                                Optional ByRef pointMarked As Boolean = False, _
                                                Optional ByRef pointTotalClipVisible As Boolean = False, _
                                                Optional ByRef tabpageSettings As OsiTabpageSettings = Nothing, _
                                                Optional ByVal rangeXgridCount As Integer = 3, _
                                                Optional ByVal rangeXgridHistoryBoardCount As Integer = Integer.MaxValue, _
                                                Optional ByVal rangeXzoomMinDif As Integer = 0, _
                                                Optional ByVal rangeXdisplayFormat As String = "{time}/{date}/{sw}", _
                                                Optional ByVal flagArray As OsiFlagData()() = Nothing) _
        Implements ICsharpOsiControl.CreateChannels
            ' A channel count of zero is allowed and builds no channels, so the control stays
            ' closed because IsOpen needs at least one channel.
            If channelCount < 0 Then Throw New Exception("the parameter 'ChannelCount' must be a positiv number")
            ' rangeYarray is only checked for Nothing when there is at least one channel and a
            ' non-zero X interval.
            If channelCount <> 0 AndAlso _
               rangeXinterval <> 0 _
            Then
                If rangeYarray Is Nothing Then Throw New ExNullParamException("rangeYarray")
                If rangeYarray.Length <> channelCount Then

                End If
            End If
            Try
                ' IsOpenning stays True for the whole build, and the Finally clause resets it even
                ' after an exception or a cancelled open.
                _isOpenning = True

                ' A handler that sets Cancel ends the method here, and the Finally clause still
                ' clears _isOpenning. ChannelsCreated and Opened are not raised in that case.
                If OnOpenBegin(New System.ComponentModel.CancelEventArgs) Then Return

                ' Defaults are filled in only after the open was not cancelled. Because the arrays
                ' are ByRef, the caller also gets the filled arrays back.
                ccOpenInputParam(channelCount, rangeYunitArray, rangeYnameArray, penArray, uniqueArray)

                ' When the control is zoomed, zoom is switched off and on again and the total clip
                ' is shown before the new channels are added.
                If Zoomed Then
                    SetZoomEnabled(False)
                    SetZoomEnabled(True)
                    ShowTotalClip()
                End If

                'vormal gespeicherte Values false auf false setzen
                Dim counted As Boolean = RangeXcounted
                ' The stepped setting is read before the channels are created and is written back
                ' by SetRangeXstepped once the grid settings are in place.
                Dim stepped As Boolean = RangeXstepped

                Dim channel As IOsiChannel = Nothing

                ' The loop counts from 1, so every array below is read at channelIndex - 1.
                For channelIndex As Integer = 1 To channelCount
                    If Not OsiChannelTemplate Is Nothing Then
                        ' Only the runtime type of the template is used, through its parameterless
                        ' constructor; the template object itself is never added to the channels.
                        channel = CType(Activator.CreateInstance(OsiChannelTemplate.GetType), IOsiChannel)
                    Else
                        channel = CreateOsiChannel()
                    End If
                    ' A Nothing from either source stops the build, and the Finally clause still
                    ' clears _isOpenning.
                    If channel Is Nothing Then Throw New ExNullParamException("OsiChannel")
                    With channel
                        ' Each channel must also be a Control, because this cast and the later
                        ' Name and Visible assignments depend on it.
                        CType(channel, Control).Font = Font
                        .SetRangeYtext(rangeYnameArray(channelIndex - 1))
                        ' Channels beyond the pen array get a new pen in DefaultChannelForeColor.
                        ' For example, with 3 pens and 5 channels, channels 4 and 5 use the
                        ' default color.
                        Select Case channelIndex
                            Case Is <= penArray.Length
                                .SetPen(penArray(channelIndex - 1))
                            Case Else
                                .SetPen(New Pen(DefaultChannelForeColor))
                        End Select

                        .SetRangeXstartDate(startDate)
                        ' Every channel gets a total X range from 0 to rangeXinterval and the Y
                        ' range at its own index in rangeYarray.
                        Dim rangeXtotal As New RangeF(0, rangeXinterval)
                        Dim rangeYtotal As RangeF = rangeYarray(channelIndex - 1)
                        .SetRangeTotal(rangeXtotal, rangeYtotal)

                        ' The channels are named channel_1, channel_2 and so on, following the
                        ' 1-based loop index.
                        CType(channel, Control).Name = ("channel_" & channelIndex)

                        If rangeYunitArray IsNot Nothing Then
                            .SetRangeYunit(rangeYunitArray(channelIndex - 1))
                        End If

                        ' If no unique array was passed, ccOpenInputParam has made one of
                        ' channelCount entries, so each channel gets the default UniqueState
                        ' value.
                        .SetUnique(uniqueArray(channelIndex - 1))

                        ' Flags given for this channel are added to its existing list; without
                        ' them, the list is cleared.
                        If flagArray IsNot Nothing AndAlso flagArray(channelIndex - 1) IsNot Nothing Then
                            .Flags.AddRange(flagArray(channelIndex - 1))
                        Else
                            .Flags.Clear()
                        End If

                        ' ChannelCreated is raised before the channel is added to OsiChannels, so
                        ' a handler does not find it in the collection yet.
                        OnChannelCreated(New OsiChannelEventArgs(channel))

                        OsiChannels.Add(channel)
                    End With
                Next
                ' The RangeX object of the last created channel is given to every channel. The
                ' reference check skips channels that already hold that same object, and every
                ' channel gets the zoom minimum.
                If channel IsNot Nothing Then
                    For Each otherChannel As IOsiChannel In AllOsiChannels
                        'darf durch den Set... Indexer nicht aufgerufen werden
                        If otherChannel.RangeX IsNot channel.RangeX Then
                            otherChannel.SetRangeX(channel.RangeX)
                        End If
                        otherChannel.SetRangeXzoomMinDif(rangeXzoomMinDif)
                    Next
                End If

                ' These settings are applied once the channels exist and share one X range. The
                ' history board count is set before the grid count, and the user step is reset to
                ' 0.
                SetPointHistoryInterval(pointHistoryInterval)
                SetPointMarked(pointMarked)

                SetStateTabpage(tabpageSettings, False)

                SetRangeXgridHistoryBoardCount(rangeXgridHistoryBoardCount)
                SetRangeXgridCount(rangeXgridCount)
                SetRangeXgridUserStep(0)

                SetRangeXstepped(stepped)

                SetPointTotalClipVisible(pointTotalClipVisible)

                SetRangeXdisplayFormat(rangeXdisplayFormat)

                ' The local reference is dropped so the variable no longer points at the last
                ' channel once the loop work is done.
                channel = Nothing

                Refresh()
            Finally
                _isOpenning = False
            End Try

            ' ChannelsCreated is raised after the Finally clause, so IsOpenning is already False
            ' for its handlers.
            OnChannelsCreated(System.EventArgs.Empty)

            SelectChannelsForStart()

            ' Three extra Y ranges go to the representative channels of the groups. For example,
            ' with 4 channels and 7 ranges, index 4 goes to the left group, index 5 to
            ' rightIntoleft and index 6 to rightSelection. The channel loop reads only the first
            ' channelCount entries.
            If rangeYarray IsNot Nothing AndAlso rangeYarray.Length = OsiChannelCount + 3 Then
                Dim uniqueLeft As IOsiChannel = SameScalingChannel(UniqueState.left)
                Dim uniqueRightIntoleft As IOsiChannel = SameScalingChannel(UniqueState.rightIntoleft)
                Dim uniqueRightSelection As IOsiChannel = SameScalingChannel(UniqueState.rightSelection)
                'bis die im HistogramAddIn verwendteten Parameter aus den RangeY-Werten wieder herausgeholt werden, müssen die RangeY-Werte
                'auch für die gefilterten Kanäle gesetzt werden.
                uniqueLeft.SetRangeY(rangeYarray(rangeYarray.Length - 3))
                uniqueRightIntoleft.SetRangeY(rangeYarray(rangeYarray.Length - 2))
                uniqueRightSelection.SetRangeY(rangeYarray(rangeYarray.Length - 1))
                uniqueLeft = Nothing
                uniqueRightIntoleft = Nothing
                uniqueRightSelection = Nothing
                Refresh()
            End If

            ' Opened is raised last, after the selection and any extra Y ranges have been applied.
            OnOpened(System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' With no channels nothing is selected. Otherwise a channel of the rightIntoleft group is
        ''' selected first and then one of the left group.
        ''' </summary>
        Protected Overridable Sub SelectChannelsForStart()
            If OsiChannels.Count = 0 Then Return
            SelectChannelsForStart(UniqueState.rightIntoleft)
            SelectChannelsForStart(UniqueState.left)
        End Sub
        ''' <summary>
        ''' An empty group selects nothing, a group of one selects its only channel, and a larger
        ''' group selects its same-scaling channel.
        ''' </summary>
        Protected Overridable Sub SelectChannelsForStart(ByVal unique As UniqueState)
            With OsiChannels(unique)
                Select Case .Count
                    Case 0 : Return
                    Case 1 : SelectChannel(FirstChannel(unique))
                    Case Else : SelectChannel(SameScalingChannel(unique))
                End Select
            End With
        End Sub

        ''' <summary>
        ''' This fills in defaults for omitted arrays. Missing or empty names become "#" plus the
        ''' 1-based position, and missing pens copy the color of _penArray at the same index, or
        ''' use DefaultChannelForeColor past its end.
        ''' </summary>
        Private Sub ccOpenInputParam(ByVal channelCount As Integer, ByRef rangeYunitArray As String(), ByRef rangeYnameArray As String(), ByRef penArray As Pen(), ByRef uniqueArray As UniqueState())
            ' Array.Resize on Nothing creates a new array, so a missing name array becomes
            ' channelCount names, for example #1, #2, #3 for three channels. A given array keeps
            ' its own length.
            If rangeYnameArray Is Nothing Then
                System.Array.Resize(Of String)(rangeYnameArray, channelCount)
                For i As Integer = 1 To channelCount : rangeYnameArray(i - 1) = ("#" & i) : Next
            Else
                For i As Integer = 1 To rangeYnameArray.Length
                    If String.IsNullOrEmpty(rangeYnameArray(i - 1)) Then rangeYnameArray(i - 1) = ("#" & i)
                Next
            End If
            ' A missing pen array gets as many entries as _penArray, not channelCount, and the
            ' channel loop gives channels beyond it the default color.
            If penArray Is Nothing Then
                penArray = Nothing
                System.Array.Resize(Of Pen)(penArray, _penArray.Length)
                For i As Integer = 1 To _penArray.Length : penArray(i - 1) = New Pen(_penArray(i - 1).Color) : Next
            Else
                For i As Integer = 1 To penArray.Length
                    ' New Pen objects are created even when a color is copied, so the pens in
                    ' _penArray are not shared with the channels.
                    If penArray(i - 1) Is Nothing Then penArray(i - 1) = New Pen(If(i <= _penArray.Length, _penArray(i - 1).Color, DefaultChannelForeColor))
                Next
            End If
            ' A missing unique array becomes channelCount entries of the default UniqueState
            ' value.
            If uniqueArray Is Nothing Then System.Array.Resize(Of UniqueState)(uniqueArray, channelCount)
        End Sub

        ''' <summary>
        ''' Returns the common unit of the group's channels and String.Empty once two units differ.
        ''' For example, V,V gives V and V,A gives an empty string. An empty group also gives an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property RangeYunit(ByVal unique As UniqueState) As String Implements ICsharpOsiControl.RangeYunit
            Get
                ' The constant marks that no channel has been read yet. The first channel's unit
                ' replaces it, and any later unit that differs sets the result to empty for good.
                Const DEFAULT_VALUE As String = "..ctr"
                RangeYunit = DEFAULT_VALUE
                For Each channel As IOsiChannel In OsiChannels(unique)
                    Select Case RangeYunit
                        Case DEFAULT_VALUE : RangeYunit = channel.RangeYunit
                        Case Is <> channel.RangeYunit : RangeYunit = String.Empty
                    End Select
                Next
                If RangeYunit = DEFAULT_VALUE Then RangeYunit = String.Empty
            End Get
        End Property
        ''' <summary>
        ''' Until SetDefaultChannelForeColor is called, this holds Color.Empty, and the default pens
        ''' made in CreateChannels and ccOpenInputParam use that value.
        ''' </summary>
        Private _defaultChannelForeColor As Color
        Public ReadOnly Property DefaultChannelForeColor() As Color Implements ICsharpOsiControl.DefaultChannelForeColor
            Get
                Return _defaultChannelForeColor
            End Get
        End Property
        Public Sub SetDefaultChannelForeColor(ByVal value As Color) Implements ICsharpOsiControl.SetDefaultChannelForeColor
            _defaultChannelForeColor = value
        End Sub

#Region "Event: OnOpenBegin"
        ''' <summary>
        ''' The return value is the Cancel flag as the handlers left it, and True makes
        ''' CreateChannels stop before building anything.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Protected Overridable Function OnOpenBegin(ByVal e As CancelEventArgs) As Boolean
            RaiseEvent _OpenBegin(Me, e)
            Return e.Cancel
        End Function
        Public Event _OpenBegin(ByVal sender As Object, ByVal e As CancelEventArgs) Implements IOsiControl._OpenBegin
#End Region

#Region "Event: OnChannelCreated"
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnChannelCreated(ByVal e As OsiChannelEventArgs)
            RaiseEvent _ChannelCreated(Me, e)
        End Sub
        Public Event _ChannelCreated(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Implements IOsiControl._ChannelCreated
#End Region

#Region "Event: OnOpened"
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnOpened(ByVal e As System.EventArgs)
            RaiseEvent _Opened(Me, e)
        End Sub
        Public Event _Opened(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._Opened
#End Region
#Region "Event: OnChannelsCreated"
        <DebuggerNonUserCode()> _
        Protected Overridable Sub OnChannelsCreated(ByVal e As System.EventArgs)
            RaiseEvent _ChannelsCreated(Me, e)
        End Sub
        Public Event _ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._ChannelsCreated
#End Region

        ''' <summary>
        ''' True only while the Try block in CreateChannels runs.
        ''' </summary>
        Public ReadOnly Property IsOpenning() As Boolean Implements ICsharpOsiControl.IsOpenning
            <DebuggerNonUserCode()> Get
                Return _isOpenning
            End Get
        End Property
#Region "local"
        Private _isOpenning As Boolean
#End Region
#End Region

#Region " OpenState"

        ''' <summary>
        ''' Always False while closing; otherwise True as soon as at least one channel exists.
        ''' </summary>
        Public Overridable ReadOnly Property IsOpen() As Boolean Implements ICsharpOsiControl.IsOpen
            Get
                If IsClosing Then Return False
                Return OsiChannelCount > 0
            End Get
        End Property

        Public ReadOnly Property OfflineData() As OsiOfflineData Implements ICsharpOsiControl.OfflineData
            <DebuggerNonUserCode()> Get
                Return _offlineData
            End Get
        End Property
        Public ReadOnly Property OnlineData() As OsiOnlineData Implements ICsharpOsiControl.OnlineData
            <DebuggerNonUserCode()> Get
                Return _onlineData
            End Get
        End Property

        ''' <summary>
        ''' Online data takes priority. History mode needs both offline data and history data,
        ''' offline mode needs only offline data, and demo mode is never returned here.
        ''' </summary>
        Public Overridable ReadOnly Property OpenMode() As OsiOpenMode Implements ICsharpOsiControl.OpenMode
            Get
                If OnlineData IsNot Nothing Then
                    Return OsiOpenMode.online
                ElseIf OfflineData IsNot Nothing Then
                    If HistoryData IsNot Nothing Then
                        Return OsiOpenMode.history
                    Else
                        Return OsiOpenMode.offline
                    End If
                Else
                    Return OsiOpenMode.none
                End If
            End Get
        End Property
#Region "local"
        Protected _offlineData As OsiOfflineData
        Protected _onlineData As OsiOnlineData
#End Region

        ''' <summary>
        ''' Maps the current mode to its data object. Demo mode, which only an override of OpenMode
        ''' can return, is served the online data.
        ''' </summary>
        Public Overridable ReadOnly Property OpenData() As OsiOpenData Implements ICsharpOsiControl.OpenData
            Get
                Select Case OpenMode
                    Case OsiOpenMode.online, OsiOpenMode.demo
                        Return OnlineData
                    Case OsiOpenMode.history
                        Return HistoryData
                    Case OsiOpenMode.offline
                        Return OfflineData
                    Case OsiOpenMode.none
                        Return Nothing
                    Case Else
                        Throw New NotImplementedException
                End Select
            End Get
        End Property

        ''' <summary>
        ''' While closing, the stored flag is returned unchanged. Otherwise the flag counts only
        ''' while the control is open, and IsOnline, IsDemo and IsHistory follow the same pattern.
        ''' </summary>
        Public Overridable ReadOnly Property IsOffline() As Boolean Implements ICsharpOsiControl.IsOffline
            Get
                If IsClosing Then Return _isOffline
                If Not _isOffline OrElse Not IsOpen Then Return False
                Return True
            End Get
        End Property
#Region "local"
        Protected _isOffline As Boolean
#End Region
        Public Overridable ReadOnly Property IsOnline() As Boolean Implements ICsharpOsiControl.IsOnline
            Get
                If IsClosing Then Return _isOnline
                If Not _isOnline OrElse Not IsOpen Then Return False
                Return True
            End Get
        End Property
#Region "local"
        Protected _isOnline As Boolean
#End Region
        Public Overridable ReadOnly Property IsDemo() As Boolean Implements ICsharpOsiControl.IsDemo
            Get
                If IsClosing Then Return _isDemo
                If Not _isDemo OrElse Not IsOpen Then Return False
                Return True
            End Get
        End Property
#Region "local"
        Protected _isDemo As Boolean
#End Region
        Public Overridable ReadOnly Property IsHistory() As Boolean Implements ICsharpOsiControl.IsHistory
            Get
                If IsClosing Then Return _isHistory
                If Not _isHistory OrElse Not IsOpen Then Return False
                Return True
            End Get
        End Property
#Region "local"
        Protected _isHistory As Boolean
        Protected _isOpen As Boolean
#End Region

#End Region

        ''' <summary>
        ''' rightSelection falls into the Case Else branch of OsiChannels, so this overload changes
        ''' the visibility of every channel.
        ''' </summary>
        Public Overloads Sub SetChannelsVisible(ByVal value As Boolean) Implements ICsharpOsiControl.SetChannelsVisible
            SetChannelsVisible(UniqueState.rightSelection, value)
        End Sub

        Public Overloads Sub SetChannelsVisible(ByVal unique As UniqueState, ByVal value As Boolean) Implements ICsharpOsiControl.SetChannelsVisible
            Try
                ' The channel handlers are removed while visibility changes and are put back in
                ' the Finally clause even on an exception. One visibility notification is raised
                ' afterwards.
                RemoveChannelsHandlers(unique)
                For Each control As Control In OsiChannels(unique) : control.Visible = value : Next
            Finally
                AddChannelsHandlers(unique)
            End Try
            OnChannelVisibleChanged(Me, System.EventArgs.Empty)
        End Sub
#End Region

#Region "OsiChannels"

#Region "Local"
#End Region
        Public ReadOnly Property OsiChannels() As IOsiChannelCollection Implements ICsharpOsiControl.OsiChannels
            <DebuggerNonUserCode()> Get
                Return _osiChannelCollection
            End Get
        End Property

        Public ReadOnly Property OsiChannelCount() As Integer Implements ICsharpOsiControl.OsiChannelCount
            <DebuggerNonUserCode()> Get
                ' Returns 0 while no collection exists, instead of throwing.
                If _osiChannelCollection Is Nothing Then Return 0
                Return _osiChannelCollection.Count
            End Get
        End Property
        Public ReadOnly Property OsiChannel(ByVal channelIndex As Integer) As IOsiChannel Implements ICsharpOsiControl.OsiChannel
            <DebuggerNonUserCode()> Get
                If _osiChannelCollection Is Nothing Then Return Nothing
                ' The index is 0-based. An index outside 0 to Count - 1 throws, unless the
                ' collection does not exist, in which case the result is Nothing.
                If channelIndex < 0 Then Throw New ArgumentOutOfRangeException("channelIndex")
                If channelIndex > _osiChannelCollection.Count - 1 Then Throw New ArgumentOutOfRangeException("channelIndex")
                Return _osiChannelCollection(channelIndex)
            End Get
        End Property
        Public ReadOnly Property FirstChannel() As IOsiChannel Implements ICsharpOsiControl.FirstChannel
            <DebuggerNonUserCode()> Get
                If OsiChannels Is Nothing Then Return Nothing
                If OsiChannels.Count = 0 Then Return Nothing
                Return OsiChannel(0)
            End Get
        End Property
        Public ReadOnly Property LastChannel() As IOsiChannel Implements ICsharpOsiControl.LastChannel
            <DebuggerNonUserCode()> Get
                If OsiChannels Is Nothing Then Return Nothing
                With OsiChannels
                    If .Count = 0 Then Return Nothing
                    Return OsiChannel(.Count - 1)
                End With
            End Get
        End Property

        ''' <summary>
        ''' rightIntoleft and left map to their own group collections and throw if that collection
        ''' does not exist. Every other value, rightSelection included, returns the full collection.
        ''' </summary>
        Public ReadOnly Property OsiChannels(ByVal unique As UniqueState) As IOsiChannelCollection Implements ICsharpOsiControl.OsiChannels
            <DebuggerNonUserCode()> Get
                Select Case unique
                    Case UniqueState.rightIntoleft
                        If _osiChannelCollection_right Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
                        Return _osiChannelCollection_right
                    Case UniqueState.left
                        If _osiChannelCollection_left Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
                        Return _osiChannelCollection_left
                    Case Else
                        Return _osiChannelCollection
                End Select
            End Get
        End Property
        Public ReadOnly Property OsiChannelCount(ByVal unique As UniqueState) As Integer Implements ICsharpOsiControl.OsiChannelCount
            <DebuggerNonUserCode()> Get
                Return OsiChannels(unique).Count
            End Get
        End Property
        Public ReadOnly Property OsiChannel(ByVal unique As UniqueState, ByVal channelIndex As Integer) As IOsiChannel Implements ICsharpOsiControl.OsiChannel
            <DebuggerNonUserCode()> Get
                ' No bounds check is done here, so an index outside the group is handled by the
                ' collection's own indexer.
                Return OsiChannels(unique)(channelIndex)
            End Get
        End Property
        Public ReadOnly Property FirstChannel(ByVal unique As UniqueState) As IOsiChannel Implements ICsharpOsiControl.FirstChannel
            <DebuggerNonUserCode()> Get
                With OsiChannels(unique)
                    If .Count = 0 Then Return Nothing
                    Return .Items(0)
                End With
            End Get
        End Property
        Public ReadOnly Property LastChannel(ByVal unique As UniqueState) As IOsiChannel Implements ICsharpOsiControl.LastChannel
            <DebuggerNonUserCode()> Get
                With OsiChannels(unique)
                    If .Count = 0 Then Return Nothing
                    Return .Items(.Count - 1)
                End With
            End Get
        End Property

        Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        End Sub

#End Region

#Region "local"

        ''' <summary>
        ''' ctrPause creates the Pause object and subscribes to its four events. disposePause
        ''' removes the same handlers before Dispose, so the old object no longer calls into this
        ''' control.
        ''' </summary>
        Private _pause As Pause
        Private Sub ctrPause()
            _pause = New Pause
            AddHandler _pause._PauseBegin, AddressOf OnPauseBegin
            AddHandler _pause._paused, AddressOf OnPaused
            AddHandler _pause._PauseEnd, AddressOf OnPauseEnd
            AddHandler _pause._pauseChanged, AddressOf OnPauseChanged
        End Sub
        Private Sub disposePause()
            If _pause IsNot Nothing Then
                RemoveHandler _pause._PauseBegin, AddressOf OnPauseBegin
                RemoveHandler _pause._paused, AddressOf OnPaused
                RemoveHandler _pause._PauseEnd, AddressOf OnPauseEnd
                RemoveHandler _pause._pauseChanged, AddressOf OnPauseChanged
                _pause.Dispose()
            End If
            _pause = Nothing
        End Sub

        ''' <summary>
        ''' Returns at once unless nChannel is at least OsiChannelCount. For example, with 4
        ''' channels, only calls with nChannel 4 or more continue.
        ''' </summary>
        Private Sub setStatePause(ByVal nChannel As Integer, ByVal sampleDate As Date)
            If nChannel < OsiChannelCount Then Return
            If _pause Is Nothing Then Throw New ExNullParamException("_pause")
            If PauseRequired Then

                ' While a pause is required, each channel that has a Stop_Pause flag gets a sample
                ' at sampleDate with that flag's value, and channels without the flag are skipped.
                For Each channel As IOsiChannel In OsiChannels(UniqueState.rightSelection)
                    ' The flag is looked up by the name of the enum value, not by its number.
                    Dim flag As OsiFlagData = channel.Flags.Flag(CType(OsiSampleFlag.Stop_Pause, OsiSampleFlag).ToString)
                    If flag Is Nothing Then Continue For
                    channel.SetSample(sampleDate, flag.Value)
                Next

            End If
            ' The pause state is advanced after the samples, whether or not a pause was required.
            SetStatePause()
        End Sub
#End Region

#Region "Pause"

        ''' <summary>
        ''' Throws until ctrPause has created the Pause object.
        ''' </summary>
        Public Overridable Sub SetStatePause() Implements ICsharpOsiControl.SetStatePause
            If _pause Is Nothing Then Throw New ExNullParamException("_pause")
            _pause.SetStatePause()
        End Sub
        Public Overridable Sub SetPaused(ByVal value As Boolean) Implements ICsharpOsiControl.SetPaused
            If _pause Is Nothing Then Throw New ExNullParamException("_pause")
            _pause.SetPaused(value)
        End Sub

#Region "Event: OnPauseBegin"
        Protected Overridable Sub OnPauseBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            RaiseEvent _PauseBegin(Me, e)
        End Sub
        Public Event _PauseBegin As IPause._PauseBeginEventHandler Implements IPause._PauseBegin
#End Region
#Region "Event: OnPaused"
        Protected Overridable Sub OnPaused(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _paused(Me, e)
        End Sub
        Public Event _paused As IPause._PausedEventHandler Implements IPause._paused
#End Region
#Region "Event: OnPauseChanged"
        Protected Overridable Sub OnPauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The control is repainted before the event is raised, so handlers see the new pause
            ' state already drawn.
            Refresh()
            RaiseEvent _PauseChanged(Me, e)
        End Sub
        Public Event _PauseChanged As IPause._PauseChangedEventHandler Implements IPause._PauseChanged
#End Region
#Region "Event: OnPauseEnd"
        Protected Overridable Sub OnPauseEnd(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _PauseEnd(Me, e)
        End Sub
        Public Event _PauseEnd As IPause._PauseEndEventHandler Implements IPause._PauseEnd
#End Region

#End Region

    End Class
End Namespace
