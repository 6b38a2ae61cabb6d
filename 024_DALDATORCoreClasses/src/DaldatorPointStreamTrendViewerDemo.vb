' A trend viewer that plays a demo file back as if it were live data. Open creates a
' PointStreamDemo generator, resets the per-run state and hands the generator the viewer and the
' demo settings. The generator's _Begin event then opens the base online viewer with the
' generator's OnlineData. Each _Progress event writes one channel value, either plotted at once or
' buffered until a full round of channels has arrived, depending on the sampling mode. Close sets
' _progressIgnored while the base class closes, and it disposes the generator only if the viewer
' really ended up closed.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Structures

Public Class DaldatorPointStreamTrendViewerDemo
    Inherits DaldatorPointStreamTrendViewerOnline

    Implements INTERFACEs.IPointStreamViewerDemo
    Private _isDemo As Boolean


    ''' <summary>
    ''' Declared WithEvents so that the _Begin, _Progress and _End handlers below follow whichever
    ''' generator instance Open last assigned here.
    ''' </summary>
    Private WithEvents _demoGenerator As INTERFACEs.IPointStreamDemo

    ''' <summary>
    ''' Becomes True once the x-axis start date has been taken from the first sample. Open resets it
    ''' for each run.
    ''' </summary>
    Private _dateSet As Boolean

    ''' <summary>
    ''' True only while Close is running, so that progress events arriving during the close return
    ''' without touching the chart.
    ''' </summary>
    Private _progressIgnored As Boolean


    Public Sub New()
    End Sub

    Private Sub DaldatorPointStreamTrendViewerDemo_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub

    Private Sub _StreamGenerator__End(ByVal sender As Object, ByVal e As System.EventArgs) Handles _demoGenerator._End
    End Sub

    Protected Overrides Sub ReleaseOpenData()
        MyBase.ReleaseOpenData()
    End Sub


    Public Overridable Sub LoadDemoFileAsync(ByVal demoFullFilename As String) Implements INTERFACEs.IPointStreamViewerDemo.LoadDemoFileAsync

        ' The tab title is the bare file name plus "(Demo)", for example "run.dl (Demo)", and the
        ' tooltip is the full path.
        Dim defaultTabpageSettings = New OsiTabpageSettings(String.Format("{0} ({1})", System.IO.Path.GetFileName(demoFullFilename), "Demo"), demoFullFilename, True, Color.Empty)
        ' The history tab reuses the demo tab's title and tooltip with " (History)" appended to
        ' each.
        Dim historyTabpageSettings = New OsiTabpageSettings(defaultTabpageSettings.Text & " (History)", defaultTabpageSettings.ToolTipText & " (History)", True, Color.Empty)
        ' Builds full demo settings in SpreadSamples mode with the two tab settings, then
        ' delegates to the OsiDemoData overload.
        LoadDemoFileAsync(New OsiDemoData(demoFullFilename, 10, SleepMode.ParameterDisabled, 10000, 100, 0, OsiSamplingMode.SpreadSamples, Nothing, 0, True, False, defaultTabpageSettings, historyTabpageSettings, OsiHistoryStandardSource.Permanent, 3, Integer.MaxValue, "{time}/{date}/{sw}", 1000))
    End Sub

    Public Overridable Sub LoadDemoFileAsync(ByVal demoData As OsiDemoData) Implements INTERFACEs.IPointStreamViewerDemo.LoadDemoFileAsync

        ' Any load still running is cancelled and waited for before the new demo is opened, so an
        ' old load cannot finish on top of it.
        CancelLoadingAndWaitForExit()
        Me.Open(demoData)
    End Sub


    Public Overridable Overloads Sub Open(ByVal demoData As OsiDemoData) Implements INTERFACEs.IPointStreamViewerDemo.Open
        ' The generator and the per-run state are set before calling the generator's Open, because
        ' its events run the handlers below, and those handlers read this state.
        _demoGenerator = New PointStreamDemo()
        _isDemo = True
        _dateSet = False
        _pendingSamples = Nothing
        _demoGenerator.Open(Me, demoData)
    End Sub

    Public Overrides Function Close() As Boolean
        ' Set before the base close starts, so progress events that arrive during the close are
        ' ignored.
        _progressIgnored = True
        Try
            Return MyBase.Close()
        Finally
            ' If the base Close left the viewer open, the generator is kept. The Finally also
            ' clears the flag when Close throws.
            If Not IsOpen Then
                releaseStreamGenerator()
            End If
            _progressIgnored = False
        End Try
    End Function

    Private Sub releaseStreamGenerator()
        If _demoGenerator IsNot Nothing Then
            ' DirectCast throws InvalidCastException if the generator does not implement
            ' IDisposable.
            DirectCast(_demoGenerator, IDisposable).Dispose()
            _demoGenerator = Nothing
        End If
    End Sub


    Private Sub _StreamGenerator__Begin(ByVal sender As Object, ByVal e As OsiOnlineData) Handles _demoGenerator._Begin
        ' The base viewer is opened with the generator's OnlineData, not with the event argument.
        MyBase.Open(DemoGenerator.OnlineData)
    End Sub

    Private Sub _StreamGenerator__Progress(ByVal sender As Object, ByVal e As EventArgs.PointStreamViewerDemoProgressEventArgs) Handles _demoGenerator._Progress
        handle_streamGenerator__progressed(e)
    End Sub

    Private Sub handle_streamGenerator__progressed(ByVal e As EventArgs.PointStreamViewerDemoProgressEventArgs)
        ' Events arriving while the viewer is closing, is not open, or is inside Close are dropped
        ' without a refresh.
        If IsClosing Then
            Return
        End If
        If Not IsOpen Then
            Return
        End If
        If _progressIgnored = True Then
            Return
        End If

        Try

            ' The x-axis start is fixed to the current time only when SampleNr is 1. Until such an
            ' event arrives, the check is repeated on every event.
            If Not _dateSet Then
                If e.SampleNr = 1 Then
                    _dateSet = True
                    SetRangeXstartDate(Date.Now)
                End If
            End If

            ' Sampling modes not listed here write nothing, but the Finally block still refreshes.
            Select Case DemoData.SamplingMode
                Case OsiSamplingMode.SingleSamples, OsiSamplingMode.SpreadSamples
                    progress_singleSample(e)
                Case OsiSamplingMode.SingleSamplesComplete, OsiSamplingMode.SpreadSamplesComplete
                    progress_multiSamples(e)
            End Select


        Finally

            ' BeginInvoke posts Refresh to the control's UI thread with the demo's RefreshInterval;
            ' the playback thread does not wait for it, so a Close on the UI thread, deferred while
            ' this handler runs, is not left waiting on a thread that waits for the UI thread.
            ' Exceptions are swallowed so the progress handler never throws.
            Try
                ' The refresh is only posted while the viewer is visible and open and a generator
                ' still exists.
                If Me.Visible AndAlso IsOpen Then
                    If _demoGenerator IsNot Nothing Then
                        BeginInvoke(New System.Threading.WaitCallback(AddressOf Refresh), New Object() {_demoGenerator.DemoData.RefreshInterval})
                    End If
                End If
            Catch ex As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Collects one sample per channel for the current round. It is emptied after each flush and
    ''' set to Nothing by Open.
    ''' </summary>
    Private _pendingSamples As List(Of OsiDateSample)
    Private Sub progress_multiSamples(ByVal e As EventArgs.PointStreamViewerDemoProgressEventArgs)
        Dim value As Single
        If _pendingSamples Is Nothing Then
            _pendingSamples = New List(Of OsiDateSample)
        End If
        value = e.SampleValue

        ' DeviceNr is 1-based, so channel index = DeviceNr - 1. A disabled channel still adds an
        ' entry to the round, but its value is NaN.
        If Not CType(OsiChannel(e.DeviceNr - 1), Control).Enabled Then
            value = Single.NaN
        End If

        _pendingSamples.Add(New OsiDateSample(Date.Now, value))

        ' A round is flushed when the event for the last channel arrives. For example, with 4
        ' channels, devices 1 to 3 only buffer and device 4 sends the whole buffer.
        If e.DeviceNr < OsiChannelCount Then
            Return
        End If

        Select Case DemoData.SamplingMode
            Case OsiSamplingMode.SingleSamplesComplete
                SetSamples(_pendingSamples.ToArray)

            Case OsiSamplingMode.SpreadSamplesComplete
                SpreadSamples(_pendingSamples.ToArray)

        End Select
        _pendingSamples.Clear()

    End Sub

    Private Sub progress_singleSample(ByVal e As EventArgs.PointStreamViewerDemoProgressEventArgs)

        ' An idle event carries no value; only the current time is passed to ShiftSamples.
        If e.Idle Then
            ShiftSamples(Date.Now())
        Else
            Dim value As Single
            value = e.SampleValue

            If Not CType(OsiChannel(e.DeviceNr - 1), Control).Enabled Then
                value = Single.NaN
            End If

            ' SpreadSamples mode goes through SpreadSample, and SingleSamples mode through
            ' SetSample, both with a 0-based channel index.
            If DemoData.SamplingMode = OsiSamplingMode.SpreadSamples Then
                SpreadSample(e.DeviceNr - 1, Date.Now, value)
            Else
                SetSample(e.DeviceNr - 1, Date.Now, value)
            End If
        End If
    End Sub


    Public Overrides ReadOnly Property FullFilename() As String
        Get
            ' OpenMode is always DemoFileOpened in this class, so the demo filename wins whenever
            ' a generator exists. Otherwise the base filename is returned.
            If Me.OpenMode = OsiOpenMode.DemoFileOpened AndAlso Me.DemoData IsNot Nothing Then
                Return Me.DemoData.DemoFullFilename
            Else
                Return MyBase.FullFilename
            End If
        End Get
    End Property

    Public ReadOnly Property DemoGenerator() As INTERFACEs.IPointStreamDemo Implements INTERFACEs.IPointStreamViewerDemo.DemoGenerator
        Get
            Return _demoGenerator
        End Get
    End Property


    Public Overrides ReadOnly Property OpenMode() As OsiOpenMode
        Get
            Return OsiOpenMode.DemoFileOpened
        End Get
    End Property

    ''' <summary>Gets the current demoData object or Nothing</summary>
    Public ReadOnly Property DemoData() As OsiDemoData Implements INTERFACEs.IPointStreamViewerDemo.DemoData
        Get
            ' Returns Nothing before the first Open and after Close has released the generator.
            If _demoGenerator Is Nothing Then
                Return Nothing
            Else
                Return _demoGenerator.DemoData
            End If
        End Get
    End Property
End Class
