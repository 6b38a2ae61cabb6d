' Replays a recorded point-stream file as if it were live data. Open picks a reader matching the
' file from the viewer's reader list and reads the header to build the offline and online data. It
' then raises _Begin and queues ProgressMethod on the thread pool. The worker replays the file in
' an endless loop, raising _Progress for every channel of every sample. It paces output by
' SamplingInterval and blocks while a pause event exists. Close and the worker coordinate through
' shared fields: _progressThread drives IsBusy, _progressing marks a running handler, and
' _closeRquired requests a stop. fireEndEvent disposes the data and raises _End.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.Threading
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Public Class PointStreamDemo
Implements IPointStreamDemo

  ''' <summary>
  ''' Created by each Open. The worker's Finally closes it and sets it to Nothing.
  ''' </summary>
  Friend WithEvents _reader As IPointStreamReader
  Friend _offlineData As OsiOfflineData
  Friend _onlineData As OsiOnlineData
  Friend _demoData As OsiDemoData
  Friend _progressThread As Thread
  Friend _sender As IPointStreamViewerOffline
  ''' <summary>
  ''' A non-Nothing value means a pause was requested. The worker waits on it before each sample.
  ''' </summary>
  Friend _autoResetEvent As AutoResetEvent
  ''' <summary>
  ''' True only while the worker is blocked in WaitOne.
  ''' </summary>
  Friend _paused As Boolean
  Private _IsDisposed As Boolean
  Private _closeRquired As Boolean
  ''' <summary>
  ''' True while _Progress handlers run on the worker thread. Close then only sets _closeRquired,
  ''' and the worker stops after the handler returns instead of being aborted inside it.
  ''' </summary>
  Private _progressing As Boolean

  Public Event _Begin(ByVal sender As Object, ByVal onlineData As OsiOnlineData) Implements IPointStreamDemo._Begin
  Public Event _End(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPointStreamDemo._End
  Public Event _Progress(ByVal sender As Object, ByVal e As PointStreamViewerDemoProgressEventArgs) Implements IPointStreamDemo._Progress

#Region "Constructor"
  Public Sub New()
  End Sub
#End Region

#Region "Dispose"
  Public ReadOnly Property IsDisposed As Boolean Implements IPointStreamDemo.IsDisposed
    Get
      Return _IsDisposed
    End Get
  End Property
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not _IsDisposed Then
        If disposing Then
          Close()
        End If
      End If
      _IsDisposed = True
    End Sub
  Public Sub Dispose() Implements IPointStreamDemo.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Open/Close"
    ''' <summary>
    ''' This instance takes ownership of demoData; on failure it is disposed along with any data
    ''' built. The exception then propagates, so neither _Begin nor the worker start. The header is
    ''' read once here only to build the data, which is why the reader is closed again.
    ''' </summary>
    Public Overridable Sub Open(ByVal sender As IPointStreamViewerOffline, ByVal demoData As OsiDemoData) Implements IPointStreamDemo.Open
    Dim success As Boolean = False
    _closeRquired = False
    _demoData = demoData
    _sender = sender

    Try
      _reader = CreateReader(_sender, _demoData.DemoFullFilename)

      _reader.OpenStreamReader(_sender, _demoData.DemoFullFilename)
      _offlineData = createOfflineData()
      _onlineData = createOnlineData()
      _reader.CloseStreamReader()

      demoData.SetOnlineData(_onlineData)
      success = True
    Finally
      If Not success Then
        If _reader IsNot Nothing Then _reader.CloseStreamReader()
        If _demoData IsNot Nothing Then
          DirectCast(_demoData, OsiOpenData).Dispose()
          _demoData = Nothing
        End If
        If _offlineData IsNot Nothing Then
          DirectCast(_offlineData, OsiOpenData).Dispose()
          _offlineData = Nothing
        End If
        If _onlineData IsNot Nothing Then
          DirectCast(_onlineData, OsiOpenData).Dispose()
          _onlineData = Nothing
        End If
        _sender = Nothing
      End If
    End Try
    RaiseEvent _Begin(Me, _onlineData)
    ' _Begin is raised on the caller's thread before the worker is queued.
    ThreadPool.QueueUserWorkItem(Sub() ProgressMethod())
  End Sub
  ''' <summary>
  ''' success is set when a close is requested from inside a _Progress handler or before playback
  ''' started, or after an error. Those paths raise _End from this thread.
  ''' </summary>
  Friend Sub ProgressMethod()
    Dim success As Boolean = False
      Dim time1 As DateTime
    Dim value1 As Single
      Dim time0 As DateTime
    Dim diff As Double

    Try
      _progressThread = Thread.CurrentThread

        ' A Close that runs before the worker records its thread finds IsBusy False and only sets
        ' _closeRquired. That flag is checked here after the pause.
        Thread.Sleep(300)
      If _closeRquired Then
        success = True
        Exit Sub
      End If

      ' Each pass reopens the reader and rebuilds both data objects, so playback restarts at the
      ' first sample. The loop ends only through the close flag, an error or a thread abort.
      Do
        diff = 0
        _reader.CloseStreamReader()

        _reader.OpenStreamReader(_sender, _demoData.DemoFullFilename)
        _offlineData = createOfflineData()
        _onlineData = createOnlineData()
        For sampleNumber As Integer = 1 To _offlineData.SampleCount
          ' The event is copied to a local first. If SetPaused(False) clears the field, the worker
          ' still waits on the event that was just signalled and resumes.
          Dim pauseEvent As AutoResetEvent = _autoResetEvent
          If pauseEvent IsNot Nothing Then
            _paused = True
            pauseEvent.WaitOne()
            _paused = False
          End If
          For channelNumber As Integer = 1 To DirectCast(_offlineData, OsiOpenData).ChannelCount

            _reader.ReadStreamSample(_sender, channelNumber, sampleNumber, time1, value1, Nothing)

            _progressing = True
            RaiseEvent _Progress(Me, New PointStreamViewerDemoProgressEventArgs(channelNumber, sampleNumber, time1, value1))
            _progressing = False
            If _closeRquired Then
              success = True
              Exit Sub
            End If
            ' With -1, playback follows the recorded timestamps: a 250 ms gap between consecutive
            ' reads makes the worker wait about 250 ms. Channels with equal timestamps give a gap
            ' of 0 and no wait. Values of 1 or more wait that many milliseconds after each channel
            ' value; 0 and other negatives do not wait at all.
            Select Case DemoData.SamplingInterval
              Case -1
                ' time0 is not reset between passes. After a wrap, the first gap is negative, so
                ' no wait happens.
                If time0.Ticks = 0 Then
                  diff = 0
                Else
                  diff = (time1 - time0).TotalMilliseconds
                End If
                If diff >= 1 Then
                  Dim time As DateTime = DateTime.Now
                  time = time.AddMilliseconds(diff)
                  While time > DateTime.Now
                    _progressing = True
                    ' During the wait, time-only progress events are raised about every
                    ' millisecond. Each one is followed by a close check, so Close takes effect
                    ' quickly.
                    RaiseEvent _Progress(Me, New PointStreamViewerDemoProgressEventArgs(channelNumber, sampleNumber, time1))
                    _progressing = False
                    If _closeRquired Then
                      success = True
                      Exit Sub
                    End If
                    Basics.Sleep(1, DemoData.SleepMode)
                  End While
                End If
                time0 = time1
              Case Is >= 1
                Basics.Sleep(DemoData.SamplingInterval, DemoData.SleepMode)
              Case Else
            End Select
          Next channelNumber
        Next sampleNumber
      Loop
    Catch e As Exception
      ' An abort comes from abortThreadSync, and Close raises _End itself on that path. success
      ' stays False so _End is not raised twice.
      If TypeOf e Is ThreadAbortException Then
        Exit Sub
      Else
        ' Any other error stops playback and raises _End, releasing the data.
        Basics.HandleException(Me, e)
        success = True
        Exit Sub
      End If
    Finally
      _paused = False
      If _reader IsNot Nothing Then
        _reader.CloseStreamReader()
        _reader = Nothing
      End If

      ' Clearing this makes IsBusy False, which ends the wait in abortThreadSync.
      _progressThread = Nothing
      If success Then fireEndEvent()
    End Try
  End Sub
  ''' <summary>
  ''' When playback has not started yet, only flags the close; the worker then stops as it starts and raises _End.
  ''' </summary>
  Public Overridable Sub Close() Implements IPointStreamDemo.Close
    ' If a handler is running, only the flag is set. Otherwise any pause is cleared, the worker is
    ' aborted and waited for, and _End is raised on the caller's thread.
    If IsBusy Then
      If _progressing Then
        _closeRquired = True
      Else
        SetPaused(False)
        abortThreadSync()
        fireEndEvent()
      End If
    Else
      _closeRquired = True
    End If
  End Sub
  ''' <summary>
  ''' Busy-waits up to 1000 ms for the worker's Finally to clear _progressThread. It returns at the
  ''' timeout even if the worker is still busy.
  ''' </summary>
  Private Sub abortThreadSync()
    Dim progressThread As Thread = _progressThread
    If progressThread IsNot Nothing Then progressThread.Abort()
    Dim timeout As DateTime = DateTime.Now.AddMilliseconds(1000)
    Do While IsBusy AndAlso DateTime.Now < timeout
    Loop
  End Sub
  ''' <summary>
  ''' The data is disposed and cleared before _End, so handlers already see OnlineData, OfflineData
  ''' and DemoData as Nothing.
  ''' </summary>
  Private Sub fireEndEvent()
    _sender = Nothing
    _closeRquired = False
    _progressing = False
    If _onlineData IsNot Nothing Then DirectCast(_onlineData, OsiOpenData).Dispose()
    _onlineData = Nothing
    If _offlineData IsNot Nothing Then DirectCast(_offlineData, OsiOpenData).Dispose()
    _offlineData = Nothing
    If _demoData IsNot Nothing Then DirectCast(_demoData, OsiOpenData).Dispose()
    _demoData = Nothing
    RaiseEvent _End(Me, System.EventArgs.Empty)
  End Sub
#End Region

#Region "Properties"
  Public ReadOnly Property IsBusy() As Boolean Implements IPointStreamDemo.IsBusy
    Get
      Return _progressThread IsNot Nothing
    End Get
  End Property
  Public ReadOnly Property OnlineData() As OsiOnlineData Implements IPointStreamDemo.OnlineData
    Get
      Return _onlineData
    End Get
  End Property
  Public ReadOnly Property OfflineData() As OsiOfflineData Implements IPointStreamDemo.OfflineData
    Get
      Return _offlineData
    End Get
  End Property
  Public ReadOnly Property DemoFullFilename() As String Implements IPointStreamDemo.DemoFullFilename
    Get
      Return If(_demoData Is Nothing, Nothing, _demoData.DemoFullFilename)
    End Get
  End Property
  Public ReadOnly Property DemoData() As OsiDemoData Implements IPointStreamDemo.DemoData
    Get
      Return _demoData
    End Get
  End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' A Nothing or empty file name throws ExNullParamException, and a file no registered reader
    ''' accepts throws. The registered reader only selects the type; a new instance of that type is
    ''' returned, created through its parameterless constructor.
    ''' </summary>
    Protected Overridable Function CreateReader(ByVal viewer As IPointStreamViewerOffline,
                                                ByVal demoFullFilename As String) As IPointStreamReader
        If String.IsNullOrEmpty(demoFullFilename) Then
            Throw New ExNullParamException("demoFullFilename")
        Else
      CreateReader = viewer.Readers.Reader(demoFullFilename)
      If CreateReader Is Nothing Then
        Throw New Exception("no point stream reader found")
      End If
            Return Activator.CreateInstance(CreateReader.GetType)
        End If
    End Function
    ''' <summary>
    ''' Must run after createOfflineData, because it changes the Y ranges of _offlineData before the
    ''' online data is built.
    ''' </summary>
    Private Function createOnlineData() As OsiOnlineData
      For n1 As Integer = 1 To DirectCast(_offlineData, OsiOpenData).ChannelCount
        With (DirectCast(_offlineData, OsiOpenData).RangeYarray(n1 - 1))
          ' Widens each channel's Y range by a tenth of Diff on each side. With Diff 100, Max 100
          ' becomes 110. Diff is read once before either bound changes.
          Dim widen As Double = .Diff * 0.1
          .Max += widen
          .Min -= widen
        End With
      Next n1
      Return New OsiOnlineData(Me)
    End Function
    ''' <summary>
    ''' Needs an open reader. The header's ByRef outputs are combined with the display settings held
    ''' in _demoData.
    ''' </summary>
    Private Function createOfflineData() As OsiOfflineData
      Dim sampleCount As Integer = 0
      Dim channelCount As Integer = 0
      Dim timeFirstPoint As DateTime = Nothing
      Dim timeLastPoint As DateTime = Nothing
      Dim rangeYarray() As RangeF = Nothing
      Dim channelNameArray() As String = Nothing
      Dim channelDescriptionArray() As String = Nothing
      Dim channelColourArray() As Pen = Nothing, states() As UniqueState = Nothing
      Dim flagData()() As OsiFlagData = Nothing
      Dim txtArray() As String = Nothing

      _reader.ReadStreamHeader(_sender, sampleCount, channelCount, timeFirstPoint, timeLastPoint, rangeYarray, channelNameArray, channelDescriptionArray, channelColourArray, states, flagData, txtArray)

      Return New OsiOfflineData(_demoData.DemoFullFilename,
                                sampleCount, channelCount, timeFirstPoint, timeLastPoint,
                                rangeYarray, channelNameArray, channelDescriptionArray, channelColourArray, states,
                                DirectCast(_demoData, OsiOpenData).PointMarked, DirectCast(_demoData, OsiOpenData).PointTotalClipVisible,
                                DirectCast(_demoData, OsiOpenData).TabpageSettings, flagData, DirectCast(_demoData, OsiOpenData).RangeXgridCount, "{time}/{date}/{sw}", 1000)
    End Function
#End Region

#Region "Pause"
    Public ReadOnly Property PauseRequired() As Boolean
      Get
        Return _autoResetEvent IsNot Nothing
      End Get
    End Property
    Public Property Paused() As Boolean Implements IPointStreamDemo.Paused
      Get
        Return PauseRequired AndAlso _paused
      End Get
      Set(ByVal value As Boolean)
        SetPaused(value)
      End Set
    End Property
    ''' <summary>
    ''' The first Case matches when value already equals the current state, so repeated calls do
    ''' nothing. True creates an unsignalled event, and the worker blocks before its next sample.
    ''' False signals the event and drops it, so the worker wakes once and continues unpaused.
    ''' </summary>
    Public Sub SetPaused(ByVal value As Boolean)
      Select Case value
        Case PauseRequired
        Case True
          _autoResetEvent = New AutoResetEvent(False)
        Case False
          _autoResetEvent.Set()
          _autoResetEvent = Nothing
      End Select
    End Sub
#End Region

End Class
