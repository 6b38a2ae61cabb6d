Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures
Imports System.ComponentModel
Imports DALDATOR.Core.MEASURE
Imports DALDATOR.Core.Helper

''' <summary>
''' DALDATOR base control for correct visualization and measurement of OSI file.
''' </summary>
Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements INTERFACEs.IOsiControl
    Implements INTERFACEs.ICsharpOsiControl
    Implements INTERFACEs.IFotGraphControl
    Private _lastSelectedChannel As IOsiChannel
    Private _sampleCounter As Integer
    Private _nextUpdateDate As Date


    Private Sub onClosed_DataLogger_release()
        If _dataLogger IsNot Nothing Then
            ' The stream is closed before disposing, and the field is cleared so
            ' DataLoggingRunning turns False.
            _dataLogger.CloseStreamWriter()
            _dataLogger.Dispose()
            _dataLogger = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The filename with extension of the full file (with path) in the memory 
    ''' (online data) or on file system (offline data) or in the database (history data).
    ''' </summary>
    ''' <value>The filename.</value>
    ''' <returns>If control contain filename, it returns filename, 
    ''' if not, it returns <see cref="String.Empty"/>.</returns>
    ''' <remarks>
    ''' Memory point to <see cref="OnlineData">online data</see> property,
    ''' File system point to <see cref="OfflineData">offline data</see> property and database
    ''' point to <see cref="HistoryData">history data</see> property.
    ''' </remarks>
    Public Overridable ReadOnly Property FullFilename() As String Implements IOsiControl.FullFilename
        Get
            ' The filename comes from the data object of the current open mode. It is empty
            ' when that object is missing or the mode is another value.
            Select Case OpenMode
                Case OsiOpenMode.Online
                    If OnlineData IsNot Nothing Then
                        Return OnlineData.SaveFullFilename
                    End If
                Case OsiOpenMode.Offline
                    If OfflineData IsNot Nothing Then
                        Return OfflineData.OfflineFullFilename
                    End If
                Case OsiOpenMode.History
                    If HistoryData IsNot Nothing Then
                        Return HistoryData.OfflineFullFilename
                    End If
            End Select
            Return String.Empty
        End Get
    End Property

    Private _dataLogger As INTERFACEs.IPointStreamDataLogger
    ''' <summary>
    ''' Gets instance of actualy running DataLogger.
    ''' </summary>
    ''' <value>The instance of running DataLogger, if data logging is not in progress, it returns a null reference(Nothing in Visual Basic).</value>
    Public Overridable ReadOnly Property DataLogger() As INTERFACEs.IPointStreamDataLogger Implements IOsiControl.DataLogger
        Get
            Return _dataLogger
        End Get
    End Property

    Protected Overridable Function CreateDataLogger() As INTERFACEs.IPointStreamDataLogger
        If DataLoggerTemplate IsNot Nothing Then
            ' Only the template's runtime type is used. A new instance is built through its
            ' public parameterless constructor, so this call does not carry over the
            ' template's property values.
            Return Activator.CreateInstance(DataLoggerTemplate.GetType)
        Else
            Return New DataLogger
        End If
    End Function

    ''' <summary>
    ''' This forwards to the overridable method, so a subclass that overrides CreateDataLogger
    ''' also changes the interface call.
    ''' </summary>
    Private Function CreateDataLogger1() As INTERFACEs.IPointStreamDataLogger Implements IOsiControl.CreateDataLogger
        Return CreateDataLogger()
    End Function

    Private _dataLoggerTemplate As INTERFACEs.IPointStreamDataLogger
    ''' <summary>
    ''' Gets or sets DataLogger based on settings which will be used for creating and running instances.
    ''' </summary>
    ''' <value>The DataLogger template.</value>
    Public Overridable Property DataLoggerTemplate() As INTERFACEs.IPointStreamDataLogger Implements IOsiControl.DataLoggerTemplate
        Get
            Return _dataLoggerTemplate
        End Get
        Set(ByVal value As INTERFACEs.IPointStreamDataLogger)
            SetDataLoggerTemplate(value)
        End Set
    End Property
    ''' <summary>
    ''' Sets DataLogger based on settings which will be used for creating and running instances.
    ''' </summary>
    ''' <param name="value">The DataLogger template.</param>
    Public Overridable Sub SetDataLoggerTemplate(ByVal value As INTERFACEs.IPointStreamDataLogger) Implements IOsiControl.SetDataLoggerTemplate
        _dataLoggerTemplate = value
    End Sub


    ''' <summary>
    ''' Gets value that indicates whether data logging is currently running.
    ''' </summary>
    ''' <value>true if data logging in progress, false if not.</value>
    Public Overridable ReadOnly Property DataLoggingRunning() As Boolean Implements IOsiControl.DataLoggingRunning
        Get
            ' Logging counts as running exactly while a logger instance is held.
            Return DataLogger IsNot Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property DataLoggingSupported() As Boolean Implements IOsiControl.DataLoggingSupported
        Get
            If OnlineData Is Nothing Then Return False
            ' Logging needs online data that has a target filename.
            If String.IsNullOrEmpty(OnlineData.SaveFullFilename) Then Return False
            Return True
        End Get
    End Property

    Private Sub onOpened_DataLogger_eachSample()
        ' Resetting the counter makes the next sample write a header first. Clearing the date
        ' lets the first periodic header be written at once.
        _sampleCounter = 0
        _nextUpdateDate = Nothing
    End Sub
    Private Sub onClosed_DataLogger_eachSample()
        _sampleCounter = 0
        _nextUpdateDate = Nothing
    End Sub

    Private Sub saveSample(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
        ' Channels are numbered from 1 in the stream. IndexOf gives -1 for a channel not in
        ' the collection, which becomes 0 and is ignored.
        Dim ichn = OsiChannels.IndexOf(e.Channel) + 1
        If ichn = 0 Then Return

        Dim tstart As Date = e.Channel.RangeXstartDate
        ' Sample X is a millisecond offset from the channel's range start. For example, X =
        ' 2500 gives an end time 2.5 s after the start.
        Dim tend As Date = tstart.AddMilliseconds(e.Sample.X)
        ' While no sample has been counted yet, the header is written before the first sample.
        If _sampleCounter = 0 Then _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, tstart, tend)

        ' The counter rises only on channel 1, so all channels of one tick share its number.
        ' This depends on channel 1 being sampled first in each tick.
        If ichn = 1 Then _sampleCounter += 1
        _dataLogger.WriteStreamSample(
            CType(sender, INTERFACEs.IOsiControl), ichn, _sampleCounter, CInt(e.Sample.X), e.Sample.Y)

        ' The header is refreshed at most once a second, and only after the last channel's
        ' sample. A next update date of Nothing (Date.MinValue) makes the first check pass.
        If Date.Now > _nextUpdateDate AndAlso ichn = OsiChannelCount Then
            _nextUpdateDate = Date.Now.AddMilliseconds(Constants.MillisecondProSecond)
            _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, tstart, tend)
        End If
    End Sub

    Private _autoSave_missedCounter As Integer
    Private Sub onOpened_DataLogger_autoSave()
        _autoSave_missedCounter = 0
    End Sub
    Private Sub onClosed_DataLogger_autoSave()
        _autoSave_missedCounter = 0
    End Sub

    Private Sub saveAuto(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)

        ' zabránit přesouvání při zápisu
        BlockPointArrays()

        ' zjistíme, zda je samplovaný kanál posledním kanálem
        Dim ichn = OsiChannels.IndexOf(e.Channel) + 1
        If ichn = 0 Then Return
        ' Only the last channel's sample leads to a write, so every channel has received its
        ' value for the same tick.
        If ichn < OsiChannelCount Then Return

        ' všechny kanály musí obsahovat body
        For Each ochn As INTERFACEs.IOsiChannel In OsiChannels
            ' Every channel must hold points before the tick is counted or anything is
            ' written.
            If ochn.PointCount = 0 Then Return
        Next

        ' počet nezapsaných vzorků
        _autoSave_missedCounter += 1

        ' určíme první a počet bodů k zápisu. Při prvním vstupu nejsou data
        ' a sample není zapisován.
        If _nextUpdateDate = Constants.EmptyDate Then
            ' v prvním ticku inicializuji
        Else
            ' On the first tick only the next write time is set below, but that tick is
            ' already counted above and is written later. After that, a write happens once the
            ' set time has passed; otherwise the tick is only counted.
            If Date.Now >= _nextUpdateDate Then

                ' The points not yet written are the last _autoSave_missedCounter points of
                ' channel 0. For example, with 500 points held and 20 missed, indices 480 to
                ' 499 are written.
                Dim from As Integer = Me.OsiChannel(0).PointCount - _autoSave_missedCounter
                Dim till As Integer = Me.OsiChannel(0).PointCount
                ' If more samples were missed than channel 0 still holds, the tick ends
                ' without writing and the missed counter keeps its value.
                If from < 0 Then Return
                If till < from Then Return

                If ProgressData IsNot Nothing Then
                    ProgressData.SetMaximum(till)
                End If

                ' nad 1. kanálem zjistíme čas
                Dim tstart As Date = Me.OsiChannel(0).RangeXstartDate
                Dim tend As Date = tstart.AddMilliseconds(e.Sample.X)
                ' The header is written before and after the batch, and the second one carries
                ' the sample counter raised by the batch.
                _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, tstart, tend)
                ' zapíšeme chybějící samply
                For i As Integer = from To till - 1
                    _sampleCounter += 1
                    If ProgressData IsNot Nothing Then
                        ProgressData.SetValue(i + 1)
                    End If

                    For ichn = 1 To OsiChannelCount
                        Dim chn = Me.OsiChannel(ichn - 1)
                        ' Other channels may hold fewer points than channel 0, so an index
                        ' past their end is skipped for that channel only.
                        If i < chn.PointCount Then
                            ' zapíšeme data
                            _dataLogger.WriteStreamSample(Me, ichn, _sampleCounter, CInt(chn.Point(i).X), chn.Point(i).Y)
                        End If
                        chn = Nothing
                    Next
                    ' poslední vzorek
                    If i = till - 1 Then Exit For
                Next
                _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, tstart, tend)
                _autoSave_missedCounter = 0

                ' Points are shifted only here, between unblocking and blocking again, so
                ' point indices stay fixed while the samples above are written.
                UnBlockPointArrays()
                ShiftPointArrays()
                BlockPointArrays()
            Else
                Exit Sub
            End If
        End If
        ' This is reached on the first tick and after each write. SaveFileInterval is taken as
        ' milliseconds.
        _nextUpdateDate = Date.Now.AddMilliseconds(OnlineData.SaveFileInterval)
    End Sub

    ''' <summary>
    ''' Saves a copy of the samples from RAM to file for offline view asynchronously.
    ''' </summary>
    ''' <param name="fullFilename">The full filename with extension and with full or relative path.</param>
    Public Overridable Sub SaveRamToFileAsync(ByVal fullFilename As String) Implements INTERFACEs.IFotGraphControl.SaveRamToFileAsync
        ' This runs on a thread-pool thread. The Boolean result is dropped and any exception
        ' is shown in a message box, since no caller waits for it.
        Threading.ThreadPool.QueueUserWorkItem(AddressOf SaveRamToFileAsyncMethod, fullFilename)
    End Sub

    ''' <summary>
    ''' Saves a copy of the samples from memory to file for offline view asynchronously.
    ''' </summary>
    ''' <param name="fullFilename">The full filename with extension and with full or relative path.</param>
    Private Sub SaveRamToFileAsyncMethod(ByVal fullFilename As String)
        Try
            SaveRamToFile(fullFilename)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Saves a copy of the samples from memory to file for offline view.
    ''' </summary>
    ''' <param name="fullFilename">The full filename with extension and with full or relative path.</param>
    ''' <returns>true if copying succeeded, false if not.</returns>
    Public Overridable Function SaveRamToFile(ByVal fullFilename As String) As Boolean Implements INTERFACEs.IFotGraphControl.SaveRamToFile
        If Not Me.IsOpen Then Throw New ExOsiClosedException

        ' The caller's Paused state is kept so the Finally restores it, rather than always
        ' unpausing.
        Dim wasPaused As Boolean = Paused
        Dim sampleCounter As Integer
        Try
            ' Pausing and blocking keep the points from moving while they are walked by index.
            Me.Paused = True
            ' zablokování přesunů v RAM
            Me.BlockPointArrays()

            Using dl = Me.CreateDataLogger
                If dl Is Nothing Then Throw New Exception("No data logger found.", New ExFileExtentionException)
                Try
                    dl.OpenStreamWriter(Me, fullFilename)
                Catch ex As Exception
                    ' Any failure to open the stream is rethrown as ArgumentException with the
                    ' original message appended.
                    Throw New ArgumentException("History saving can not be started. Reason:" & ex.Message)
                End Try

                ' With online data every held point is saved; otherwise only the offline range
                ' is saved.
                Dim ramData As New OsiRamData(Me, IIf(OnlineData IsNot Nothing, OsiRamPointsRange.All, OsiRamPointsRange.Offline), True)
                Dim firstSamplePoint As OsiPointF

                ' The header is written once, before the samples, with the count and dates
                ' from the RAM snapshot.
                dl.WriteStreamHeader(Me, Me.OpenData, ramData.RamSampleCount, ramData.RamStartDate, ramData.RamEndDate)
                If ProgressData IsNot Nothing Then
                    ProgressData.SetMaximum(ramData.RamSampleCount)
                End If

                For isampl = ramData.RamFirstSampleIndex To ramData.RamLastSampleIndex
                    sampleCounter += 1
                    If ProgressData IsNot Nothing Then
                        ProgressData.SetValue(sampleCounter)
                    End If

                    For ichn = 0 To Me.OsiChannelCount - 1
                        firstSamplePoint = Me.OsiChannel(ichn).Points(isampl, False, 0)
                        ' X is written relative to the first saved sample, so that sample is
                        ' written at 0. For example, X 12000 with a first X of 10000 is
                        ' written as 2000.
                        dl.WriteStreamSample(Me, ichn + 1, sampleCounter, CInt(firstSamplePoint.X - ramData.RamFirstSample.X), _
                                  firstSamplePoint.Y)
                    Next
                Next
                ramData = New OsiRamData
            End Using

            Return True
        Finally
            Me.UnBlockPointArrays()
            Me.Paused = wasPaused
        End Try
    End Function

#Region "Selected channel"

    Public Event _SelectedChannelChanging As INTERFACEs.IOsiControl._SelectedChannelChangingEventHandler Implements INTERFACEs.IOsiControl._SelectedChannelChanging

    Protected Overridable Function OnSelectedChannelChanging(ByVal e As SelectedChannelChangingEventArgs) As Boolean
        RaiseEvent _SelectedChannelChanging(Me, e)
        ' Returns whether a handler set Cancel.
        Return e.Cancel
    End Function

    Public Event _SelectedChannelChanged As INTERFACEs.IOsiControl._SelectedChannelChangedEventHandler Implements INTERFACEs.IOsiControl._SelectedChannelChanged
    Protected Overridable Sub OnSelectedChannelChanged(ByVal e As SelectedChannelChangedEventArgs)
        RaiseEvent _SelectedChannelChanged(Me, e)
    End Sub

    Public ReadOnly Property SelectedChannel() As INTERFACEs.IOsiChannel Implements INTERFACEs.IOsiControl.SelectedChannel
        Get
            Return SelectedChannel(UniqueState.Unique)
        End Get
    End Property
    Public ReadOnly Property SelectedChannel(ByVal unique As UniqueState) As INTERFACEs.IOsiChannel Implements INTERFACEs.IOsiControl.SelectedChannel
        Get
            ' For Unique, the last selected channel is returned. Otherwise the same-scaling
            ' channel is returned if it is selected, then the first selected channel of that
            ' state, else Nothing.
            Select Case unique
                Case UniqueState.Unique
                    Return _lastSelectedChannel
                Case Else
                    If _osiChannelCollection Is Nothing Then Return Nothing
                    If Me.SameScalingChannel(unique) Is Nothing Then Return Nothing
                    If Me.SameScalingChannel(unique).Selected Then
                        Return Me.SameScalingChannel(unique)
                    End If
                    Dim list = Me.OsiChannels(unique)
                    For Each ochn As INTERFACEs.IOsiChannel In list
                        If ochn.Selected Then
                            Return ochn
                        End If
                    Next
                    list = Nothing
            End Select
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Selects the specified <see cref="OsiChannel">samplecontrol</see> 
    ''' and displays it in zoomed form of range if is set.
    ''' </summary>
    ''' <param name="value">The <see cref="OsiChannel">samplecontrol</see> to select.
    ''' If <paramref name="value"/> is <b>Nothing</b>, the selection is not changed.</param>
    ''' <exception cref="ExErrorProgramingException">If parameter <paramref name="value"/> is same 
    ''' object as <see cref="SameScalingChannel"/>.</exception>
    ''' <remarks>Method <see cref="SelectChannel"/> raises event <see cref="_SelectedChannelChanging"/> 
    ''' and then event <see cref="_SelectedChannelChanged"/>.</remarks>
    Public Overridable Sub SelectChannel(ByVal value As INTERFACEs.IOsiChannel) Implements INTERFACEs.IOsiControl.SelectChannel
        ' This check runs before the Nothing check below, so the same-scaling channel can
        ' never be selected here.
        If value Is SameScalingChannel(UniqueState.Unique) Then Throw New ExErrorProgramingException(New Exception("Use SetSameScalingForAllChannelsEnabled(bool) instead."))
        If _osiChannelCollection Is Nothing Then Return

        Dim oldChannel As INTERFACEs.IOsiChannel
        Dim blockRefresh As Boolean
        Dim ochn = value

        If ochn Is Nothing Then Return
        Dim unique = ochn.Unique
        oldChannel = Me.SelectedChannel(UniqueState.Unique)
        If oldChannel Is ochn Then Return

        ' pokud je kontrol zvětšen, potom se musi zmenit i v zoomnutem graphu. 
        ' proto se vypocte novy zoom podle zoomu v priblizenem grafu
        Dim isZoomed = Me.Zoomed
        ' The zoom is captured before ShowTotalClip can reset it. When the control is not
        ' zoomed, both ranges are the default RangeF, so the restore below is skipped.
        Dim rangeX As RangeF = IIf(isZoomed, CType(Me, INTERFACEs.IZoomControl).RangeXzoom, Nothing)
        Dim rangeY As RangeF = IIf(isZoomed, CType(Me, INTERFACEs.IZoomControl).RangeYzoom, Nothing)
        blockRefresh = False
        Dim selectionChanged As Boolean = False
        Dim cancelled As Boolean = False
        Try
            Try
                If Not value Is _lastSelectedChannel _
                    AndAlso Not Me.SameScalingForAllChannelsEnabled Then

                    Me.ShowTotalClip()
                End If
                Try
                    ' SelectingChannel reports True while the flags change, so code reacting
                    ' to channel changes can tell a selection is in progress.
                    _SelectingChannel = True
                    blockRefresh = True
                    ' Channel handlers are detached while the selection flags change, so the
                    ' SetSelected calls do not trigger them. They are reattached in the
                    ' Finally even if something fails.
                    RemoveChannelsHandlers(unique)

                    Dim esceArg As New SelectedChannelChangingEventArgs(oldChannel, ochn, CBool(unique))
                    cancelled = OnSelectedChannelChanging(esceArg)
                    If cancelled Then Return

                    Me.SameScalingChannel(unique).SetSelected(ochn Is Me.SameScalingChannel(unique))
                    For Each channelItem As INTERFACEs.IOsiChannel In Me.OsiChannels(unique)
                        channelItem.SetSelected(channelItem Is ochn)
                    Next
                    oldChannel = Nothing
                Finally
                    _SelectingChannel = False
                    AddChannelsHandlers(unique)
                End Try

                If Not ochn Is Nothing Then
                    If Not Me.SameScalingSelected(unique) Then
                        ' Without same scaling only the selected channel is made visible; with
                        ' it, all channels of this unique state are shown.
                        CType(ochn, System.Windows.Forms.Control).Visible = True
                    Else
                        Try
                            _SelectingChannel = True
                            SetChannelsVisible(unique, True)
                        Finally
                            _SelectingChannel = False
                        End Try
                    End If
                End If
            Finally
                ' SelectedChannelChanged is raised once per call: here when the selection
                ' moved, below when it did not.
                If Not cancelled AndAlso _lastSelectedChannel IsNot ochn Then
                    _lastSelectedChannel = ochn
                    selectionChanged = True
                    OnSelectedChannelChanged(New SelectedChannelChangedEventArgs(ochn))
                End If
                If Not cancelled AndAlso Not ochn Is Nothing Then CType(ochn, System.Windows.Forms.Control).Visible = True
            End Try

            If Not selectionChanged Then
                OnSelectedChannelChanged(New SelectedChannelChangedEventArgs(ochn))
            End If
        Finally
            ' prepocet zoomu
            If blockRefresh Then
                Dim invO As New RangeF
                ' The zoom is restored only when the selection body was entered and both
                ' ranges were captured.
                If rangeX <> invO AndAlso rangeY <> invO Then
                    ' Each range is first set shifted and then set back, so the last two calls
                    ' apply the captured ranges after a different value.
                    rangeX = rangeX.Shift(-1)
                    rangeY = rangeY.Shift(-1)
                    CType(Me, INTERFACEs.IZoomControl).SetRangeXzoom(rangeX)
                    CType(Me, INTERFACEs.IZoomControl).SetRangeYzoom(rangeY)
                    rangeX = rangeX.Shift(1)
                    rangeY = rangeY.Shift(1)
                    CType(Me, INTERFACEs.IZoomControl).SetRangeXzoom(rangeX)
                    CType(Me, INTERFACEs.IZoomControl).SetRangeYzoom(rangeY)
                End If
            End If
        End Try
    End Sub

    Private _SelectingChannel As Boolean
    ''' <summary>
    ''' Gets value that indicates whether selected channel is currently changing.
    ''' </summary>
    ''' <returns>true if selected channel is currently changing, false if else.</returns>
    Public ReadOnly Property SelectingChannel() As Boolean Implements INTERFACEs.IOsiControl.SelectingChannel
        Get
            Return _SelectingChannel
        End Get
    End Property
    ''' <summary>
    ''' Sets the width of the picture with graphically represented grid. 
    ''' </summary>
    ''' <param name="value">The new width of the picture.</param>
    Public Overridable Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer) _
        Implements INTERFACEs.IOsiControl.SetRangeXgridHistoryBoardCount
        Dim chn As INTERFACEs.IOsiChannel
        For Each chn In OsiChannels
            chn.SetRangeXgridHistoryBoardCount(value)
        Next
    End Sub

    ''' <summary>
    ''' Sets new font for parent control and for all child <see cref="OsiChannel">OSI channels</see> 
    ''' of the control.
    ''' </summary>
    ''' <param name="value">The new font to apply.</param>
    Public Overrides Sub SetFont(ByVal value As Font)
        MyBase.SetFont(value)
        ' The font is applied to the control even when it has no channels.
        If OsiChannels Is Nothing Then Return
        Dim chn As INTERFACEs.IOsiChannel
        For Each chn In OsiChannels
            ' Each channel must implement ICarSystem, or this cast fails.
            CType(chn, INTERFACEs.ICarSystem).SetFont(value)
        Next
    End Sub

    ''' <summary>
    ''' Raises when the <see cref="DaldatorOsiControl"/> is resized.
    ''' </summary>
    Private Sub DALDATORCarSystemControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chn As INTERFACEs.IOsiChannel
        ' Only channels in the Unique state get the clip rectangle.
        For Each chn In Me.OsiChannels(UniqueState.Unique)
            CType(chn, INTERFACEs.ICarSystem).SetClipRectangle(ClipRectangle)
        Next
    End Sub

    Private _settingsChannel As INTERFACEs.IOsiChannel
    Private Sub ctrSettingChannel()
        _settingsChannel = New OsiChannel
    End Sub
    Private Sub disposeSettingChannel()
        If _settingsChannel IsNot Nothing Then
            _settingsChannel.Dispose()
            _settingsChannel = Nothing
        End If
    End Sub
#End Region

#Region "Samples"
    Public Overridable Sub ShiftSamples() _
        Implements INTERFACEs.IOsiControl.ShiftSamples
        ShiftSamples(Date.Now)
    End Sub

    Public Overridable Sub ShiftSamples(ByVal curDate As DateTime) _
        Implements INTERFACEs.IOsiControl.ShiftSamples
        ' The X range is spread first when requested, so the channels shift against the
        ' updated range.
        If _spreadSampleCalled Then
            spreadRangeX()
        End If
        Dim chn As INTERFACEs.IOsiChannel
        For Each chn In OsiChannels
            chn.ShiftSamples(curDate)
        Next
    End Sub

    Public Overridable Sub ShiftSamples(ByVal channelIndex As Integer) _
        Implements INTERFACEs.IOsiControl.ShiftSamples
        ShiftSamples(channelIndex, Date.Now)
    End Sub

    Public Overridable Sub ShiftSamples(ByVal channelIndex As Integer, ByVal curDate As DateTime) _
        Implements INTERFACEs.IOsiControl.ShiftSamples
        If _spreadSampleCalled Then
            spreadRangeX()
        End If
        OsiChannel(channelIndex).ShiftSamples(curDate)
    End Sub

#End Region


#Region "Class OSI channel template"

    Public Sub SetOsiChannelTemplate(ByVal value As INTERFACEs.IOsiChannel) Implements INTERFACEs.IOsiControl.SetOsiChannelTemplate
        ' Setting the same instance again does nothing.
        If _OsiChannelTemplate Is value Then Return
        _OsiChannelTemplate = value
    End Sub
    Protected Overridable Function CreateOsiChannel() As INTERFACEs.IOsiChannel
        ' Without a template a plain OsiChannel is made. Otherwise a new instance of the
        ' template's runtime type is built through its parameterless constructor.
        If OsiChannelTemplate Is Nothing Then Return New OsiChannel
        Return Activator.CreateInstance(OsiChannelTemplate.GetType)
    End Function

    Private Function CreateOsiChannel1() As INTERFACEs.IOsiChannel Implements INTERFACEs.IOsiControl.CreateOsiChannel
        Return CreateOsiChannel()
    End Function
    Private _OsiChannelTemplate As INTERFACEs.IOsiChannel
    Public ReadOnly Property OsiChannelTemplate() As INTERFACEs.IOsiChannel Implements INTERFACEs.IOsiControl.OsiChannelTemplate
        Get
            Return _OsiChannelTemplate
        End Get
    End Property
#End Region


#Region "Graph commands"


    ''' <summary>
    ''' Reset the zoomed coordinate.
    ''' </summary>
    ''' <param name="e">A System.Windows.Forms.MouseEventArgs that contains the event data.</param>
    ''' <remarks>The <see cref="DaldatorOsiControl"/> raises the OnMouseDoubleClick event when the user double-clicks the mouse.</remarks>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        ' The zoom is reset and redrawn before the base raises the event, so handlers see the
        ' full view.
        Me.ShowTotalClip()
        Me.Refresh()
        MyBase.OnMouseDoubleClick(e)
    End Sub

#End Region

    ''' <summary>
    ''' Raises when a <seealso cref="CarSystem"/> Unique state changes.
    ''' </summary>
    Protected Overridable Sub OnChannelUniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
        RaiseEvent _UniqueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Occurs when a <see cref="OsiChannel"/> is changes the value of the <seealso cref="CarSystem.Unique"/> property.
    ''' </summary>
    Public Event _UniqueChanged As INTERFACEs.IOsiControl._UniqueChangedEventHandler Implements INTERFACEs.IOsiControl._UniqueChanged

    ''' <summary>
    ''' Occurs after a control is added to a <see cref=" DaldatorZoomControl"/>. 
    ''' </summary>
    Private Sub DaldatorOsiControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        Me.setState_channels_RangeZoom_XY(e)
        If TypeOf e.Control Is INTERFACEs.IOsiChannel Then
            AddChannelHandlers(e.Control)
            addChannelHandlers_sampled_shift(e.Control)
            ' Channels fill the control and are undocked on removal. Handlers are attached
            ' here and removed in ControlRemoved, so each held channel has one set.
            e.Control.Dock = System.Windows.Forms.DockStyle.Fill
            SetStateSameScalingChannelBounds()
        End If
    End Sub

    ''' <summary>
    ''' Occurs after a control is removed from a <see cref=" DaldatorZoomControl"/>. 
    ''' </summary>
    Private Sub DaldatorOsiControl_ControlRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        If TypeOf e.Control Is INTERFACEs.IOsiChannel Then
            RemoveChannelHandlers(e.Control)
            removeChannelHandlers_sampled_shift(e.Control)
            e.Control.Dock = System.Windows.Forms.DockStyle.None
        End If
    End Sub

    ''' <summary>
    ''' Occurs before windows message will be cleaned and send to control.
    ''' </summary>
    Private Sub Me__EWindowsMessageCreated(ByVal sender As Object, ByVal e As WindowsMessageCreatedEventArgs)
        ' Hex gives upper-case digits without leading zeros, so the result is padded to four
        ' digits to match the labels. For example, 0x200 gives "200", which becomes "0200".
        Dim msStr As String = Hex(e.Message.Msg)
        While msStr.Length < 4 : msStr = "0" & msStr : End While
        Select Case msStr
            ' WM_MOUSEMOVE, WM_LBUTTONDBLCLK, WM_LBUTTONDOWN, WM_LBUTTONUP,
            ' WM_RBUTTONDBLCLK, WM_RBUTTONDOWN, WM_RBUTTONUP
            Case "0200", "0203", "0201", "0202", "0206", "0204", "0205"
                ' Mouse messages are passed to the control and to every channel except the
                ' sender, so all channels follow the same mouse input without echoing it back
                ' to its source.
                If sender IsNot Me Then WndProcEx(e.Message)
                For Each channelItem As OsiChannel In Me.OsiChannels
                    If channelItem Is sender Then Continue For
                    channelItem.WndProcEx(e.Message)
                Next
        End Select
    End Sub

    Public Sub RemoveChannelsHandlers() Implements INTERFACEs.IOsiControl.RemoveChannelsHandlers
        Dim chn As INTERFACEs.IOsiChannel
        For Each chn In OsiChannels
            RemoveChannelHandlers(chn)
        Next
    End Sub

End Class
