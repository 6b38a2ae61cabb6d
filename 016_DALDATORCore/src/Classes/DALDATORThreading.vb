' Wraps a BackgroundWorker as a thread-like object: DoRun starts the worker, and each of its
' DoWork, ProgressChanged and RunWorkerCompleted handlers first calls an overridable On* method
' that raises the public event, then calls the delegate given to the constructor unless
' cancellation is pending. Exceptions in these handlers are recorded on the shared BaseClass
' through IErrorFunction.SetError instead of propagating. An AutoResetEvent is reset before each
' run and set when DoWork ends, which is what lets CancelSync block until the work is over.
' Dispose while busy cancels synchronously and leaves teardown to OnRunWorkerCompleted through the
' IsDisposing flag; when idle it tears down at once. A shared counter numbers instances for Name,
' ID and ToString.
Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}")>
<System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class DALDATORThreading
    Inherits DALDATORDisposableEx
    Implements INTERFACEs.IThreadEx

#Region "Shadows Event"
    ''' <summary>
    ''' Raised last in DoWork's Finally block, on the worker thread, after the wait handle is set
    ''' and _vIsAlive is cleared, so friend code hears that the work body ended before
    ''' RunWorkerCompleted runs.
    ''' </summary>
    Friend Event _EDoWorkEndAutoReset(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
#End Region

#Region "Objects and Supports Variables"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this worker; it is created in
    ''' CreateNewInstance and disposed in DoDispose.
    ''' </summary>
    Private WithEvents _vBackgroundWorker As System.ComponentModel.BackgroundWorker
    Private _vBaseClass As INTERFACEs.IBaseClass
    ''' <summary>
    ''' Starts non-signaled, is reset in DoRun and set in DoWork's Finally block; CancelSync waits
    ''' on it.
    ''' </summary>
    Private _vDoWorkEndAutoReset As System.Threading.AutoResetEvent
    Private _vDoWorkDelegate As INTERFACEs.IThreadExEvent.DoWorkDelegate
    Private _vDoProgressDelegate As INTERFACEs.IThreadExEvent.DoProgressDelegate
    Private _vDoAbortRequestedDelegate As INTERFACEs.IThreadExEvent.DoAbortRequestedDelegate
    Private _vDoRunWorkerCompleted As INTERFACEs.IThreadExEvent.DoRunWorkerCompleted
    Private _vSleep As Int32
#End Region

#Region "Internal Variables"
    ''' <summary>
    ''' Shared by all instances, incremented on creation and decremented in DoDispose, so numbers
    ''' can repeat: create A (1) and B (2), dispose A (counter 1), then create C and it also gets 2.
    ''' </summary>
    Private Shared _vIDCounter As Int32
    Private _vID As Int32
    Private _vIsDisposing As Boolean

    Private _vIsBackground As Boolean
    ''' <summary>
    ''' Set from IsBusy by UpdateThreadExInfo and forced to False at the end of DoWork.
    ''' </summary>
    Private _vIsAlive As Boolean
    Private _vPriorityLevel As System.Diagnostics.ThreadPriorityLevel
    Private _vPriority As System.Threading.ThreadPriority
    Private _vState As System.Threading.ThreadState
    Private _vResult As Object
    ''' <summary>
    ''' True while Sleep is looping; cleared when Sleep returns and again in DoWork's Finally block.
    ''' </summary>
    Private _vSleeping As Boolean
#End Region

#Region "Background Worker (Virtual)"
    ''' <summary>
    ''' Runs on the worker thread. The name is only set when empty because a thread's Name can be
    ''' assigned once, and pool threads can be reused by later runs.
    ''' </summary>
    Private Sub _vBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _vBackgroundWorker.DoWork
        Try
            If System.Threading.Thread.CurrentThread.Name Is Nothing Then System.Threading.Thread.CurrentThread.Name = Name
            UpdateThreadExInfo()
            OnDoWork(e)

            ' Setting e.Cancel in an override or a _EDoWork handler is turned into a real cancel
            ' request, so CancellationPending becomes True and the DoWork delegate below is
            ' skipped.
            If e.Cancel AndAlso CancellationPending = False Then
                'Operation was not canceled from outside but form the OnDoWork overridable function!
                _vBackgroundWorker.CancelAsync()
            End If

            ' The delegate gets the same DoWorkEventArgs after the event handlers, so a Result it
            ' sets is the value RunWorkerCompleted later stores.
            If CancellationPending = False AndAlso _vDoWorkDelegate IsNot Nothing Then
                _vDoWorkDelegate.Invoke(Me, e)
            End If
        Catch ex As System.Exception
            ' Because the exception is caught here, the worker finishes normally and
            ' RunWorkerCompleted reports no Error; callers must check IsError or Exception
            ' instead.
            DirectCast(BaseClass, INTERFACEs.IErrorFunction).SetError(ex, False)
        Finally
            ' The wait handle is set before _vIsAlive is cleared and the friend event fires, so a
            ' thread released from CancelSync may run while these last steps are still going.
            WriteLine("IsAlive=False" & ToString)
            _vSleeping = False
            _vDoWorkEndAutoReset.Set()
            ' The worker still reports busy at this point, so UpdateThreadExInfo would leave
            ' _vIsAlive True; the next line clears it explicitly.
            UpdateThreadExInfo()
            _vIsAlive = False
            RaiseEvent _EDoWorkEndAutoReset(Me, e)
        End Try
    End Sub

    ''' <summary>
    ''' Skips all work once BaseClass holds an error, so progress from a run that already failed is
    ''' dropped.
    ''' </summary>
    Private Sub _vBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _vBackgroundWorker.ProgressChanged
        Try
            If BaseClass.IsError Then Exit Sub
            UpdateThreadExInfo()
            OnProgressChanged(e)

            If CancellationPending = False AndAlso _vDoProgressDelegate IsNot Nothing Then
                _vDoProgressDelegate.Invoke(Me, e)
            End If
        Catch ex As System.Exception
            ' A failure while handling progress also cancels the run, unless a cancel is already
            ' pending, before the error is recorded.
            If CancellationPending = False Then CancelAsync()
            DirectCast(BaseClass, INTERFACEs.IErrorFunction).SetError(ex, False)
        End Try
    End Sub

    Private Sub _vBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _vBackgroundWorker.RunWorkerCompleted
        Try
            UpdateThreadExInfo()
            ' RunWorkerCompletedEventArgs.Result throws when the run was cancelled, so Result is
            ' only read for runs that were not cancelled, and a cancelled run leaves Result as
            ' Nothing.
            If e.Cancelled = False Then
                _vResult = e.Result
            End If
            OnRunWorkerCompleted(e)

            ' After a cancel the worker keeps CancellationPending True, so a cancelled run still
            ' raises _ERunWorkerCompleted but never reaches the completion delegate.
            If CancellationPending = False AndAlso _vDoRunWorkerCompleted IsNot Nothing Then
                _vDoRunWorkerCompleted.Invoke(Me, e)
            End If
        Catch ex As System.Exception
            DirectCast(BaseClass, INTERFACEs.IErrorFunction).SetError(ex, False)
        End Try
    End Sub

    Public Event _EDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Implements INTERFACEs.IThreadExEvent._EDoWork
    ''' <summary>
    ''' Called on the worker thread, so _EDoWork handlers run off the thread that started the work.
    ''' </summary>
    Protected Overridable Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
        If Debug.Enabled_Threading Then WriteLine(System.Reflection.MethodInfo.GetCurrentMethod.Name & ToString)
        RaiseEvent _EDoWork(Me, e)
    End Sub
    ''' <summary>
    ''' These private interface members forward to the overridable methods, so a derived override
    ''' also applies when called through IThreadExEvent.
    ''' </summary>
    Private Sub OnDoWork2(ByVal e As System.ComponentModel.DoWorkEventArgs) Implements INTERFACEs.IThreadExEvent.OnDoWork
        Me.OnDoWork(e)
    End Sub

    Public Event _EProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements INTERFACEs.IThreadExEvent._EProgressChanged
    Protected Overridable Sub OnProgressChanged(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        RaiseEvent _EProgressChanged(Me, e)
    End Sub
    Private Sub OnProgressChanged2(ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements INTERFACEs.IThreadExEvent.OnProgressChanged
        Me.OnProgressChanged(e)
    End Sub

    Public Event _EAbortRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExEvent._EAbortRequested
    Protected Overridable Sub OnAbortRequested(ByVal e As System.ComponentModel.CancelEventArgs)
        If Debug.Enabled_Threading Then WriteLine(System.Reflection.MethodInfo.GetCurrentMethod.Name & ToString)
        RaiseEvent _EAbortRequested(Me, e)
    End Sub
    Private Sub OnAbortRequested2(ByVal e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExEvent.OnAbortRequested
        Me.OnAbortRequested(e)
    End Sub

    Public Event _ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExEvent._ERunWorkerCompleted
    ''' <summary>
    ''' Deferred disposal happens here: when Dispose found the worker busy, DoDispose runs after the
    ''' completion event has been raised.
    ''' </summary>
    Protected Overridable Sub OnRunWorkerCompleted(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If Debug.Enabled_Threading Then
            With BaseClass.StopwatchID
                WriteLine(System.Reflection.MethodInfo.GetCurrentMethod.Name & ToString)
            End With
        End If
        RaiseEvent _ERunWorkerCompleted(Me, e)
        If IsDisposing Then DoDispose()
    End Sub
    Private Sub OnRunWorkerCompleted2(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExEvent.OnRunWorkerCompleted
        Me.OnRunWorkerCompleted(e)
    End Sub
#End Region

#Region "Inherited"
    Private Sub SetThreadEx(ByVal value As INTERFACEs.IThreadEx) Implements INTERFACEs.IThreadEx.SetThreadEx
        'Not Implemented
    End Sub

    ''' <summary>
    ''' Lets the interface replace the BaseClass chosen at construction; every error, debug and
    ''' result path reads it.
    ''' </summary>
    Private Sub SetBaseClass(ByVal value As INTERFACEs.IBaseClass) Implements INTERFACEs.IThreadEx.SetBaseClass
        _vBaseClass = value
    End Sub

    ''' <summary>
    ''' This overload turns progress reporting off, so a ReportProgress call during this run makes
    ''' BackgroundWorker throw InvalidOperationException; the overload with an argument turns it on.
    ''' </summary>
    Public Overridable Sub RunWorkerAsync() Implements INTERFACEs.IThreadEx.RunWorkerAsync
        DoRun(False, Nothing)
    End Sub

    Public Overridable Sub RunWorkerAsync(ByVal vObject As Object) Implements INTERFACEs.IThreadEx.RunWorkerAsync
        DoRun(True, vObject)
    End Sub

    ''' <summary>
    ''' A call while busy is silently ignored. Otherwise the old result and error are cleared and
    ''' the handle is reset, so a later CancelSync waits for this run and not an earlier one.
    ''' </summary>
    Private Sub DoRun(ByVal vProgressSupported As Boolean, ByVal vObject As Object)
        If IsBusy Then
            Exit Sub
        End If

        'Parameters
        _vResult = Nothing
        BaseClass.ClearLastError()
        _vBackgroundWorker.WorkerReportsProgress = vProgressSupported
        _vBackgroundWorker.WorkerSupportsCancellation = True

        _vDoWorkEndAutoReset.Reset()
        _vBackgroundWorker.RunWorkerAsync(vObject)
    End Sub

    Public Overridable Sub ReportProgress(ByVal value As Integer) Implements INTERFACEs.IThreadEx.ReportProgress
        ReportProgress(value, Nothing)
    End Sub

    Public Overridable Sub ReportProgress(ByVal value As Integer, ByVal vObject As Object) Implements INTERFACEs.IThreadEx.ReportProgress
        _vBackgroundWorker.ReportProgress(value, vObject)
    End Sub

    Private _vStopWatchSleep As System.Diagnostics.Stopwatch
    ''' <summary>
    ''' Waits in 1 ms steps until the deadline or a cancel request, so a cancel cuts the wait short.
    ''' Example: Sleep(50) that measures 53 ms is over 51 and logs "Bad sleep(53ms-50ms)", elapsed
    ''' time first.
    ''' </summary>
    Public Overridable Sub Sleep(ByVal value As System.Int32) Implements INTERFACEs.IThreadEx.Sleep
        Dim vStartValue As Date = Now.AddMilliseconds(value)
        If _vStopWatchSleep Is Nothing Then _vStopWatchSleep = New System.Diagnostics.Stopwatch
        _vStopWatchSleep.Reset()
        _vStopWatchSleep.Start()

        Do While Now < vStartValue AndAlso CancellationPending = False
            _vSleeping = True
            System.Threading.Thread.Sleep(1)
        Loop
        _vSleeping = False
        _vStopWatchSleep.Stop()
        If _vStopWatchSleep.ElapsedMilliseconds > (value + 1) Then
            Debug.WriteWarning(Me, String.Format("Bad sleep({1}ms-{0}ms) detected in {2}", value, _vStopWatchSleep.ElapsedMilliseconds, Name))
        End If
    End Sub

    Public Overridable Sub CancelSync() Implements INTERFACEs.IThreadEx.CancelSync
        DoCancel(True)
    End Sub

    Public Overridable Sub CancelAsync() Implements INTERFACEs.IThreadEx.CancelAsync
        DoCancel(False)
    End Sub

    ''' <summary>
    ''' No-op when idle or already cancelling, so the abort hooks run at most once per cancel
    ''' request. The sync path must not be used from inside DoWork, because the handle it waits on
    ''' is only set when that DoWork returns.
    ''' </summary>
    Private Sub DoCancel(ByVal vSync As Boolean)
        If IsBusy = False OrElse CancellationPending = True Then Exit Sub
        DoAbortRequested()

        _vBackgroundWorker.CancelAsync()

        If vSync AndAlso IsBusy Then
            _vDoWorkEndAutoReset.WaitOne()
        End If
    End Sub

    Private Sub DoAbortRequested()
        ' Handlers receive Cancel already True; the worker is cancelled whatever they leave in it.
        Dim e As New System.ComponentModel.CancelEventArgs(True)

        OnAbortRequested(e)
        If _vDoAbortRequestedDelegate IsNot Nothing Then
            _vDoAbortRequestedDelegate.Invoke(Me, e)
        End If

        e = Nothing
    End Sub

    ''' <summary>
    ''' Reads the calling thread, so values differ depending on whether DoWork, progress or
    ''' completion triggered the update; PriorityLevel is always reported as Normal.
    ''' </summary>
    Private Sub UpdateThreadExInfo()
        _vPriority = System.Threading.Thread.CurrentThread.Priority
        _vPriorityLevel = System.Diagnostics.ThreadPriorityLevel.Normal
        _vIsBackground = System.Threading.Thread.CurrentThread.IsBackground
        _vIsAlive = IsBusy
    End Sub

    Public Overridable ReadOnly Property ThreadEx() As INTERFACEs.IThreadEx
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property BaseClass() As INTERFACEs.IBaseClass Implements INTERFACEs.IThreadEx.BaseClass
        Get
            Return _vBaseClass
        End Get
    End Property

    Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    Public ReadOnly Property IsDisposing() As Boolean Implements INTERFACEs.IThreadEx.IsDisposing
        Get
            Return _vIsDisposing
        End Get
    End Property

    Public Overridable ReadOnly Property CancellationPending() As Boolean Implements INTERFACEs.IThreadEx.CancellationPending
        Get
            Return _vBackgroundWorker.CancellationPending
        End Get
    End Property

    Public Overridable ReadOnly Property IsBackground() As Boolean Implements INTERFACEs.IThreadEx.IsBackground
        Get
            Return _vIsBackground
        End Get
    End Property

    Public Overridable ReadOnly Property IsBusy() As Boolean Implements INTERFACEs.IThreadEx.IsBusy
        Get
            Return _vBackgroundWorker.IsBusy
        End Get
    End Property

    Public Overridable ReadOnly Property ID() As String Implements INTERFACEs.IThreadEx.ID
        Get
            Return CStr(_vID)
        End Get
    End Property

    Public Overridable ReadOnly Property Name() As String Implements INTERFACEs.IThreadEx.Name
        Get
            ' Example: the third live instance of this type is named "DALDATORThreading3". DoWork
            ' uses this as the thread name.
            Return Me.GetType.Name & _vID
        End Get
    End Property

    Public Overridable ReadOnly Property Priority() As System.Threading.ThreadPriority Implements INTERFACEs.IThreadEx.Priority
        Get
            Return _vPriority
        End Get
    End Property

    Public Overridable ReadOnly Property PriorityLevel() As System.Diagnostics.ThreadPriorityLevel Implements INTERFACEs.IThreadEx.PriorityLevel
        Get
            Return _vPriorityLevel
        End Get
    End Property

    ''' <summary>
    ''' Worked out live from the worker: busy with a cancel pending gives StopRequested, busy
    ''' otherwise gives Running, idle gives Stopped.
    ''' </summary>
    Public Overridable ReadOnly Property State() As System.Threading.ThreadState Implements INTERFACEs.IThreadEx.State
        Get
            If IsBusy Then
                If CancellationPending Then
                    Return System.Threading.ThreadState.StopRequested
                Else
                    Return System.Threading.ThreadState.Running
                End If
            Else
                Return System.Threading.ThreadState.Stopped
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property IsAlive() As Boolean Implements INTERFACEs.IThreadEx.IsAlive
        Get
            Return _vIsAlive
        End Get
    End Property

    Public ReadOnly Property Exception() As System.Exception Implements INTERFACEs.IThreadEx.Exception
        Get
            Return BaseClass.ErrorException
        End Get
    End Property

    Public ReadOnly Property IsError() As Boolean Implements INTERFACEs.IThreadEx.IsError
        Get
            Return BaseClass.IsError
        End Get
    End Property

    Public ReadOnly Property Result() As Object Implements INTERFACEs.IThreadEx.Result
        Get
            Return _vResult
        End Get
    End Property

    Public ReadOnly Property Sleeping() As Boolean Implements INTERFACEs.IThreadEx.Sleeping
        Get
            Return _vSleeping
        End Get
    End Property

    Private Shadows Sub WriteLine(ByVal value As String)
        ' With threading debug output on, BaseClass must be a DALDATORBaseClass or the DirectCast
        ' throws.
        If Debug.Enabled_Threading Then DirectCast(CObj(BaseClass), DALDATORBaseClass).WriteLine(value)
    End Sub
#End Region

#Region "New and Dispose"
    Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass)
        CreateNewInstance(vBaseClass, Nothing, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Here the completed delegate comes before the progress delegate, and the call below passes
    ''' them to CreateNewInstance in its own order, progress first.
    ''' </summary>
    Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass, ByVal vDoWorkDelegate As INTERFACEs.IThreadExEvent.DoWorkDelegate, ByVal vDoRunWorkerCompleted As INTERFACEs.IThreadExEvent.DoRunWorkerCompleted, ByVal vDoProgressDelegate As INTERFACEs.IThreadExEvent.DoProgressDelegate)
        CreateNewInstance(vBaseClass, vDoWorkDelegate, vDoProgressDelegate, vDoRunWorkerCompleted, Nothing)
    End Sub

    Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass, ByVal vDoWorkDelegate As INTERFACEs.IThreadExEvent.DoWorkDelegate, ByVal vDoProgressDelegate As INTERFACEs.IThreadExEvent.DoProgressDelegate, ByVal vDoRunWorkerCompleted As INTERFACEs.IThreadExEvent.DoRunWorkerCompleted, ByVal vDoAbortRequestedDelegate As INTERFACEs.IThreadExEvent.DoAbortRequestedDelegate)
        CreateNewInstance(vBaseClass, vDoWorkDelegate, vDoProgressDelegate, vDoRunWorkerCompleted, vDoAbortRequestedDelegate)

    End Sub

    Private Sub CreateNewInstance(ByVal vBaseClass As INTERFACEs.IBaseClass, ByVal vDoWorkDelegate As INTERFACEs.IThreadExEvent.DoWorkDelegate, ByVal vDoProgressDelegate As INTERFACEs.IThreadExEvent.DoProgressDelegate, ByVal vDoRunWorkerCompleted As INTERFACEs.IThreadExEvent.DoRunWorkerCompleted, ByVal vDoAbortRequestedDelegate As INTERFACEs.IThreadExEvent.DoAbortRequestedDelegate)
        _vBaseClass = vBaseClass
        _vDoWorkDelegate = vDoWorkDelegate
        _vDoProgressDelegate = vDoProgressDelegate
        _vDoAbortRequestedDelegate = vDoAbortRequestedDelegate
        _vDoRunWorkerCompleted = vDoRunWorkerCompleted

        _vBackgroundWorker = New System.ComponentModel.BackgroundWorker
        _vDoWorkEndAutoReset = New System.Threading.AutoResetEvent(False)

        ' The counter is raised before the ID is taken, so the first instance gets 1.
        _vIDCounter += 1
        _vID = _vIDCounter
        WriteLine(ToString & " Created")
    End Sub

    ''' <summary>
    ''' Repeated calls do nothing once disposed. When busy, the cancel blocks until DoWork ends and
    ''' the actual teardown follows in OnRunWorkerCompleted.
    ''' </summary>
    Public Overrides Sub Dispose()
        If IsDisposed Then
            Exit Sub
        End If

        _vIsDisposing = True
        If IsBusy Then
            CancelSync()
        Else
            DoDispose()
        End If
    End Sub

    ''' <summary>
    ''' Reached either directly from Dispose or from completion after a cancel; the IsDisposed check
    ''' makes a second arrival do nothing, and the shared counter is lowered once per instance.
    ''' </summary>
    Private Sub DoDispose()
        If IsDisposed = True Then Exit Sub
        WriteLine(ToString & " Deleted")
        _vBaseClass = Nothing
        _vDoWorkDelegate = Nothing
        _vDoProgressDelegate = Nothing
        _vBackgroundWorker.Dispose()
        _vDoWorkEndAutoReset.Close()
        _vDoWorkEndAutoReset = Nothing
        _vIDCounter -= 1
        MyBase.Dispose()
    End Sub

    Public Overrides Function ToString() As String
        ' Example: "{DALDATORThreading3; State=Running}", or with " <Is Disposed>" after the name
        ' once disposed.
        Return "{" & String.Format("{0}{1}; State={2}", Name, IIf(IsDisposed, " <Is Disposed>", String.Empty), State.ToString) & "}"
    End Function
#End Region

End Class

End Namespace
