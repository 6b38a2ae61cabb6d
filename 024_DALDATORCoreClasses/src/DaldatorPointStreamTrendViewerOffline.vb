''' <summary>
''' Shows a point-stream file as a trend, reading it on a thread-pool worker, and saves the shown
''' data either by copying the visible range of the file or by writing the RAM data. LoadFileAsync
''' queues LoadFileMethod, which calls LoadFile. LoadFile closes the viewer and picks a reader by
''' file extension from the shared ReaderCollection. It reads the header, opens the viewer on the UI
''' thread through openViewer, then feeds every sample of every channel to RefreshSample and
''' ProgressData. Loads and saves share _loadFileThread as their busy marker: LoadFile and
''' setSaveBeginSignal claim it, and their Finally blocks or setSaveEndSignal release it, so
''' IsLoading reports true during either. Close and Dispose first abort a running load. The Paint
''' handlers draw the load error, the logo, the reader's paint hooks, the cursor neighbour points
''' and, while a clip is copied, the channel symbols.
''' </summary>
Public Class DaldatorPointStreamTrendViewerOffline
    Inherits DaldatorTrendControl
    Implements INTERFACEs.IPointStreamViewerOffline
    Implements INTERFACEs.IIOFile

#Region "Fields"

    ''' <summary>
    ''' The thread now loading or saving; Nothing means idle. LoadFile and setSaveBeginSignal set
    ''' it, and their cleanup clears it. CancelLoadingAndWaitForExit aborts this thread, whether it
    ''' is loading or saving.
    ''' </summary>
    Private _loadFileThread As System.Threading.Thread
    ''' <summary>
    ''' True between setSaveBeginSignal and setSaveEndSignal; setSaveBeginSignal refuses a second
    ''' save while it is set.
    ''' </summary>
    Private _isSaving As Boolean

    ''' <summary>
    ''' File name of the latest load attempt; FullFilename falls back to it when the current open
    ''' mode has no data that names a file.
    ''' </summary>
    Protected _tempOfflineFullFilename As String

    ''' <summary>
    ''' Fresh reader instance for the loaded file, made by CreateReader. It is closed after every
    ''' load but kept, so the support properties and the paint hooks can still test its type.
    ''' releaseReader disposes it.
    ''' </summary>
    Private _reader As INTERFACEs.IPointStreamReader

    ''' <summary>
    ''' Set only after every sample has been read; LoadFile's cleanup uses it to choose success data
    ''' or empty data, and the _Closed handler clears it.
    ''' </summary>
    Private _isLoadSuccess As Boolean
    ''' <summary>
    ''' True when the last load ended through a ThreadAbortException, which is the abort from
    ''' CancelLoadingAndWaitForExit; LoadFile resets it at each start.
    ''' </summary>
    Private _isLoadCanceled As Boolean

    ''' <summary>
    ''' showes if the loader is always running
    ''' </summary>
    ''' <remarks></remarks>
    Protected _loadFileRequired As Boolean
    ''' <summary>
    ''' Set by SaveRamToFileAsync: the next SaveRamToFile is the queued save, which takes over the
    ''' mark set for it in _loadFileRequired.
    ''' </summary>
    Private _saveRamToFileAsyncRequired As Boolean

    ''' <summary>
    ''' Milliseconds the last timed Refresh took; LoadFile doubles it to pace RefreshSample. Refresh
    ''' only updates it when _IdleInterval is set.
    ''' </summary>
    Private _refreshInterval As Integer

    ''' <summary>
    ''' Target path of the running save, Nothing otherwise; set and cleared together with _isSaving.
    ''' </summary>
    Friend _savingFullFilename As String


    Private _CommentText As String
    Private _showCursors As Boolean
    ''' <summary>
    ''' Occures when Show cursor value has been changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IPointStreamViewerOffline._ShowCursorsChanged
    ''' <summary>
    ''' Number format passed to the channels when they draw the values of the mouse neighbour
    ''' points.
    ''' </summary>
    Private _DoubleFormat As String

    ''' <summary>
    ''' Message of the last failed load. While it is non-empty, the Paint handler draws the error
    ''' image and text. It is cleared when a load starts, on _OpenBegin and on _Closed; an
    ''' ExCancelException never sets it.
    ''' </summary>
    Private _errorMessage As String
    Private _ErrorImage As System.Drawing.Bitmap = My.Resources.ErrorImage

    ''' <summary>
    ''' Tab page settings of the loaded file; the next LoadFile deletes them before it takes new
    ''' ones.
    ''' </summary>
    Private _offlineTabPageSettings As OsiTabpageSettings
    ''' <summary>
    ''' Stopwatch Refresh uses to time the base repaint; while it is Nothing, refreshes are not
    ''' timed.
    ''' </summary>
    Private _IdleInterval As System.Diagnostics.Stopwatch

#End Region 'Fields

#Region "Events"

    ''' <summary>
    ''' Cancelable. It is raised when a load begins and when a file-to-file save begins; setting
    ''' Cancel ends that operation with an ExCancelException.
    ''' </summary>
    Public Event _LoadBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._LoadBegin
    Public Event _StreamReaderCreated(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._StreamReaderCreated
    Public Event _StreamHeaderLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerHeaderLoadedEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._StreamHeaderLoaded
    ''' <summary>
    ''' Raised from the ProgressData handler, so it reports progress of both loads and file-to-file
    ''' saves, which both hand ProgressData on.
    ''' </summary>
    Public Event _LoadProgress(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ProgressChangedEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._LoadProgress

    Public Event _LoadEnd(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._LoadEnd

    Public Event _SaveBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveBeginEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._SaveBegin
    ''' <summary>Occurs when the file is saved. </summary>
    ''' <remarks></remarks>
    Public Event _SaveEnd(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveEndEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._SaveEnd

#End Region 'Events

#Region "Destructors"

    ''' <summary>
    ''' The teardown runs in this order: skip if already disposed, let _Disposing handlers cancel,
    ''' and require Close, which aborts any load, to return True. Only then are the logo, the reader
    ''' and the base disposed. If Close refuses, nothing is released.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        If OnDisposing(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs(Me)) Then Exit Sub

        If Not Me.Close Then Exit Sub

        Me.disposeLogo()

        Me.releaseReader()

        MyBase.Dispose(disposing)
    End Sub


#End Region 'Destructors

#Region "Methods"

    ''' <summary>
    ''' sets the CommentText.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCommentText(ByVal value As String) Implements INTERFACEs.IPointStreamViewerOffline.SetCommentText
        Me._CommentText = value
    End Sub

    Public ReadOnly Property CommentText() As String Implements INTERFACEs.IPointStreamViewerOffline.CommentText
        Get
            Return Me._CommentText
        End Get
    End Property

#Region "ShowCursors"
    ''' <summary>
    ''' Returns whether the value changed; _ShowCursorsChanged is raised only on a real change, so
    ''' setting the same value twice raises it once.
    ''' </summary>
    Public Function SetShowCursors(ByVal value As Boolean) As Boolean Implements INTERFACEs.IPointStreamViewerOffline.SetShowCursors
        If Me._showCursors = value Then Return False
        Me._showCursors = value

        Me.OnShowCursorsChanged(System.EventArgs.Empty)
        Return True
    End Function

    Public ReadOnly Property ShowCursors() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.ShowCursors
        Get
            Return Me._showCursors
        End Get
    End Property

    Protected Overridable Sub OnShowCursorsChanged(ByVal e As System.EventArgs)
        RaiseEvent _ShowCursorsChanged(Me, e)
    End Sub
#End Region

    Private Sub ctrDoubleFormat()
        ' Default format with two decimals, so a value of 3.14159 is shown as 3.14.
        Me.SetDoubleFormat("0.00")
    End Sub

    Public Overridable Sub SetDoubleFormat(ByVal value As String) Implements INTERFACEs.IPointStreamViewerOffline.SetDoubleFormat
        Me._DoubleFormat = value
    End Sub

    Public ReadOnly Property DoubleFormat() As String Implements INTERFACEs.IPointStreamViewerOffline.DoubleFormat
        Get
            Return Me._DoubleFormat
        End Get
    End Property

    ''' <summary>
    ''' Updates all TrendControlImages. Only visible channels will be added to the image. Images of invisible channels will be disposed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub DrawTrendControlImageArray()

        ' For a clip copy, the trend images are built in two passes, one per channel group given
        ' by the Boolean index of OsiChannels. When the selected channel's Unique is 0, pass 0
        ' draws group True and pass 1 draws group False. Otherwise, including with no selected
        ' channel, pass 0 draws False and pass 1 draws True. This puts the selected channel's
        ' group into the second pass.
        If Me.CopyingClip Then
            For i_drawingCursor As Integer = 0 To 1

                Dim drawingCursor As Boolean
                If Me.SelectedChannel Is Nothing OrElse Me.SelectedChannel.Unique <> 0 Then
                    drawingCursor = (i_drawingCursor = 1)
                Else
                    drawingCursor = Not (i_drawingCursor = 1)
                End If

                Dim imageArrayUnique As New List(Of Bitmap)
                Dim imageArraySelected As New List(Of Bitmap)
                Dim imageSelectedCursor As Bitmap = Nothing

                ' Only visible channels contribute. A TrendChannel renders its image at the size
                ' of its own CarSysBounds, and selected channels go into their own list so they
                ' can be drawn apart from the others.
                For Each a_osiChannel As INTERFACEs.ITrendChannel In Me.OsiChannels(drawingCursor)
                    If Not DirectCast(a_osiChannel, Control).Visible Then Continue For
                    Dim bounds As Rectangle = a_osiChannel.CarSysBounds
                    If TypeOf a_osiChannel Is TrendChannel Then
                        Dim trendChannelObj As TrendChannel = a_osiChannel
                        imageSelectedCursor = trendChannelObj.RefreshImage(Nothing, CUShort(bounds.Width), CUShort(bounds.Height))
                    End If
                    If BitmapEx.IsNotEmptyOrNull(imageSelectedCursor) Then
                        If a_osiChannel.Selected Then
                            imageArraySelected.Add(imageSelectedCursor)
                        Else
                            imageArrayUnique.Add(imageSelectedCursor)
                        End If
                    End If
                Next a_osiChannel

                ' The focused flag is passed only in the second pass, that is, for the group that
                ' holds the selected channel.
                Me.DrawTrendControlImageArray(imageArrayUnique.ToArray, imageArraySelected.ToArray, (Me.SelectedChannelFocused AndAlso i_drawingCursor = 1))

                ' Both lists are merged so that one loop deletes every bitmap of this pass once it
                ' is drawn; each pass builds and frees its own images.
                imageArrayUnique.AddRange(imageArraySelected.ToArray)
                For i As Integer = 0 To imageArrayUnique.Count - 1
                    BitmapEx.Delete(imageArrayUnique(i))
                Next i
                imageArrayUnique.Clear()
                imageArrayUnique = Nothing
                imageArraySelected = Nothing
                imageSelectedCursor = Nothing
            Next
        Else
            ' Outside a clip copy, the base class builds the images.
            MyBase.DrawTrendControlImageArray()
        End If
    End Sub

    Private Sub DaldatorPointStreamTrendViewerOffline_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Only a failed load leaves a message, so normal painting returns here.
        If String.IsNullOrEmpty(Me._errorMessage) Then Exit Sub

        Dim textSize As Size = System.Windows.Forms.TextRenderer.MeasureText(Me._errorMessage, Me.Font)

        ' Centers the error image horizontally and places it above the text block. Its top is half
        ' the client height minus the image height minus the text height.
        e.Graphics.DrawImage(Me._ErrorImage, New Point((Me.ClientSize.Width - Me._ErrorImage.Width) / 2, Me.ClientSize.Height / 2 - Me._ErrorImage.Height - textSize.Height))

        ' The text is centred both ways in the whole client area and wraps, so it sits around
        ' mid-height just below the image placed above.
        Dim textFormat As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak

        System.Windows.Forms.TextRenderer.DrawText(e.Graphics, Me._errorMessage, Me.Font, Me.ClientRectangle, Color.Red, textFormat)
    End Sub

    Private Sub DaldatorPointStreamTrendViewerOffline__OpenBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase._OpenBegin
        ' Opening other data drops the previous error, and the refresh removes its drawing at
        ' once.
        Me._errorMessage = Nothing
        Me.Refresh()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerOffline__Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase._Closed
        ' After a close, IsLoadSuccess no longer reports the old load, except in history mode,
        ' which IsLoadSuccess treats as loaded.
        Me._isLoadSuccess = False
        Me._errorMessage = Nothing
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The source must exist and support history. A missing target is created by the source. Ram
    ''' history is copied by the base class; File history is delegated to the target viewer's own
    ''' CopyHistory, so the history viewer reads the file itself. Any other source value returns the
    ''' target unchanged.
    ''' </summary>
    Protected Overrides Function CopyHistory(ByVal sourceOnlineControl As INTERFACEs.IOsiControl, ByVal targetHistoryControl As INTERFACEs.IOsiControl, ByVal historySource As DALDATOR.Core.Enums.OsiHistorySource) As INTERFACEs.IOsiControl
        If sourceOnlineControl Is Nothing Then Throw New ExNullParamException("sourceOnlineControl")
        sourceOnlineControl.CheckHistorySupport()
        If targetHistoryControl Is Nothing Then targetHistoryControl = sourceOnlineControl.CreateHistoryViewer()
        If targetHistoryControl Is Nothing Then Throw New ExNullParamException("sourceOnlineControl.CreateHistoryViewer()")

        Select Case historySource
            Case Enums.OsiHistorySource.Ram
                Return MyBase.CopyHistory(sourceOnlineControl, targetHistoryControl, historySource)
            Case Enums.OsiHistorySource.File
                Return targetHistoryControl.CopyHistory(sourceOnlineControl, targetHistoryControl, historySource)
        End Select

        Return targetHistoryControl
    End Function

    Protected Overrides Function CreateHistoryViewer() As INTERFACEs.IOsiControl
        ' History views of this viewer are of type DaldatorPointStreamTrendViewerHistory.
        Return New DaldatorPointStreamTrendViewerHistory()
    End Function

    Protected Overrides ReadOnly Property OnlineHistoryAutoSource() As Enums.OsiHistorySource
        Get
            ' File is chosen only when the online data's standard source is File and its save file
            ' exists; with a missing file, or without online data, the base class decides. A Ram
            ' standard source always gives Ram.
            If Me.OnlineData IsNot Nothing AndAlso Me.OnlineData.HistoryStandardSource = Enums.OsiHistoryStandardSource.File Then
                If System.IO.File.Exists(Me.OnlineData.SaveFullFilename) Then Return Enums.OsiHistorySource.File
            ElseIf Me.OnlineData IsNot Nothing AndAlso Me.OnlineData.HistoryStandardSource = Enums.OsiHistoryStandardSource.Ram Then
                Return Enums.OsiHistorySource.Ram
            End If
            Return MyBase.OnlineHistoryAutoSource
        End Get
    End Property

    Public Overridable Sub LoadFileAsync(ByVal fullFilename As String) Implements INTERFACEs.IPointStreamViewerOffline.LoadFileAsync
        ' Without tab page settings, LoadFile creates them from the file name.
        Me.LoadFileAsync(fullFilename, Nothing)
    End Sub

    Public Overridable Sub LoadFileAsync(ByVal fullFilename As String, ByVal tabpageSettings As OsiTabpageSettings) Implements INTERFACEs.IPointStreamViewerOffline.LoadFileAsync
        ' Refuses a second request while one is queued or running, so at most one load is in
        ' flight.
        If Me._loadFileRequired Then Throw New Exception("loading starting wait...")
        If Me._loadFileThread IsNot Nothing Then Throw New Exception("loading running")

        ' Set before queueing so IsLoading is already true while the work item waits for a pool
        ' thread; LoadFile clears it once _loadFileThread marks the load as running.
        Me._loadFileRequired = True
        ' LoadFileMethod takes a LoadFileData, not an Object, and VB's relaxed delegate conversion
        ' lets it stand as the WaitCallback; the file name and settings travel in its state
        ' argument.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.LoadFileMethod, New LoadFileData(fullFilename, tabpageSettings))
    End Sub

    ''' <summary>
    ''' Worker entry point. An abort counts as a cancel and shows nothing. An ExCancelException
    ''' shows no message but still goes to HandleException. Any other exception puts its message on
    ''' screen. The Finally clears the pending mark in every case, even when LoadFile failed before
    ''' claiming the thread.
    ''' </summary>
    Protected Overridable Sub LoadFileMethod(ByVal loadFileData As LoadFileData)
        Try
            Me._errorMessage = Nothing
            LoadFile(loadFileData)
        Catch ex As Exception
            Me._isLoadCanceled = TypeOf ex Is Threading.ThreadAbortException
            If Me._isLoadCanceled Then
                'do nothing
            Else
                If Not TypeOf ex Is ExCancelException Then
                    Me._errorMessage = ex.Message
                End If
                ' Repaints so the Paint handler draws the error message that was just stored.
                Me.Refresh()

                HandleException(Me, ex)
            End If
        Finally
            Me._loadFileRequired = False
        End Try
    End Sub

    Protected Overridable Sub LoadFile(ByVal loadFileData As LoadFileData)
        ' Catches a direct call while another load or a save holds the thread.
        If Me._loadFileThread IsNot Nothing Then Throw New Exception("loading running")

        ' The point-mark state is kept before closeViewer resets the viewer, and it is restored
        ' once the new file is open.
        Dim wasPointMarked As Boolean =
            Me.PointMarked
        ' closeViewer closes on the UI thread. If channels remain afterwards, it throws
        ' ExCancelException, and that stops the load before the old settings or reader are
        ' touched.
        Me.closeViewer()
        ' The previous file's tab settings and reader are released before the new ones are set up.
        OsiTabpageSettings.Delete(Me._offlineTabPageSettings)
        Me.releaseReader()

        ' Caller-supplied settings are used unless they are missing or disposed; otherwise they
        ' are made from the file name.
        If loadFileData.TabpageSettings Is Nothing OrElse loadFileData.TabpageSettings.IsDisposed Then loadFileData.TabpageSettings = Me.CreateOfflineTabpageSettings(loadFileData.FullFilename)
        If loadFileData.TabpageSettings Is Nothing Then Throw New ExNullParamException("offlineTabPageSettings")
        Me._offlineTabPageSettings = loadFileData.TabpageSettings

        ' While the header is read, the viewer holds empty data for the new file, so a failure
        ' leaves a consistent empty state.
        Me.SetOfflineData(Me.CreateOfflineData_Empty(loadFileData.FullFilename, Me._offlineTabPageSettings))

        Try
            Me._isLoadSuccess = False
            Me._isLoadCanceled = False
            ' The load claims the thread before it clears the pending mark, so IsLoading never
            ' reads false in between.
            Me._loadFileThread = System.Threading.Thread.CurrentThread
            Me._loadFileRequired = False
            Me._tempOfflineFullFilename = loadFileData.FullFilename


            ' A cancel from a _LoadBegin handler leaves through ExCancelException. The Finally
            ' still runs, so _LoadEnd is raised and empty data is restored.
            If OnLoadBegin(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs(Me)) Then
                Throw New ExCancelException
            End If


            If Not System.IO.File.Exists(loadFileData.FullFilename) Then Throw New System.IO.FileNotFoundException
            ' A zero-length file is rejected before any reader is made; FileLen gives the size in
            ' bytes.
            If FileLen(loadFileData.FullFilename) = 0 Then Throw New ExFileEmptyException(String.Format("file '{0}' is empty", loadFileData.FullFilename))

            ' CreateReader returns a new instance of the registered reader whose extension matches
            ' the name. An unknown extension gives Nothing, which becomes an exception with an
            ' ExFileExtentionException as its inner exception.
            Me._reader = Me.CreateReader(loadFileData.FullFilename)
            If Me._reader Is Nothing Then Throw New Exception("No stream reader found.", New ExFileExtentionException)

            ' Raised before OpenStreamReader so handlers can reach the new reader through the
            ' Reader property before it reads.
            OnStreamReaderCreated(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineEventArgs(Me))
            Me._reader.OpenStreamReader(Me, loadFileData.FullFilename)

            Dim readerHeaderData As New Core.Structures.PointStreamReaderHeaderData()

            '!reader reads the header!
            Me._reader.ReadStreamHeader(Me, readerHeaderData.ChannelCount, readerHeaderData.SampleCount, _
                                        readerHeaderData.StartDate, readerHeaderData.EndDate, readerHeaderData.RangeYarray, readerHeaderData.RangeYunitArray, _
                                        readerHeaderData.RangeYnameArray, readerHeaderData.PenArray, readerHeaderData.UniqueArray, readerHeaderData.flagArray, Nothing)
            ' A header that breaks the binding rules stops the load with an
            ' ExPointStreamReaderBindingException naming the reader type.
            checkReadStreamHeaderInputs(readerHeaderData)

            readerHeaderData.OfflineFullFilename = loadFileData.FullFilename

            ' The load-start data is built from the header and stored. The value SetOfflineData
            ' returns is then opened on the UI thread, so the channels exist before samples
            ' arrive.
            Me.openViewer(Me.SetOfflineData(Me.CreateOfflineData_LoadStart(loadFileData.FullFilename, readerHeaderData, Me._offlineTabPageSettings)))

            Me.SetPointMarked(wasPointMarked)

            OnStreamHeaderLoaded(New DALDATOR.Core.EventArgs.PointStreamViewerHeaderLoadedEventArgs(Me, Me._offlineData))

            ' Samples are only read when progress data exists. Otherwise the load ends here with
            ' _isLoadSuccess still False, and the Finally replaces the data with empty data.
            If Me.ProgressData Is Nothing Then Exit Sub

            Dim pointCount As Integer = 0

            Dim lastSampleDate As Date
            Dim sampleDate As Date
            Dim sampleValue As Single


            Dim interval As Integer

            ' The maximum is the sample count. Every channel of a sample reports the same value,
            ' so a file with 500 samples reaches 500 whatever its channel count.
            Me.ProgressData.SetMaximum(readerHeaderData.SampleCount)
            ' Samples and channels are both numbered from 1, and all channels are read for each
            ' sample. A header with 500 samples and 4 channels gives 2,000 ReadStreamSample calls.
            ' The channel count comes from _offlineData, not from the header.
            For sampleNr As Integer = 1 To readerHeaderData.SampleCount
                For channelNumber As Integer = 1 To Me._offlineData.ChannelCount

                    '!reader reads the sample!
                    Me._reader.ReadStreamSample(Me, channelNumber, sampleNr, sampleDate, sampleValue, Nothing)
                    ' Only channels with a Celsius unit are corrected, with the wavelength and
                    ' emissivity stored before this load; changing them later does not alter
                    ' samples already read.
                    If isCelsiusUnit(readerHeaderData.RangeYunitArray, channelNumber) Then sampleValue = Pyrometry.Temperature.CorrectEmissivity(sampleValue, _temperatureCorrectionDetectorEffectiveWaveLength, _temperatureCorrectionUserEmissivity)
                    checkReadStreamSampleInputs(sampleNr, sampleDate, sampleValue, pointCount, lastSampleDate)

                    ' pointCount becomes the last sample number, so the check skips the later
                    ' channels of the same sample. For sample 3, channel 1 compares against 2, and
                    ' channel 2 against 3, which returns at once.
                    pointCount = sampleNr
                    lastSampleDate = sampleDate

                    ' The interval is twice the last measured refresh time, with 70 ms as the
                    ' floor: a 20 ms refresh gives 40, raised to 70, and a 50 ms refresh gives
                    ' 100.
                    interval = _refreshInterval
                    interval *= 2
                    If interval < 70 Then interval = 70

                    ' RefreshSample takes a 0-based UShort channel index, so channel 1 becomes
                    ' index 0.
                    Me.RefreshSample(CUShort(channelNumber - 1), sampleDate, sampleValue, interval)

                    Me.ProgressData.SetValue(sampleNr, New DALDATOR.Core.Structures.PointStreamReaderSampleData(Me._offlineData.ChannelCount, channelNumber, sampleNr, sampleDate, sampleValue))

                Next channelNumber
            Next sampleNr

            '!End: reading sampledata of header.sampleCount samples for header.channelCount channels
            Me._isLoadSuccess = True
            Me.InvalidateTrends()
            Me.Refresh()
        Finally
            ' The cleanup runs whether the load succeeded, failed or was aborted. It clears the
            ' temporary points, closes the reader without disposing it, frees the thread marker,
            ' then swaps in success data or empty data. _LoadEnd comes last, so its handlers see
            ' the final state with IsLoading false.
            Me.clearTempPointList()

            Me.closeReader()

            Me._loadFileThread = Nothing

            If Me._isLoadSuccess Then
                Me.SetOfflineData(Me.CreateOfflineData_Success(Me._offlineData))
            Else
                Me.SetOfflineData(Me.CreateOfflineData_Empty(loadFileData.FullFilename, Me._offlineTabPageSettings))
            End If

            MemoryEx.FlushMemory()

            OnLoadEnd(New EventArgs.PointStreamViewerOfflineEventArgs(Me))
        End Try
    End Sub

    Protected Overridable Function CreateOfflineData_LoadStart(ByVal fullfilename As String, ByVal headerData As Core.Structures.PointStreamReaderHeaderData, ByVal tabPageSettings As OsiTabpageSettings) As OsiOfflineData
        ' Overridable so derived viewers can shape the data the viewer opens with after the header
        ' has been read.
        Return New OsiOfflineData(fullfilename, headerData, tabPageSettings, Nothing)
    End Function

    Protected Overridable Function CreateOfflineTabpageSettings(ByVal offlineFullFilename As String) As OsiTabpageSettings
        Return New OsiTabpageSettings(offlineFullFilename)
    End Function

    ''' <summary>
    ''' The result is built from the viewer and the current _offlineData's start date, end date and
    ''' tab settings; the argument is only checked for Nothing.
    ''' </summary>
    Protected Overridable Function CreateOfflineData_Success(ByVal tempOfflineData As OsiOfflineData) As OsiOfflineData
        If tempOfflineData Is Nothing Then Throw New ExNullParamException("tempOfflineData")
        Return New OsiOfflineData(Me, Me._offlineData.StartDate, Me._offlineData.EndDate, Me._offlineData.TabpageSettings, Nothing)
    End Function

    Protected Overridable Function CreateOfflineData_Empty(ByVal fullfilename As String, ByVal tabPageSettings As OsiTabpageSettings) As OsiOfflineData
        ' Empty data needs tab settings, which LoadFile always sets before calling this.
        If tabPageSettings Is Nothing Then Throw New ExNullParamException("tabPageSettings")
        Return New OsiOfflineData(fullfilename, tabPageSettings)
    End Function

    Public Overrides Sub Refresh()
        ' Without a stopwatch the refresh is untimed and _refreshInterval keeps its value.
        If Me._IdleInterval Is Nothing Then
            MyBase.Refresh()
        Else
            Me._IdleInterval.Reset()
            Me._IdleInterval.Start()
            If Me.IsClosing Then
            ElseIf Me.IsOpen Then
            End If
            MyBase.Refresh()
            ' The base repaint time is stored in milliseconds for LoadFile's pacing of
            ' RefreshSample; the Long narrows to Integer.
            Me._refreshInterval = Me._IdleInterval.ElapsedMilliseconds
        End If
    End Sub

    ''' <summary>
    ''' The header is rejected for a negative channel count, an end date before the start date, or a
    ''' RangeYarray whose length differs from the channel count. A Nothing array and zero channels
    ''' both pass. Only the first broken rule is reported.
    ''' </summary>
    Private Sub checkReadStreamHeaderInputs(ByVal readerHeaderData As Core.Structures.PointStreamReaderHeaderData)
        Dim ex As Exception = Nothing
        If readerHeaderData.ChannelCount < 0 Then
            ex = New ArgumentOutOfRangeException("ChannelCount")
        ElseIf readerHeaderData.EndDate < readerHeaderData.StartDate Then
            ex = New ArgumentOutOfRangeException("startDate and or endDate")
        ElseIf readerHeaderData.RangeYarray IsNot Nothing AndAlso readerHeaderData.RangeYarray.Length <> readerHeaderData.ChannelCount Then
            ex = New ArgumentOutOfRangeException("rangeYarray")
        End If
        If ex IsNot Nothing Then
            Throw New ExPointStreamReaderBindingException(DirectCast(Me._reader, Object).GetType, ex)
        End If
    End Sub

    Private Sub checkReadStreamSampleInputs(ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByVal lastSampleNr As Integer, ByVal lastSampleDate As Date)
        Dim ex As Exception = Nothing
        If lastSampleDate = Helper.Constants.EmptyDate Then Exit Sub '(first point)
        ' Later channels of the same sample share one date, so only the first channel of each
        ' sample reaches the date comparison.
        If sampleNr = lastSampleNr Then Exit Sub

        If sampleDate <= lastSampleDate Then
        End If

        If ex IsNot Nothing Then
            Throw New ExPointStreamReaderBindingException(DirectCast(Me._reader, Object).GetType, ex)
        End If
    End Sub

    ''' <summary>
    ''' Closes the stream, disposes the reader when it implements IDisposable, and forgets it; used
    ''' before each new load and on Dispose.
    ''' </summary>
    Private Sub releaseReader()
        Me.closeReader()

        If TypeOf Me._reader Is IDisposable Then
            DirectCast(Me._reader, IDisposable).Dispose()
        End If

        Me._reader = Nothing

    End Sub

    Private Sub closeReader()
        Me.closeReader(Me._reader)
    End Sub

    Private Sub closeReader(ByVal reader As INTERFACEs.IPointStreamReader)
        ' Tolerates Nothing, so cleanup paths can call it whether or not a reader was made.
        If reader Is Nothing Then Exit Sub

        reader.CloseStreamReader()
    End Sub

    Public Overridable Sub CancelLoadingAndWaitForExit() Implements INTERFACEs.IPointStreamViewerOffline.CancelLoadingAndWaitForExit
        ' With nothing running this is a no-op. A running save also sets _loadFileThread, so this
        ' aborts saves as well.
        If Me._loadFileThread Is Nothing Then Exit Sub
        Try
            Me._loadFileThread.Abort()

            ' Polls IsLoading every 50 ms for at most 2 seconds, about 40 checks, then returns
            ' even if the worker has not finished.
            Dim waitUntil As Date = Date.Now.AddMilliseconds(2000)
            Do While Me.IsLoading AndAlso (Date.Now < waitUntil)
                Threading.Thread.Sleep(50)
            Loop
        Finally
            ' The pending mark is cleared even after a timeout, so a queued load that has not
            ' started yet no longer counts as loading.
            Me._loadFileRequired = False
        End Try
    End Sub

    Public Overrides Sub Open(ByVal offlineData As Core.Classes.OsiOfflineData)
        MyBase.Open(offlineData)
    End Sub

    Public Overrides Sub Open(ByVal onlineData As Core.Classes.OsiOnlineData)
        MyBase.Open(onlineData)
    End Sub

    Public Overrides Function Close() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.Close
        ' The load is aborted before the base close, so the worker does not keep feeding samples
        ' into a closing viewer; Dispose depends on this through Close.
        Me.CancelLoadingAndWaitForExit()
        Return MyBase.Close
    End Function

    Private Sub openViewer(ByVal offlineData As OsiOfflineData)
        ' The worker thread cannot touch the control, so the open is marshalled to the UI thread.
        ' An exception from Open is handed to HandleException instead of propagating, and the load
        ' then goes on reading samples.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New System.Threading.WaitCallback(AddressOf Me.openViewer), New Object() {offlineData})
            Catch ex As Exception
                Basics.HandleException(Me, ex)
            End Try
        Else
            Me.Open(offlineData)
        End If
    End Sub

    Private Sub closeViewer()
        Me.closeViewerThreadHandled()
        ' Channels left after Close mean the close was refused, and the load gives up as
        ' cancelled.
        If Me.OsiChannelCount > 0 Then Throw New ExCancelException
    End Sub

    Private Sub closeViewerThreadHandled()
        If Me.InvokeRequired Then
            ' Re-enters itself on the UI thread through Invoke and blocks the worker until Close
            ' has run.
            Me.Invoke(New System.Threading.ThreadStart(AddressOf Me.closeViewerThreadHandled))
        Else
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Each cancelable On method returns the Cancel flag left by the handlers, so the caller can
    ''' stop when it is set.
    ''' </summary>
    Protected Overridable Function OnLoadBegin(ByVal e As EventArgs.PointStreamViewerOfflineCancelEventArgs) As Boolean
        RaiseEvent _LoadBegin(Me, e)
        Return e.Cancel
    End Function

    Protected Overridable Sub OnStreamReaderCreated(ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        RaiseEvent _StreamReaderCreated(Me, e)
    End Sub

    Protected Overridable Sub OnStreamHeaderLoaded(ByVal e As EventArgs.PointStreamViewerHeaderLoadedEventArgs)
        RaiseEvent _StreamHeaderLoaded(Me, e)
    End Sub

    Protected Overridable Sub OnLoadProgress(ByVal sender As Object, ByVal e As EventArgs.ProgressChangedEventArgs)
        RaiseEvent _LoadProgress(Me, e)
    End Sub

    Private Sub _progressData__ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _progressData._ProgressChanged
        ' Converts the standard progress arguments of ProgressData into the library's own type and
        ' re-raises them as _LoadProgress.
        OnLoadProgress(sender, New EventArgs.ProgressChangedEventArgs(e.ProgressPercentage, e.UserState))
    End Sub

    Protected Overridable Sub OnLoadEnd(ByVal e As EventArgs.PointStreamViewerOfflineEventArgs)
        RaiseEvent _LoadEnd(Me, e)
    End Sub

    Protected Overridable Function OnSaveBegin(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveBeginEventArgs) As Boolean
        RaiseEvent _SaveBegin(Me, e)
        Return e.Cancel
    End Function

    Protected Overridable Sub OnSaveEnd(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveEndEventArgs)
        RaiseEvent _SaveEnd(Me, e)
    End Sub
#End Region 'Methods

#Region "Properties"


    Public Overridable ReadOnly Property IsLoading() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.IsLoading
        Get
            ' Loading counts from the moment of a request until the worker ends, and it also
            ' covers a running save, since saves hold _loadFileThread as well.
            If Me._loadFileRequired Then Return True
            If Me._loadFileThread Is Nothing Then Return False
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property IsLoadSuccess() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.IsLoadSuccess
        Get
            ' History mode always counts as loaded; other modes count only after a complete load.
            If Not Me._isLoadSuccess AndAlso Me.OpenMode <> DALDATOR.Core.Enums.OsiOpenMode.history Then
                Return False
            End If
            Return True
        End Get
    End Property
    Public ReadOnly Property IsLoadCanceled() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.IsLoadCanceled
        Get
            Return Me._isLoadCanceled
        End Get
    End Property
    Public Overrides ReadOnly Property FullFilename() As String
        Get
            ' The file name follows the open mode: the save file for online data, the loaded file
            ' for offline or history data. Otherwise it is the name of the latest load attempt.
            If Me.OpenMode = Enums.OsiOpenMode.online AndAlso Me.OnlineData IsNot Nothing Then Return Me.OnlineData.SaveFullFilename
            If Me.OpenMode = Enums.OsiOpenMode.offline AndAlso Me.OfflineData IsNot Nothing Then Return Me.OfflineData.OfflineFullFilename
            If Me.OpenMode = Enums.OsiOpenMode.history AndAlso Me.HistoryData IsNot Nothing Then Return Me.HistoryData.OfflineFullFilename
            Return Me._tempOfflineFullFilename
        End Get
    End Property

    Public ReadOnly Property Reader() As INTERFACEs.IPointStreamReader Implements INTERFACEs.IPointStreamViewerOffline.Reader
        Get
            Return Me._reader
        End Get
    End Property

    Public ReadOnly Property ReaderInfoSupported() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.ReaderInfoSupported
        Get
            ' False when there is no reader; the same holds for the other reader-support
            ' properties.
            Return (TypeOf Me._reader Is INTERFACEs.IPointStreamInfo)
        End Get
    End Property

    Public ReadOnly Property ReaderSaveSupported() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.ReaderSaveSupported
        Get
            Return (TypeOf Me._reader Is INTERFACEs.IPointStreamWriter)
        End Get
    End Property

    ''' <summary>
    ''' retunrs if the reader supports paint
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ReaderPaintSupported() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.ReaderPaintSupported
        Get
            Return TypeOf Me._reader Is INTERFACEs.IPointStreamViewerPaint
        End Get
    End Property

#Region "Logo"


    Private Sub ctrLogo()
        ' The logo is a new Bitmap copied from the resource, so disposing it leaves the shared
        ' resource image intact.
        Me.SetLogo(New Bitmap(My.Resources.logobelrilor))
    End Sub

    Private Sub disposeLogo()
        ' If a handler cancels, the field is only cleared and the bitmap is left to whoever else
        ' holds it; otherwise BitmapEx deletes it.
        If Me.OnLogoDisposing(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs(Me)) Then
            Me._Logo = Nothing
            Exit Sub
        End If
        BitmapEx.Delete(Me._Logo)
    End Sub

    ''' <summary>
    ''' sets the logo by the given value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetLogo(ByVal value As Bitmap) Implements INTERFACEs.IPointStreamViewerOffline.SetLogo
        ' Only the reference is stored; disposeLogo later deletes whatever bitmap the field holds
        ' then.
        Me._Logo = value
    End Sub

    Protected Overrides Sub OnPaint_pre_paint_post(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The reader's PrePaint runs under everything, the logo and the base painting follow, and
        ' PostPaint runs last so its drawing lies on top. The logo is left out of clip copies.
        If Me.ReaderPaintSupported Then CType(Me.Reader, Core.INTERFACEs.IPointStreamViewerPaint).PrePaint(Me, e)
        If Not Me.CopyingClip Then
            Me.DrawLogo(e)
        End If
        MyBase.OnPaint_pre_paint_post(e)
        If Me.ReaderPaintSupported Then CType(Me.Reader, Core.INTERFACEs.IPointStreamViewerPaint).PostPaint(Me, e)


    End Sub

    Protected Overridable Sub DrawLogo(ByVal e As System.Windows.Forms.PaintEventArgs)
        If BitmapEx.IsEmptyOrNull(Me._Logo) Then Exit Sub
        ' The logo is placed 15 px from the right edge of the plot bounds and 10 px from the top;
        ' an 800 px wide plot with a 100 px logo puts it at x = 685.
        Dim location As New Point(Me.CarSysBounds.Width - Me._Logo.Width - 15, 10)
        e.Graphics.DrawImage(Me._Logo, location)
        Dim goodColor As Color = Me.GetGoodBackColor(Me)

        ' A back-coloured layer with alpha 200 of 255 covers the logo, so it shows only faintly
        ' behind the trend.
        Using transBrush As New SolidBrush(Color.FromArgb(200, goodColor))
            e.Graphics.FillRectangle(transBrush, New Rectangle(location.X, location.Y, Me._Logo.Width, Me._Logo.Height))
        End Using
    End Sub

    Private Function GetGoodBackColor(ByVal control As System.Windows.Forms.Control) As System.Drawing.Color
        ' The argument is not used; the result is this control's BackColor.
        Return Me.BackColor
    End Function


    ''' <summary>
    ''' Occures before logo will dispose.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _LogoDisposing(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._LogoDisposing
    Protected Overridable Function OnLogoDisposing(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) As Boolean
        RaiseEvent _LogoDisposing(Me, e)
        Return e.Cancel
    End Function

    ''' <summary>
    ''' occures before the object will been disposed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _Disposing(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._Disposing
    Protected Overridable Function OnDisposing(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs) As Boolean
        RaiseEvent _Disposing(Me, e)
        Return e.Cancel
    End Function

    Public ReadOnly Property Logo() As Bitmap Implements INTERFACEs.IPointStreamViewerOffline.Logo
        Get
            Return Me._Logo
        End Get
    End Property
    Private _Logo As Bitmap

#End Region 'Logo


    Private Sub DaldatorPointStreamTrendViewerOffline__SelectedChannelChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SelectedChannelChangedEventArgs) Handles MyBase._SelectedChannelChanged
    End Sub

    Public Sub SaveToFileAsync(ByVal fullFilename As String) Implements INTERFACEs.IPointStreamViewerOffline.SaveToFileAsync
        ' Runs on a pool thread and reports failures through HandleException. No busy mark is set
        ' before the work item starts, unlike SaveRamToFileAsync.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.saveToFileMethod, fullFilename)
    End Sub

    Private Sub saveToFileMethod(ByVal fullFilename As String)
        Try
            Me.SaveToFile(fullFilename)
        Catch ex As Exception
            HandleException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both correction values stay 0 until SetTemperatureCorrectionData is called.
    ''' </summary>
    Private _temperatureCorrectionDetectorEffectiveWaveLength As Single
    Private _temperatureCorrectionUserEmissivity As Single
    ''' <summary>
    ''' True for a channel (1-based) in degrees Celsius, as its unit tells ("°C", "C" as i12 files
    ''' store it, "°" as the Schmiede reader names it): the temperature correction works on °C
    ''' readings, and leaves other channels (emissivity in %, a channel with no unit) as read.
    ''' </summary>
    Private Shared Function isCelsiusUnit(ByVal units() As String, ByVal channelNumber As Integer) As Boolean
        ' Returns False without a unit table, for a channel beyond the table, or for a missing
        ' unit.
        If units Is Nothing OrElse channelNumber > units.Length OrElse units(channelNumber - 1) Is Nothing Then Return False
        ' After the degree sign is stripped and the text upper-cased, "°C" and " c " both become
        ' "C" and match. "°F" becomes "F" and does not. A lone "°" becomes empty and matches by
        ' the Contains test, while an empty unit or "%" does not.
        Dim unit As String = units(channelNumber - 1).Replace("°", String.Empty).Trim.ToUpper
        Return unit = "C" OrElse (unit.Length = 0 AndAlso units(channelNumber - 1).Contains("°"))
    End Function
    ''' <summary>
    ''' Keeps the detector's effective wavelength (µm) and the user's emissivity (%) that a
    ''' temperature-corrected view of the history is loaded with.
    ''' </summary>
    Public Sub SetTemperatureCorrectionData(ByVal detectorEffectiveWaveLength As Single, ByVal userEmissivity As Single) Implements INTERFACEs.IPointStreamViewerOffline.SetTemperatureCorrectionData
        ' Used only by later loads, since the correction is applied while samples are read.
        _temperatureCorrectionDetectorEffectiveWaveLength = detectorEffectiveWaveLength
        _temperatureCorrectionUserEmissivity = userEmissivity
    End Sub
    Public ReadOnly Property TemperatureCorrectionDetectorEffectiveWaveLength() As Single Implements INTERFACEs.IPointStreamViewerOffline.TemperatureCorrectionDetectorEffectiveWaveLength
        Get
            Return _temperatureCorrectionDetectorEffectiveWaveLength
        End Get
    End Property
    Public ReadOnly Property TemperatureCorrectionUserEmissivity() As Single Implements INTERFACEs.IPointStreamViewerOffline.TemperatureCorrectionUserEmissivity
        Get
            Return _temperatureCorrectionUserEmissivity
        End Get
    End Property

    Public Overridable Function SaveToFile(ByVal targetFullFilename As String) As Boolean
        ' A target with the current reader's extension is saved through that reader. The target
        ' name is lower-cased before the compare, but the reader's extension is used as given.
        If Me.Reader IsNot Nothing AndAlso targetFullFilename.ToLower.EndsWith(Me.Reader.FileExtention) Then
            Return Me.SaveToFile(targetFullFilename, Me._reader)
        End If

        ' Any other target must carry the data logger's extension, compared without case;
        ' otherwise a FormatException naming the extension is thrown. The Using block disposes the
        ' logger after the save.
        Using dataLoggerObj As INTERFACEs.IPointStreamDataLogger = Me.CreateDataLogger
            If dataLoggerObj Is Nothing Then Throw New ExNullParamException("dataLoggerObj")
            If targetFullFilename.ToLower.EndsWith(dataLoggerObj.FileExtention.ToLower) Then
                'I want to save to a datalogger file

                Return Me.SaveToFile(targetFullFilename, dataLoggerObj)

            Else
                Throw New FormatException(String.Format("{0}: {1}", New FormatException().Message, IO.Path.GetExtension(targetFullFilename)))
            End If
        End Using

    End Function

    Protected Overridable Function SaveToFile(ByVal targetFullFilename As String, ByRef streamReader As DALDATOR.Core.INTERFACEs.IPointStreamReader) As Boolean
        Dim success As Boolean
        Dim fileHistorySource As Enums.OsiHistorySource
        ' The file is copied only when the viewer shows no online data, the current file exists,
        ' and both current and target names end in the reader's extension; every other case writes
        ' the RAM data.
        If Me.OnlineData Is Nothing AndAlso IO.File.Exists(Me.FullFilename) AndAlso Me.FullFilename.ToLower.EndsWith(streamReader.FileExtention.ToLower) AndAlso targetFullFilename.ToLower.EndsWith(streamReader.FileExtention.ToLower) Then
            success = Me.saveFileToFile(Me.FullFilename, targetFullFilename, streamReader)
            fileHistorySource = Enums.OsiHistorySource.File
        Else
            success = Me.SaveRamToFile(targetFullFilename)
            fileHistorySource = Enums.OsiHistorySource.Ram
        End If

        ' After a successful save, online data asks a host through _ViewerRequired to show the
        ' target, while an offline viewer reloads the saved file itself. The save has already
        ' released the thread marker, so LoadFileAsync is not refused.
        If success Then
            If Me.OnlineData IsNot Nothing Then
                Me.OnViewerRequired(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineFileEventArgs(Me, targetFullFilename))
            Else
                Me.LoadFileAsync(targetFullFilename)
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' Copies the visible X range of the source file into the target through the reader's
    ''' IPointStreamWriter. The begin signal raises the save and load begin events. Setup errors
    ''' thrown after it still reach the Finally, which closes the reader, removes any temporary copy
    ''' and raises the end events with the outcome.
    ''' </summary>
    Protected Overridable Function saveFileToFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByRef streamReader As DALDATOR.Core.INTERFACEs.IPointStreamReader) As Boolean
        If Not IO.File.Exists(sourceFullFilename) Then Throw New IO.FileNotFoundException
        If FileLen(sourceFullFilename) = 0 Then Throw New ExFileEmptyException(String.Format("Source file '{0}' is empty", sourceFullFilename))

        Dim tempSourceFullFilename As String = Nothing
        Dim succeed As Boolean = False

        Try
            '!raise events
            setSaveBeginSignal(targetFullFilename, True)

            '!ensures that reader is of type of IPointStreamReader
            If TypeOf streamReader Is INTERFACEs.IPointStreamReader Then
                streamReader = streamReader
            Else
                streamReader = Me.CreateReader(targetFullFilename)
                OnStreamReaderCreated(New EventArgs.PointStreamViewerOfflineEventArgs(Me))
            End If

            If streamReader Is Nothing Then Throw New Exception("No stream reader found.", New ExFileExtentionException)

            '!raise events
            OnStreamReaderCreated(New EventArgs.PointStreamViewerOfflineEventArgs(Me))

            ' The neighbour points at both ends of the visible range give 0-based indices; the
            ' writer takes 1-based numbers, so indices 0 to 99 become samples 1 to 100.
            Dim startPointIndex As Integer = Me.GetRangeXminNeighborPointIndex()
            Dim endPointIndex As Integer = Me.GetRangeXmaxNeighborPointIndex()

            If startPointIndex < 0 Then Throw New ArgumentOutOfRangeException("startPointIndex")
            If endPointIndex < 0 Then Throw New ArgumentOutOfRangeException("endPointIndex")
            If Not TypeOf streamReader Is INTERFACEs.IPointStreamWriter Then Throw New NotSupportedException
            ' Source and target are compared without case. When they are the same file, the source
            ' is first copied to a temporary file, so deleting the target does not destroy the
            ' data being read.
            If Not String.IsNullOrEmpty(sourceFullFilename) AndAlso Not String.IsNullOrEmpty(targetFullFilename) AndAlso targetFullFilename.ToLower = sourceFullFilename.ToLower Then
                tempSourceFullFilename = FileEx.CopyToTempFile(sourceFullFilename)
                If IO.File.Exists(targetFullFilename) Then IO.File.Delete(targetFullFilename)
                DirectCast(streamReader, INTERFACEs.IPointStreamWriter).SaveStreamAsFile(tempSourceFullFilename, targetFullFilename, startPointIndex + 1, endPointIndex + 1, Me.ProgressData)
            Else
                ' An existing target is deleted before writing, so the writer starts from no file
                ' at all.
                If IO.File.Exists(targetFullFilename) Then IO.File.Delete(targetFullFilename)
                DirectCast(streamReader, INTERFACEs.IPointStreamWriter).SaveStreamAsFile(sourceFullFilename, targetFullFilename, startPointIndex + 1, endPointIndex + 1, Me.ProgressData)
            End If
            succeed = True


        Finally
            Me.closeReader(streamReader)

            Try
                ' A failed clean-up of the temporary copy is ignored; with no copy made, the name
                ' is Nothing and FileExists is False.
                If My.Computer.FileSystem.FileExists(tempSourceFullFilename) Then My.Computer.FileSystem.DeleteFile(tempSourceFullFilename)
            Catch ex As Exception
                'do nothing
            End Try

            '!raise events
            setSaveEndSignal(targetFullFilename, succeed, True)
        End Try

        Return succeed
    End Function

    Protected Overridable Sub setSaveBeginSignal(ByVal targetFullFilename As String, ByVal raisOnLoadEvent As Boolean)
        ' Opening the target for append and closing it at once creates the file if it is missing,
        ' and fails early on an unwritable path before any busy state is set.
        Using sw As New System.IO.StreamWriter(targetFullFilename, True)

        End Using

        ' These refusals throw before the thread is claimed. The caller's Finally then calls
        ' setSaveEndSignal, which returns at once because this thread holds no marker, so a
        ' running save or load is left undisturbed.
        If Me.IsSaving Then Throw New Exception("saving running")
        If Me.IsLoading Then Throw New Exception("loading running")

        ' The save claims the load marker as well, so IsLoading is true for the save's duration
        ' and LoadFileAsync is refused meanwhile.
        Me._loadFileThread = System.Threading.Thread.CurrentThread
        Me._isSaving = True
        Me._savingFullFilename = targetFullFilename

        If Me.OnSaveBegin(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveBeginEventArgs(Me, targetFullFilename)) Then
            Throw New ExCancelException
        End If
        ' Only file-to-file saves pass True and also raise _LoadBegin, matching the _LoadEnd that
        ' setSaveEndSignal raises for them.
        If raisOnLoadEvent AndAlso Me.OnLoadBegin(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineCancelEventArgs(Me)) Then
            Throw New ExCancelException
        End If
    End Sub

    Protected Overridable Sub setSaveEndSignal(ByVal targetFullFilename As String, ByVal succeed As Boolean, ByVal raisOnLoadEvent As Boolean)
        ' Only the thread that began the save ends it.
        If Me._loadFileThread IsNot System.Threading.Thread.CurrentThread Then Exit Sub
        ' State is cleared before the events, so their handlers, and the reload in SaveToFile, see
        ' the viewer idle. _LoadEnd comes before _SaveEnd.
        Me._loadFileThread = Nothing
        Me._isSaving = False
        Me._savingFullFilename = Nothing

        If raisOnLoadEvent Then Me.OnLoadEnd(New EventArgs.PointStreamViewerOfflineEventArgs(Me))
        Me.OnSaveEnd(New DALDATOR.Core.EventArgs.PointStreamViewerOfflineSaveEndEventArgs(Me, targetFullFilename, succeed))
    End Sub

    Public ReadOnly Property IsSaving As Boolean Implements INTERFACEs.IPointStreamViewerOffline.IsSaving
        Get
            Return Me._isSaving
        End Get
    End Property

    Public ReadOnly Property SavingFullFilename As String Implements INTERFACEs.IPointStreamViewerOffline.SavingFullFilename
        Get
            Return Me._savingFullFilename
        End Get
    End Property

    Public ReadOnly Property SaveSupported() As Boolean Implements INTERFACEs.IPointStreamViewerOffline.SaveSupported
        Get
            ' The same test as ReaderSaveSupported: the current reader must also implement
            ' IPointStreamWriter.
            Return TypeOf Me._reader Is INTERFACEs.IPointStreamWriter
        End Get
    End Property

    ''' <summary>
    ''' Marks the control as loading before the base class starts the asynchronous save. The save
    ''' takes the mark over when it starts.
    ''' </summary>
    Public Overrides Sub SaveRamToFileAsync(ByVal fullFilename As String)
        Me._loadFileRequired = True
        Me._saveRamToFileAsyncRequired = True
        MyBase.SaveRamToFileAsync(fullFilename)
    End Sub

    Public Overrides Function SaveRamToFile(ByVal fullFilename As String) As Boolean
        Dim succeed As Boolean = False
        ' The queued save's own mark neither refuses it nor stays set after it.
        If Me._saveRamToFileAsyncRequired Then
            Me._saveRamToFileAsyncRequired = False
            Me._loadFileRequired = False
        End If
        Try

            '!raise events
            setSaveBeginSignal(fullFilename, False)

            ' succeed becomes True only when the base write returns without throwing.
            MyBase.SaveRamToFile(fullFilename)

            succeed = True
        Finally
            '!raise events
            setSaveEndSignal(fullFilename, succeed, False)
        End Try
        Return succeed
    End Function

    Public Event _ViewerRequired(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineFileEventArgs) Implements INTERFACEs.IPointStreamViewerOffline._ViewerRequired
    Protected Overridable Sub OnViewerRequired(ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerOfflineFileEventArgs)
        ' Lets a host open a viewer for a file saved from online data, since this viewer keeps
        ' showing the online data.
        RaiseEvent _ViewerRequired(Me, e)
    End Sub

    ''' <summary>
    ''' Handles both Paint and MouseMove, and does nothing while loading or saving, while a zoom net
    ''' is drawn or while the right button is held. With cursors shown, paint events draw symbols
    ''' and neighbour points, and mouse moves repaint.
    ''' </summary>
    Private Sub _SelectedPointStreamTrendViewerControl_Paint(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Paint, MyBase.MouseMove
        Dim viewerOffline As INTERFACEs.IPointStreamViewerOffline = Me
        If viewerOffline Is Nothing Then Exit Sub
        If viewerOffline.IsLoading Then Exit Sub
        If viewerOffline.ZoomNetRunning Then Exit Sub
        If MouseButtons = Global.System.Windows.Forms.MouseButtons.Right Then Exit Sub

        If viewerOffline IsNot Nothing AndAlso viewerOffline.ShowCursors Then
            If TypeOf e Is PaintEventArgs Then

                ' Symbols are drawn only for clip copies; Paint_Symbols checks the same again.
                If viewerOffline.CopyingClip Then Me.Paint_Symbols(e)

                Dim selChan As INTERFACEs.IOsiChannel = viewerOffline.SelectedChannel
                If selChan Is Nothing Then Exit Sub

                If selChan Is Nothing Then
                    Me.DrawMouseNeighborPoint(False)
                    Me.DrawMouseNeighborPoint(True)
                Else
                    ' Unique 0 maps to the False group and -1 to the True group. A focused
                    ' selection draws only its own group; otherwise both groups are drawn with the
                    ' selected channel's group last, so it lies on top. Any other Unique value
                    ' draws nothing.
                    Select Case selChan.Unique
                        Case 0
                            If viewerOffline.SelectedChannelFocused Then
                                Me.DrawMouseNeighborPoint(False)
                            Else
                                Me.DrawMouseNeighborPoint(True)
                                Me.DrawMouseNeighborPoint(False)
                            End If
                        Case -1
                            If viewerOffline.SelectedChannelFocused Then
                                Me.DrawMouseNeighborPoint(True)
                            Else
                                Me.DrawMouseNeighborPoint(False)
                                Me.DrawMouseNeighborPoint(True)
                            End If
                        Case Else
                    End Select
                End If

                selChan = Nothing
            ElseIf TypeOf e Is MouseEventArgs Then
                ' Only the active window repaints on mouse move, so background windows do not
                ' redraw their cursors.
                If Me.TopLevelControl IsNot Nothing AndAlso Me.TopLevelControl.Handle <> GetActiveWindow() Then Exit Sub
                viewerOffline.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Win32 call giving the active window attached to the calling thread's message queue, compared
    ''' with the top-level form's handle.
    ''' </summary>
    Private Declare Function GetActiveWindow Lib "user32" () As IntPtr

    Protected Overridable Sub DrawMouseNeighborPoint(ByVal unique As Boolean)
        Dim viewerOffline As INTERFACEs.IPointStreamViewerOffline = Me
        ' Drawn when the control has no top-level form, when that form is the active window, or
        ' during a clip copy.
        If Me.TopLevelControl Is Nothing OrElse Me.TopLevelControl.Handle = GetActiveWindow() OrElse viewerOffline.CopyingClip Then
            ' A comment viewer in comment mode shows no cursor points.
            If TypeOf viewerOffline Is DaldatorPointStreamTrendViewerComment AndAlso DirectCast(viewerOffline, DaldatorPointStreamTrendViewerComment).IsCommentMode Then Exit Sub
            If viewerOffline.SelectedChannel(unique) Is Nothing Then Exit Sub

            Dim ptsize As Byte = 20
            Dim penColor As Color = Color.Transparent

            ' When the group shares one scaling, every visible channel of the group shows its
            ' neighbour point; otherwise only the selected channel does, if it is visible.
            If viewerOffline.SameScalingSelected(unique) Then
                For Each osiChannel As INTERFACEs.IOsiChannel In viewerOffline.OsiChannels(unique)
                    If DirectCast(osiChannel, Control).Visible Then
                        osiChannel.DrawMouseNeighborPoint(Me.DoubleFormat, viewerOffline.CopyingClip)
                    End If
                Next osiChannel
            ElseIf DirectCast(viewerOffline.SelectedChannel(unique), Control).Visible Then
                viewerOffline.SelectedChannel(unique).DrawMouseNeighborPoint(Me.DoubleFormat, viewerOffline.CopyingClip)
            End If
        End If
    End Sub

#Region "Symbols"

    ''' <summary>
    ''' Channel symbols indexed by channel position, 31 in all, shared by every viewer; channels
    ''' beyond the last entry get no symbol.
    ''' </summary>
    Private Shared _sharedSymbolArray As Bitmap() = New Bitmap() {My.Resources.ch1_11, My.Resources.ch2_11, My.Resources.ch3, My.Resources.ch4, _
                                                                 My.Resources.ch5, My.Resources.ch6, My.Resources.ch7, My.Resources.ch8, My.Resources.ch9, My.Resources.ch10, _
                                                                 My.Resources.ch11, My.Resources.ch12, My.Resources.ch13, My.Resources.ch14, My.Resources.ch15, My.Resources.ch16, _
                                                                 My.Resources.ch17, My.Resources.ch18, My.Resources.ch19, My.Resources.ch20, My.Resources.ch21, My.Resources.ch22, _
                                                                 My.Resources.ch23, My.Resources.ch24, My.Resources.ch25, My.Resources.ch26, My.Resources.ch27, My.Resources.ch28, _
                                                                 My.Resources.ch29, My.Resources.ch30, My.Resources.ch31}

    ''' <summary>
    ''' Gate for Paint_Symbols: symbols are drawn into clip copies only while it is True.
    ''' </summary>
    Friend _addSymbolCell As Boolean


    Private Sub dispose_Symbols()
    End Sub

    Public Overridable ReadOnly Property SymbolArray() As Bitmap() Implements INTERFACEs.IPointStreamViewerOffline.SymbolArray
        Get
            Return _sharedSymbolArray
        End Get
    End Property

    Protected Overridable Sub Paint_Symbols(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim viewerOffline As INTERFACEs.IPointStreamViewerOffline = Me

        If Not viewerOffline.CopyingClip Then Exit Sub
        If Not Me._addSymbolCell Then Exit Sub

        ' Works on the common channel collection, and positions beyond SymbolArray are skipped.
        Dim osiChannelCollection As INTERFACEs.IOsiChannelCollection = viewerOffline.OsiChannels(Enums.UniqueState.Common)
        For osiChannelNr As Integer = 0 To (osiChannelCollection.Count - 1)
            If osiChannelNr < Me.SymbolArray.Length Then
                Dim osiChannel As INTERFACEs.IOsiChannel = osiChannelCollection(osiChannelNr)
                If DirectCast(osiChannel, Control).Visible Then
                    Dim bitMapSymbol As Bitmap = Me.SymbolArray(osiChannelNr)

                    ' A symbol is placed every tenth of the points, and the Integer conversion
                    ' rounds to even. 250 points give a step of 25 and 10 symbols; 15 points give
                    ' 1.5, rounded to 2. 5 points give 0.5, rounded to 0 and raised to 1, so every
                    ' point. With no points the loop never runs.
                    Dim pointTenth As Integer = osiChannel.PointCount * 0.1
                    If pointTenth = 0 Then pointTenth = 1
                    For pntNr As Integer = 0 To osiChannel.PointCount - 1 Step pointTenth
                        Dim pntX As Integer = osiChannel.Point(pntNr).X
                        Dim pntY As Single = osiChannel.Point(pntNr).Y

                        '!Transform logical coordinates in carsys coordinates
                        pntX = CType(osiChannel, INTERFACEs.ICarSystem).GetPositionX(pntX)
                        ' Point coordinates are logical values; the channel's coordinate system
                        ' turns them into pixels before the symbol is placed.
                        pntY = CType(osiChannel, INTERFACEs.ICarSystem).GetPositionY(pntY)

                        Dim bounds As Rectangle
                        Select Case osiChannelNr
                            Case 0
                                ' The first channel gets no symbols; its loop ends at the first
                                ' point.
                                Exit For
                            Case 1
                                ' The second channel's symbol is centred on the point.
                                bounds = New Rectangle(pntX - bitMapSymbol.Width / 2, pntY - bitMapSymbol.Height / 2, bitMapSymbol.Width, bitMapSymbol.Height)
                            Case Else
                                ' Later channels sit above the point with a quarter-height gap: a
                                ' 12×12 symbol at (100, 50) spans x 94 and y 35, with its bottom
                                ' edge 3 px above the point.
                                bounds = New Rectangle(pntX - bitMapSymbol.Width / 2, pntY - bitMapSymbol.Height - 0.25 * bitMapSymbol.Height, bitMapSymbol.Width, bitMapSymbol.Height)
                        End Select


                        e.Graphics.DrawImage(bitMapSymbol, bounds)

                    Next pntNr
                End If
            End If
        Next osiChannelNr
    End Sub


#End Region 'Symbols

#Region "Reader"


    Protected Overridable Function CreateReader(ByVal fullFilename As String) As INTERFACEs.IPointStreamReader Implements INTERFACEs.IPointStreamViewerOffline.CreateReader
        ' An empty name yields no reader, and LoadFile turns that into its "No stream reader
        ' found" error.
        If String.IsNullOrEmpty(fullFilename) Then Return Nothing

        Dim fileExtentionList As New List(Of String)
        For Each aReader As DALDATOR.Core.INTERFACEs.IPointStreamReader In Me.ReaderCollection
            If Not String.IsNullOrEmpty(aReader.FileExtention) Then
                fileExtentionList.Add(aReader.FileExtention)
            End If
        Next aReader

        Dim fileExtentioLengthList As New List(Of Integer)
        For Each a_strFileExt As String In fileExtentionList
            fileExtentioLengthList.Add(a_strFileExt.Length)
        Next a_strFileExt

        ' The extension lengths are sorted ascending, so the loop below moves the shortest
        ' remaining extension into the cache on each round. Equal lengths keep their order in the
        ' collection.
        fileExtentioLengthList.Sort()

        Dim fileExtentionList_cache As New List(Of String)
        Do
            Dim i_leng As Integer = 0
            Dim i_pos As Integer = 0
            For Each length As Integer In fileExtentioLengthList
                For Each a_strFileExt As String In fileExtentionList
                    If a_strFileExt.Length = length Then
                        fileExtentionList_cache.Add(a_strFileExt)
                        fileExtentionList.RemoveAt(i_pos)
                        fileExtentioLengthList.RemoveAt(i_leng)
                        ' After each move the scan restarts; the first sorted length always has an
                        ' extension, so the loop ends once both lists are empty.
                        GoTo RepeatDo
                    End If
                    i_pos += 1
                Next
                i_leng += 1
            Next
            Exit Do
RepeatDo: Continue Do
        Loop

        ' The cache is walked from the end, so longer extensions are tried first: a name ending in
        ' ".a.txt" goes to the ".a.txt" reader rather than the ".txt" one. If readers share an
        ' extension, the first one registered wins.
        For i As Integer = fileExtentionList_cache.Count - 1 To 0 Step -1
            For Each aReader As DALDATOR.Core.INTERFACEs.IPointStreamReader In Me.ReaderCollection
                If aReader.FileExtention.ToLower = fileExtentionList_cache(i).ToLower AndAlso fullFilename.ToLower.EndsWith(fileExtentionList_cache(i).ToLower) Then

                    ' A new instance of the matching reader's type is made, so each load gets its
                    ' own reader; the type needs a public parameterless constructor.
                    Return DirectCast(Activator.CreateInstance(DirectCast(aReader, Object).GetType), INTERFACEs.IPointStreamReader)

                End If
            Next aReader
        Next i

        Return Nothing
    End Function

    Public Sub AddReader(ByVal value As INTERFACEs.IPointStreamReader) Implements INTERFACEs.IPointStreamViewerOffline.AddReader
        ' The collection is shared, so an added reader serves every viewer from then on.
        Me.ReaderCollection.Add(value)
    End Sub
    Public ReadOnly Property Readers() As PointStreamReaderCollection Implements INTERFACEs.IPointStreamViewerOffline.Readers
        Get
            Return Me.ReaderCollection
        End Get
    End Property

    Private Shared _sharedReaderCollection As PointStreamReaderCollection
    Public Shared ReadOnly Property ReaderCollection() As PointStreamReaderCollection
        Get
            ' Built on first access with six readers, in an order that decides ties between
            ' readers with the same extension.
            If _sharedReaderCollection Is Nothing Then
                _sharedReaderCollection = New PointStreamReaderCollection
                _sharedReaderCollection.Add(New i12Reader)
                _sharedReaderCollection.Add(New DataLogger)
                _sharedReaderCollection.Add(New ISR6TiReader_RoiD_txt_Extended)
                _sharedReaderCollection.Add(New SchmiedeReader_schmiede_txt_Extended)
                _sharedReaderCollection.Add(New ISR6TiReader)
                _sharedReaderCollection.Add(New RoiDReader)
            End If
            Return _sharedReaderCollection
        End Get
    End Property

#End Region 'Reader

#End Region 'Properties
End Class
