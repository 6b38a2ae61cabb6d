Option Explicit On

Imports System.Drawing
Imports DALDATOR.Core.INTERFACEs
Imports System.Threading
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

''' <summary>
''' Replays a recorded file in an endless loop on a thread-pool thread, raising one progress
''' event per channel sample. It owns the OsiDemoData passed to Open and disposes it, with the
''' online and offline data, when the demo ends or Open fails.
''' </summary>
Public Class PointStreamDemo
    Implements IPointStreamDemo

#Region "Declarations"

    Friend WithEvents _reader As IPointStreamReader

    Friend _offlineData As OsiOfflineData
    Friend _onlineData As OsiOnlineData
    Friend _demoData As OsiDemoData

    ''' <summary>
    ''' Set by the playback thread itself. IsBusy reports whether it is non-Nothing, and it goes
    ''' back to Nothing only in that thread's Finally.
    ''' </summary>
    Friend _progressThread As Thread

    Friend _sender As IPointStreamViewerOffline
    Friend _autoResetEvent As AutoResetEvent
    ''' <summary>
    ''' True only while the playback thread is blocked in WaitOne, so Paused can lag a pause
    ''' request by up to one sample row.
    ''' </summary>
    Friend _paused As Boolean
#End Region

#Region "Constructor"

#End Region

    Private _IsDisposed As Boolean
    ''' <summary>
    ''' Set by Close while a progress event runs. The playback thread checks it after each
    ''' channel sample and then ends with the End event.
    ''' </summary>
    Private _closeRquired As Boolean
    Private _progressing As Boolean
    Private _startPending As Integer

    ''' <summary>
    ''' sets true if this instance got disposed
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean Implements IPointStreamDemo.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property
    ''' <summary>
    ''' called by Finalize or Idisposable.Dispose
    ''' </summary>
    ''' <param name="disposing">true from Dispose() / false from Finalize</param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Repeated calls do nothing. With disposing False nothing is closed and the instance
        ' is not marked disposed.
        If Not Me._IsDisposed Then
            If disposing Then
                Me.Close()
                ' something got disposed
                Me._IsDisposed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' does release resources and sets the instance to be disposed from IDisposable
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "Open"

    Public Overridable Sub Open(ByVal sender As IPointStreamViewerOffline, ByVal demoData As OsiDemoData) Implements IPointStreamDemo.Open
        Dim success As Boolean = False

        Me._demoData = demoData
        Me._sender = sender

        Try
            Me._reader = Me.CreateReader(Me._sender, Me._demoData.DemoFullFilename)

            Me._reader.OpenStreamReader(Me._sender, Me._demoData.DemoFullFilename)

            Me._offlineData = createOfflineData()
            Me._onlineData = createOnlineData()

            ' The reader is opened here only to read the header. Playback reopens it from the
            ' first sample on every loop pass.
            Me._reader.CloseStreamReader()

            demoData.SetOnlineData(Me._onlineData)
            success = True

        Finally
            ' There is no Catch, so the exception still propagates after this cleanup. _Begin
            ' is raised and playback queued only after a successful open.
            If Not success Then
                If Me._reader IsNot Nothing Then
                    Me._reader.CloseStreamReader()
                    Me._reader = Nothing
                End If
                If Me._demoData IsNot Nothing Then
                    Me._demoData.Dispose()
                    Me._demoData = Nothing
                End If
                If Me._offlineData IsNot Nothing Then
                    Me._offlineData.Dispose()
                    Me._offlineData = Nothing
                End If
                If Me._onlineData IsNot Nothing Then
                    Me._onlineData.Dispose()
                    Me._onlineData = Nothing
                End If
                Me._sender = Nothing
            End If
        End Try

        RaiseEvent _Begin(Me, Me._onlineData)

        ' The playback thread sets _progressThread only once it starts, so until then IsBusy
        ' is False and Close cancels the pending start instead.
        Me._startPending = 1
        ThreadPool.QueueUserWorkItem(AddressOf ProgressMethod)
    End Sub

    Public Event _Begin As IPointStreamDemo._BeginEventHandler Implements IPointStreamDemo._Begin
    Public Event _End As IPointStreamDemo._EndEventHandler Implements IPointStreamDemo._End
    Public Event _Progress As IPointStreamDemo._ProgressEventHandler Implements IPointStreamDemo._Progress

    Friend Sub ProgressMethod()
        Dim success As Boolean = False
        Dim previousTime As DateTime
        Dim thisTime As DateTime
        Dim p As Single
        Try
            ' to have progressing not ongoing if pointstreamviewer got disposed in between
            Me._progressThread = Thread.CurrentThread
            If Interlocked.Exchange(Me._startPending, 0) = 0 Then
                Return
            End If

            Thread.Sleep(300)

            Dim ongoingProgressTime As Double
            While True
                Dim lastTickCount As Integer = 0

                ' to baseline the previous time
                ongoingProgressTime = 0

                ' to close the demo
                Me._reader.CloseStreamReader()

                ' to open the demo
                Me._reader.OpenStreamReader(Me._sender, Me._demoData.DemoFullFilename)

                ' Every pass re-reads the header and replaces the data instances, so
                ' OnlineData and OfflineData can return different objects after each loop.
                Me._offlineData = Me.createOfflineData()
                Me._onlineData = Me.createOnlineData()

                ' first, for every total point
                For i As Integer = 1 To Me._offlineData.SampleCount
                    ' to wait if pausing
                    Dim pauseEvent As AutoResetEvent = Me._autoResetEvent
                    If pauseEvent IsNot Nothing Then
                        Me._paused = True
                        pauseEvent.WaitOne()

                        Me._paused = False
                    End If

                    ' second, for every total channel
                    For j As Integer = 1 To Me._offlineData.ChannelCount
                        ' to read the next sample for the specific channel
                        Me._reader.ReadStreamSample(Me._sender, j, i, thisTime, p, Nothing)

                        ' While a handler runs, Close only sets _closeRquired instead of
                        ' aborting this thread.
                        Me._progressing = True
                        RaiseEvent _Progress(Me, New PointStreamViewerDemoProgressEventArgs(j, i, thisTime, p))
                        Me._progressing = False

                        ' to check if a request to close exists
                        If Me._closeRquired Then
                            ' A close requested from a handler ends here after the current
                            ' channel sample, and the Finally then raises the End event.
                            success = True
                            ' leave the try and correct close the demo
                            Return
                        End If

                        ' third and most important, sleeping
                        ' for a certain time
                        If Me.DemoData.SamplingInterval = -1 Then
                            ' we take the time from the pointstreamviewer.pointstreamdemo

                            ' first, to get the latest time when the thread has been set to sleep
                            If previousTime.Ticks = 0 Then
                                ' Only the very first sample finds previousTime unset. It is
                                ' not reset between loop passes.
                                ongoingProgressTime = 0
                            Else
                                ' For example, samples at 12.000 s and 12.250 s give 250 ms.
                                ' The gap is measured between consecutive channel samples, so
                                ' channels that share a timestamp give 0 and do not wait. The
                                ' first sample of a new pass has a negative gap and does not
                                ' wait either.
                                ongoingProgressTime = (thisTime - previousTime).TotalMilliseconds
                            End If

                            ' thirdly and most important, sleeping
                            ' for a certain time
                            If ongoingProgressTime < 1 Then
                                ' to not wait but progress
                            Else
                                ' While waiting, progress events without a value are raised
                                ' about every millisecond, and _progressing is True during
                                ' them, so a Close from their handlers is deferred as well.
                                Dim neededTime As Date = Date.Now

                                neededTime = neededTime.AddMilliseconds(ongoingProgressTime)
                                While neededTime > Date.Now
                                    ' to note the progress:
                                    Me._progressing = True
                                    RaiseEvent _Progress(Me, New PointStreamViewerDemoProgressEventArgs(j, i, thisTime))
                                    Me._progressing = False
                                    If Me._closeRquired Then
                                        success = True
                                        Return
                                    End If

                                    ' to set relatively exact this thread to sleeping 
                                    Basics.Sleep(1, Me.DemoData.SleepMode)
                                End While
                            End If

                            ' In the other mode, any SamplingInterval other than -1 that is
                            ' below 1 skips sleeping. A positive value sleeps after every
                            ' channel sample, so a row of 4 channels at 10 takes about 40 ms.
                            previousTime = thisTime
                        Else
                            ' user defined sleep
                            If Me.DemoData.SamplingInterval < 1 Then
                                ' user defined sleeping diabled
                                ' so no sleeping at all
                            Else
                                ' user defined sleeping enabled
                                Basics.Sleep(Me.DemoData.SamplingInterval, Me.DemoData.SleepMode)
                            End If
                        End If
                    Next j
                Next i
            End While

        Catch ex As Exception
            ' ThreadAbortException is expected here when Close aborts this thread through
            ' abortThreadSync.
            If TypeOf ex Is Threading.ThreadAbortException Then
                ' to absolutely do nothing

                ' to completely reset the occured exception
                Basics.ResetException(ex)
            Else
                ' totally unexpected behaviour that must be logged
                Basics.HandleException(Me, ex)

                ' to end the demo and release its data
                success = True

                ' to reset the occured exception
                ' enough is enough
                Basics.ResetException(ex)
            End If

        Finally
            ' This runs for a graceful close, an abort and an error alike. A graceful close
            ' or an error raises End here, and the abort path raises it from Close.
            Me._paused = False

            ' to complete the demo
            If Me._reader IsNot Nothing Then
                Me._reader.CloseStreamReader()
                Me._reader = Nothing
            End If

            ' Clearing this makes IsBusy False, which abortThreadSync waits for.
            Me._progressThread = Nothing

            If success Then
                Me.fireEndEvent()
            End If
        End Try
    End Sub

#End Region

#Region "Close"

    ''' <summary>
    ''' Does nothing unless the playback thread is running or pending, and Dispose relies on that to make
    ''' repeated closes harmless.
    ''' </summary>
    Public Overridable Sub Close() Implements IPointStreamDemo.Close
        ' close the demo
        ' 1. signal all loading modules to abort their loading process

        ' 2. complete the loading
        ' 2.1 stop demoing
        ' 2.2 close the readers
        ' 2.3 sends the offline / online data instances to the sender

        ' to not allow multiple close requests
        If Not Me.IsBusy Then
            ' a pending start is cancelled, otherwise this demo has nothing to dispose,
            ' because this has been done already
            If Interlocked.Exchange(Me._startPending, 0) = 1 Then
                Me.fireEndEvent()
                Return
            End If
            ' The playback thread may have taken the pending start since the check above.
            If Not Me.IsBusy Then Return
        End If

        ' While a sample's progress event runs, the close is deferred to the check after that
        ' event instead of aborting the thread.
        If Me._progressing Then
            ' to abort 'gracefully'
            Me._closeRquired = True
        Else
            ' to turn of pausing, in case it is pausing
            Me.SetPaused(False)

            ' to kill the thread 
            Me.abortThreadSync()

            ' to complete the demo to signal all observing layers
            Me.fireEndEvent()
        End If

    End Sub


    Private Sub abortThreadSync()
        Dim timeOut As DateTime

        Dim progressThread As Thread = Me._progressThread
        If progressThread IsNot Nothing Then
            progressThread.Abort()
        End If
        ' Spins for at most 1000 ms until the thread's Finally clears _progressThread. After
        ' the timeout Close goes on regardless.
        timeOut = DateTime.Now.AddMilliseconds(1000)
        While Me.IsBusy AndAlso _
              DateTime.Now < timeOut
            ' to wait for abort completion
        End While
    End Sub

    ''' <summary>
    ''' Disposes the online, offline and demo data before raising _End, so End handlers see
    ''' OnlineData, OfflineData and DemoData as Nothing.
    ''' </summary>
    Private Sub fireEndEvent()
        Me._sender = Nothing

        Me._closeRquired = False
        Me._progressing = False
        Me._startPending = 0

        If Me._onlineData IsNot Nothing Then
            Me._onlineData.Dispose()
            Me._onlineData = Nothing
        End If
        If Me._offlineData IsNot Nothing Then
            Me._offlineData.Dispose()
            Me._offlineData = Nothing
        End If

        If Me._demoData IsNot Nothing Then
            Me._demoData.Dispose()
            Me._demoData = Nothing
        End If

        ' to inform all subscribed modules that this demo has been completed
        RaiseEvent _End(Me, System.EventArgs.Empty)

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property IsBusy() As Boolean Implements IPointStreamDemo.IsBusy
        Get
            Return Me._progressThread IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property OnlineData() As OsiOnlineData Implements IPointStreamDemo.OnlineData
        Get
            Return Me._onlineData
        End Get
    End Property

    Public ReadOnly Property OfflineData() As OsiOfflineData Implements IPointStreamDemo.OfflineData
        Get
            Return Me._offlineData
        End Get
    End Property

    Public ReadOnly Property DemoFullFilename() As String Implements IPointStreamDemo.DemoFullFilename
        Get
            If Me._demoData Is Nothing Then
                Return Nothing
            Else
                Return Me._demoData.DemoFullFilename
            End If
        End Get
    End Property

    Public ReadOnly Property DemoData() As OsiDemoData Implements IPointStreamDemo.DemoData
        Get
            Return Me._demoData
        End Get
    End Property

#End Region

#Region "Methods"

#Region "Readers"

    Protected Overridable Function CreateReader(ByVal viewer As IPointStreamViewerOffline, ByVal demoFullFilename As String) As IPointStreamReader
        Dim reader As IPointStreamReader

        If String.IsNullOrEmpty(demoFullFilename) Then
            ' exception handling
            Throw New ExNullParamException("demoFullFilename")
        End If
        reader = viewer.Readers.Reader(demoFullFilename)
        If reader Is Nothing Then
            Throw New Exception("no point stream reader found")
        End If
        ' A new instance of the matching reader type keeps the demo's open state apart from
        ' the viewer's registered reader. The type needs a public parameterless constructor.
        Return DirectCast(Activator.CreateInstance(reader.GetType), IPointStreamReader)
    End Function

#End Region

#Region " Create Online-/Offline-Data "

    ''' <summary>
    ''' Reads _offlineData.ChannelCount, so it must run after createOfflineData.
    ''' </summary>
    Private Function createOnlineData() As OsiOnlineData
        For i As Integer = 1 To Me._offlineData.ChannelCount
            Dim yRange As RangeF

            yRange = Me._offlineData.RangeYarray(i - 1)

            Dim widen As Double = yRange.Diff * 0.1
            yRange.Max = yRange.Max + widen
            yRange.Min = yRange.Min - widen
        Next i

        Return New OsiOnlineData(Me)
    End Function

    Private Function createOfflineData() As OsiOfflineData
        Dim pointMax As Integer = 0
        Dim channelCount As Integer = 0
        Dim xFirst As DateTime = New DateTime()
        Dim xLast As DateTime = New DateTime()
        Dim rangeYarray() As RangeF = Nothing
        Dim addInfoA() As String = Nothing
        Dim channelType() As String = Nothing
        Dim channelPenArray() As Pen = Nothing
        Dim mode() As UniqueState = Nothing
        Dim flagArray()() As OsiFlagData = Nothing
        Dim storedFormatArray() As Object = Nothing

        ' The reader must already be opened, because the header outputs fill the offline data.
        Me._reader.ReadStreamHeader(Me._sender, pointMax, channelCount, xFirst, xLast, rangeYarray, addInfoA, channelType, channelPenArray, mode, flagArray, storedFormatArray)

        Return New OsiOfflineData(Me._demoData.DemoFullFilename, pointMax, channelCount, xFirst, xLast, rangeYarray, addInfoA, channelType, channelPenArray, mode, Me._demoData.PointMarked, Me._demoData.PointTotalClipVisible, Me._demoData.TabpageSettings, flagArray, Me._demoData.RangeXgridCount, "{time}/{date}/{sw}", 1000)
    End Function

#End Region

#End Region

#Region "Pause"

    ''' <summary>
    ''' True as soon as a pause is requested. Paused reports whether the thread is actually
    ''' waiting.
    ''' </summary>
    Public ReadOnly Property PauseRequired() As Boolean Implements IPointStreamDemo.PauseRequired
        Get
            Return Me._autoResetEvent IsNot Nothing
        End Get
    End Property

    Public Property Paused() As Boolean Implements IPointStreamDemo.Paused
        Get
            Return Me.PauseRequired AndAlso _
                   Me._paused
        End Get
        Set(ByVal value As Boolean)
            SetPaused(value)
        End Set
    End Property

    Public Sub SetPaused(ByVal value As Boolean) Implements IPointStreamDemo.SetPaused
        Dim isTrue As Boolean = True

        ' Requesting the current state again does nothing.
        If value = Me.PauseRequired Then
            ' not to do
        ElseIf Not value Then
            ' The waiting thread is released before the event is dropped, otherwise it would
            ' stay blocked in WaitOne.
            Me._autoResetEvent.Set()
            Me._autoResetEvent = Nothing
        Else
            Select Case isTrue
                Case value
                    ' Created unsignaled, so the playback thread blocks at its next sample
                    ' index until resumed.
                    Me._autoResetEvent = New AutoResetEvent(False)
            End Select
        End If
    End Sub

#End Region

End Class
