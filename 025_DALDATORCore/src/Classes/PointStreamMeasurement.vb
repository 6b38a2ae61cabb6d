' Runs a measurement on a background thread. MeasuringStart checks the selection and starts run,
' which opens the ports the selected parameters need, raises MeasurementStarted, then measures
' every selection once per round until _stop is set. MeasuringStop, MeasuringPause and Dispose
' only set the _stop and _paused flags, which the loop reads on each pass, so they take effect
' later. Every event from run, MeasurementStopped included, is raised on the worker thread, not on
' the caller's.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
''' <summary>
''' The measurement the DeviceManager runs over its selected parameters: a background loop opens
''' their ports, measures each selection in turn (channel = its place in the selection) and
''' raises MeasureAvailable per value and SampleCountChanged per round, until it is stopped.
''' </summary>
Public Class PointStreamMeasurement
    Implements IPointStreamMeasurement

    Private _deviceManager As IDeviceManager
    ''' <summary>
    ''' _stop and _paused are set by the caller and read by the worker loop; only run's Finally
    ''' block clears _running.
    ''' </summary>
    Private _running, _paused, _stop, _isDisposed As Boolean
    Private _thread As Threading.Thread

    Public Sub New(ByVal deviceManager As IDeviceManager)
        _deviceManager = deviceManager
    End Sub

    Public Event MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPointStreamMeasurement.MeasurementStarted
    Public Event MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPointStreamMeasurement.MeasurementStopped
    Public Event MeasurementPaused(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPointStreamMeasurement.MeasurementPaused
    Public Event SampleCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPointStreamMeasurement.SampleCountChanged
    Public Event PortOpened(ByVal sender As Object, ByVal e As PortEventArgs) Implements IPointStreamMeasurement.PortOpened
    Public Event PortClosed(ByVal sender As Object, ByVal e As PortEventArgs) Implements IPointStreamMeasurement.PortClosed
    Public Event MeasureAvailable(ByVal sender As Object, ByVal e As MeasureAvailableEventArgs) Implements IPointStreamMeasurement.MeasureAvailable

    Public ReadOnly Property MeasuringRunning As Boolean Implements IPointStreamMeasurement.MeasuringRunning
        Get
            Return _running
        End Get
    End Property

    Public ReadOnly Property MeasuringPaused As Boolean Implements IPointStreamMeasurement.MeasuringPaused
        Get
            Return _paused
        End Get
    End Property

    Public ReadOnly Property DeviceManager As IDeviceManager Implements IPointStreamMeasurement.DeviceManager
        Get
            Return _deviceManager
        End Get
    End Property

    ''' <summary>
    ''' Starts a run over the selected parameters, or goes on after a pause (raising MeasurementPaused,
    ''' the pause state's change: MeasurementStarted begins a new recording in MeasurementControl).
    ''' </summary>
    Public Sub MeasuringStart() Implements IPointStreamMeasurement.MeasuringStart
        If _running Then
            ' While running, Start only ends a pause; if the run is already going unpaused, it
            ' does nothing.
            If _paused Then _paused = False : RaiseEvent MeasurementPaused(Me, System.EventArgs.Empty)
            Return
        End If
        ' With nothing selected, no thread starts and no event is raised.
        If _deviceManager.SelectedParams.Count = 0 Then Return
        _stop = False
        _paused = False
        _running = True
        _thread = New Threading.Thread(AddressOf run)
        ' A background thread does not keep the process alive when the application exits.
        _thread.IsBackground = True
        _thread.Start()
    End Sub

    Public Sub MeasuringStop() Implements IPointStreamMeasurement.MeasuringStop
        ' The loop sees the flag only after it finishes its current round.
        If _running Then _stop = True
    End Sub

    Public Sub MeasuringPause() Implements IPointStreamMeasurement.MeasuringPause
        If Not _running Then Return
        ' Pause toggles, so a second call resumes the run.
        _paused = Not _paused
        RaiseEvent MeasurementPaused(Me, System.EventArgs.Empty) ' paused or going on: Started would open a new recording
    End Sub

    Private Sub run()
        ' The array is a snapshot: selection changes made during the run do not reach the loop.
        Dim selection = _deviceManager.SelectedParams.ToArray
        Dim opened As New List(Of IPORT)
        Try
            For Each ps In selection
                Dim port As IPORT = ps.Param.Device.PORT
                ' A port shared by several parameters is opened once, and ports that were already
                ' open are neither opened nor later closed by this run.
                If Not port.IsOpen AndAlso Not opened.Contains(port) Then
                    port.Open()
                    opened.Add(port)
                    RaiseEvent PortOpened(Me, New PortEventArgs(port))
                End If
            Next
            RaiseEvent MeasurementStarted(Me, System.EventArgs.Empty)
            While Not _stop
                ' While paused, the loop checks the flags every 50 ms and measures nothing.
                If _paused Then Threading.Thread.Sleep(50) : Continue While
                For i As Integer = 0 To selection.Length - 1
                    ' The channel is the index i, so with three selections one round gives
                    ' channels 0, 1 and 2, followed by one SampleCountChanged.
                    Dim e As New ParamMeasureEventArgs(selection(i).Sensornumber, 2000, selection.Length)
                    selection(i).Param.Measure(e)
                    RaiseEvent MeasureAvailable(Me, New MeasureAvailableEventArgs(selection(i).Param, i, e.MeasuredValue))
                Next
                RaiseEvent SampleCountChanged(Me, System.EventArgs.Empty)
            End While
        Catch ex As Exception
            ' Any exception ends the run and is only logged.
            SdkLogger.LogError(ex)
        Finally
            ' The Finally block runs after both a stop and an error, so every port the run opened
            ' is closed.
            For Each port In opened
                port.Close()
                RaiseEvent PortClosed(Me, New PortEventArgs(port))
            Next
            _running = False
            _paused = False
            RaiseEvent MeasurementStopped(Me, System.EventArgs.Empty)
        End Try
    End Sub

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose only asks for a stop and returns before the worker thread has ended.
        MeasuringStop()
        _isDisposed = True
    End Sub

End Class
End Namespace
