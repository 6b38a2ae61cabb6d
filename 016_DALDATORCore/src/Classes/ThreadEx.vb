' Runs caller work on a BackgroundWorker thread and routes its DoWork, ProgressChanged and
' RunWorkerCompleted events to overridable On* methods, to public events, and to optional
' delegates passed to the constructor. A run starts through RunWorkerAsync, which clears the
' previous result and the base object's last error. Exceptions in the handlers are stored on that
' base object through IErrorFunction and are not rethrown. Cancelling first raises an abort
' notification and then asks the worker to stop; CancelSync blocks on an AutoResetEvent that the
' DoWork handler sets in its Finally block. Disposing while busy cancels synchronously, and
' teardown then happens in OnRunWorkerCompleted because IsDisposing is set.
Option Explicit On
Option Strict On
Option Infer Off
Imports DALDATOR.Core.MainClass
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' Each instance takes a number from a shared counter, and Name and ToString are built from
    ''' that number.
    ''' </summary>
    <DebuggerNonUserCode()> <DebuggerDisplay("{ToString}")> <TypeConverter(GetType(ExpandableObjectConverter))> Public Class ThreadEx
        Inherits DALDATORDisposableEx
        Implements IThreadEx

#Region " Uses Methode "

        ''' <summary>
        ''' Tracing only happens when Debug.Enabled_Threading is on. It casts BaseClass to
        ''' DALDATORBaseClass, so another IBaseClass implementation would make this cast throw while
        ''' tracing is enabled.
        ''' </summary>
        Private Sub WriteLine(ByVal value As String)
            If Debug.Enabled_Threading Then CType(Me.BaseClass, DALDATORBaseClass).WriteLine(value)
        End Sub

#End Region

#Region " Fields "

        ''' <summary>
        ''' Raised on the worker thread as the last step of DoWork, after the end signal is set.
        ''' Because it is Friend, only code in this assembly can subscribe.
        ''' </summary>
        Friend Event _EDoWorkEndAutoReset(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Private WithEvents _vBackgroundWorker As System.ComponentModel.BackgroundWorker
        Private _vBaseClass As IBaseClass
        ''' <summary>
        ''' Reset before each run and set when DoWork ends. CancelSync waits on it.
        ''' </summary>
        Private _vDoWorkEndAutoReset As AutoResetEvent
        Private _vDoWorkDelegate As IThreadExEvent.DoWorkDelegate
        Private _vDoProgressDelegate As IThreadExEvent.DoProgressDelegate
        Private _vDoAbortRequestedDelegate As IThreadExEvent.DoAbortRequestedDelegate
        Private _vDoRunWorkerCompleted As IThreadExEvent.DoRunWorkerCompleted
        Private _vSleep As Integer
        ''' <summary>
        ''' Shared by all instances. It is incremented in construction and decremented in teardown.
        ''' </summary>
        Private Shared _vIDCounter As Integer
        Private _vID As Integer
        Private _vIsDisposing As Boolean
        Private _vIsBackground As Boolean
        Private _vIsAlive As Boolean
        Private _vPriorityLevel As Diagnostics.ThreadPriorityLevel
        Private _vPriority As Threading.ThreadPriority
        Private _vState As Threading.ThreadState
        Private _vResult As Object
        Private _vSleeping As Boolean
#End Region

#Region "Constructor & Destructor"
        Public Sub New(ByVal vBaseClass As IBaseClass)
            Me.CreateNewInstance(vBaseClass, Nothing, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' The delegate order differs from the five-argument overload: completion comes before
        ''' progress here. CreateNewInstance reorders them, and no abort delegate is supplied.
        ''' </summary>
        Public Sub New(ByVal vBaseClass As IBaseClass, ByVal vDoWorkDelegate As IThreadExEvent.DoWorkDelegate, ByVal vDoRunWorkerCompleted As IThreadExEvent.DoRunWorkerCompleted, ByVal vDoProgressDelegate As IThreadExEvent.DoProgressDelegate)
            Me.CreateNewInstance(vBaseClass, vDoWorkDelegate, vDoProgressDelegate, vDoRunWorkerCompleted, Nothing)
        End Sub

        Public Sub New(ByVal vBaseClass As IBaseClass, ByVal vDoWorkDelegate As IThreadExEvent.DoWorkDelegate, ByVal vDoProgressDelegate As IThreadExEvent.DoProgressDelegate, ByVal vDoRunWorkerCompleted As IThreadExEvent.DoRunWorkerCompleted, ByVal vDoAbortRequestedDelegate As IThreadExEvent.DoAbortRequestedDelegate)
            Me.CreateNewInstance(vBaseClass, vDoWorkDelegate, vDoProgressDelegate, vDoRunWorkerCompleted, vDoAbortRequestedDelegate)
        End Sub

        ''' <summary>
        ''' All constructors go through here. The worker and the end signal are created once per
        ''' instance and reused for every run.
        ''' </summary>
        Private Sub CreateNewInstance(ByVal vBaseClass As IBaseClass, ByVal vDoWorkDelegate As IThreadExEvent.DoWorkDelegate, ByVal vDoProgressDelegate As IThreadExEvent.DoProgressDelegate, ByVal vDoRunWorkerCompleted As IThreadExEvent.DoRunWorkerCompleted, ByVal vDoAbortRequestedDelegate As IThreadExEvent.DoAbortRequestedDelegate)
            Me._vBaseClass = vBaseClass
            Me._vDoWorkDelegate = vDoWorkDelegate
            Me._vDoProgressDelegate = vDoProgressDelegate
            Me._vDoAbortRequestedDelegate = vDoAbortRequestedDelegate
            Me._vDoRunWorkerCompleted = vDoRunWorkerCompleted
            Me._vBackgroundWorker = New System.ComponentModel.BackgroundWorker
            Me._vDoWorkEndAutoReset = New AutoResetEvent(False)
            ' The counter is incremented before it is copied, so the first instance gets ID 1.
            _vIDCounter += 1
            Me._vID = _vIDCounter
            WriteLine(Me.ToString & " Created")
        End Sub

        Public Overrides Sub Dispose()
            If Me.IsDisposed Then Exit Sub
            Me._vIsDisposing = True
            ' While busy, the instance cannot be torn down yet. CancelSync waits for DoWork to
            ' end, and the later RunWorkerCompleted path calls DoDispose because _vIsDisposing is
            ' now True.
            If Me.IsBusy Then
                Me.CancelSync()
            Else
                Me.DoDispose()
            End If
        End Sub

        ''' <summary>
        ''' Reachable from both Dispose and OnRunWorkerCompleted, so the IsDisposed guard keeps
        ''' teardown from running twice.
        ''' </summary>
        Private Sub DoDispose()
            If Me.IsDisposed Then Exit Sub
            WriteLine(Me.ToString & " Deleted")
            Me._vBaseClass = Nothing
            Me._vDoWorkDelegate = Nothing
            Me._vDoProgressDelegate = Nothing
            Me._vBackgroundWorker.Dispose()
            Me._vDoWorkEndAutoReset.Close()
            Me._vDoWorkEndAutoReset = Nothing
            _vIDCounter -= 1
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' Instance 3 of ThreadEx when idle gives "{ThreadEx3; State=Stopped}". After disposal, "
        ''' &lt;Is Disposed&gt;" follows the name. A subclass shows its own type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "{" & String.Format("{0}{1}; State={2}", Me.Name, IIf(Me.IsDisposed, " <Is Disposed>", String.Empty), Me.State.ToString) & "}"
        End Function
#End Region

#Region "IThreadEx"

        Private Sub SetThreadEx(ByVal value As IThreadEx) Implements IThreadEx.SetThreadEx

        End Sub

        ''' <summary>
        ''' Replaces the object that receives errors, ClearLastError calls and trace output.
        ''' </summary>
        Private Sub SetBaseClass(ByVal value As IBaseClass) Implements IThreadEx.SetBaseClass
            Me._vBaseClass = value
        End Sub
#End Region

#Region "Run Methode "

        ''' <summary>
        ''' Progress reporting is switched off for this overload, so calling ReportProgress during
        ''' such a run makes BackgroundWorker throw InvalidOperationException.
        ''' </summary>
        Public Overridable Sub RunWorkerAsync() Implements IThreadExFunction.RunWorkerAsync
            Me.DoRun(False, Nothing)
        End Sub

        ''' <summary>
        ''' Enables progress reporting and passes vObject to the worker as DoWorkEventArgs.Argument.
        ''' </summary>
        Public Overridable Sub RunWorkerAsync(ByVal vObject As Object) Implements IThreadExFunction.RunWorkerAsync
            Me.DoRun(True, vObject)
        End Sub

        Private Sub DoRun(ByVal vProgressSupported As Boolean, ByVal vObject As Object)
            If Me.IsBusy Then
                Me._vBackgroundWorker.RunWorkerAsync()
            Else
                ' Order matters here. Reset must come before RunWorkerAsync, so that a signal left
                ' from an earlier run cannot release a CancelSync waiter early.
                Me._vResult = Nothing
                Me.BaseClass.ClearLastError()
                Me._vBackgroundWorker.WorkerReportsProgress = vProgressSupported
                Me._vBackgroundWorker.WorkerSupportsCancellation = True
                Me._vDoWorkEndAutoReset.Reset()
                Me._vBackgroundWorker.RunWorkerAsync(vObject)
            End If
        End Sub
#End Region

#Region "Progress report"
        Public Overridable Sub ReportProgress(ByVal value As Integer) Implements IThreadExFunction.ReportProgress
            Me.ReportProgress(value, Nothing)
        End Sub

        ''' <summary>
        ''' Forwards to BackgroundWorker, which raises ProgressChanged through its synchronization
        ''' context. The value is not range-checked here.
        ''' </summary>
        Public Overridable Sub ReportProgress(ByVal value As Integer, ByVal vObject As Object) Implements IThreadExFunction.ReportProgress
            Me._vBackgroundWorker.ReportProgress(value, vObject)
        End Sub
#End Region

#Region "Sleep"
        ''' <summary>
        ''' Reused across Sleep calls to measure how long the wait really took.
        ''' </summary>
        Private _Stopwatch As Stopwatch
        ''' <summary>
        ''' Polls in 1 ms steps until the deadline passes or a cancel is requested, so Sleep(50)
        ''' returns after about 20 ms if CancelAsync arrives at 20 ms. Sleeping reads True during
        ''' the wait.
        ''' </summary>
        Public Overridable Sub Sleep(ByVal value As Integer) Implements IThreadExFunction.Sleep
            Dim vSleepTimeMs As Date = Now.AddMilliseconds(value)
            If Me._Stopwatch Is Nothing Then Me._Stopwatch = New Stopwatch
            Me._Stopwatch.Reset()
            Me._Stopwatch.Start()
            Do Until Now >= vSleepTimeMs OrElse Me.CancellationPending
                Me._vSleeping = True
                Thread.Sleep(1)
            Loop
            Me._vSleeping = False
            Me._Stopwatch.Stop()
            ' Warns when the measured time exceeds the request by more than 1 ms. For example,
            ' Sleep(10) measured at 15 ms logs "Bad sleep(15ms-10ms)", because the format puts the
            ' elapsed time first.
            If Me._Stopwatch.ElapsedMilliseconds > value + 1 Then
                Debug.WriteWarning(Me, String.Format("Bad sleep({1}ms-{0}ms) detected in {2}", value, Me._Stopwatch.ElapsedMilliseconds, Me.Name))
            End If
        End Sub
#End Region

#Region "Cancel"
        Public Overridable Sub CancelSync() Implements IThreadExFunction.CancelSync
            Me.DoCancel(True)
        End Sub

        Public Overridable Sub CancelAsync() Implements IThreadExFunction.CancelAsync
            Me.DoCancel(False)
        End Sub

        ''' <summary>
        ''' Acts only when busy and no cancel is pending yet, so repeated calls do not raise the
        ''' abort notification twice. If DoWork already finished, the auto-reset signal stays set
        ''' and WaitOne returns at once. Calling CancelSync from inside the work delegate would wait
        ''' for a signal that only that same thread's Finally block sets.
        ''' </summary>
        Private Sub DoCancel(ByVal vSync As Boolean)
            If Me.IsBusy AndAlso Not Me.CancellationPending Then
                Me.DoAbortRequested()
                Me._vBackgroundWorker.CancelAsync()
                If vSync AndAlso Me.IsBusy Then
                    Me._vDoWorkEndAutoReset.WaitOne()
                End If
            End If
        End Sub

        Private Sub DoAbortRequested()
            ' The args start with Cancel True, and the result is never read afterwards, so neither
            ' the event handlers nor the delegate can stop the cancellation.
            Dim vCancelEventArgs As New CancelEventArgs(True)
            Me.OnAbortRequested(vCancelEventArgs)
            If Me._vDoAbortRequestedDelegate IsNot Nothing Then Me._vDoAbortRequestedDelegate.Invoke(Me, vCancelEventArgs)
            vCancelEventArgs = Nothing
        End Sub

#End Region

#Region "Event "

#Region "BackgroundWorker "

        ''' <summary>
        ''' Takes a snapshot of whichever thread calls it. In DoWork that is the worker thread; in
        ''' ProgressChanged and RunWorkerCompleted it is the thread chosen by BackgroundWorker's
        ''' synchronization context. PriorityLevel is always stored as Normal.
        ''' </summary>
        Private Sub UpdateThreadExInfo()
            Me._vPriority = Thread.CurrentThread.Priority
            Me._vPriorityLevel = Diagnostics.ThreadPriorityLevel.Normal
            Me._vIsBackground = Thread.CurrentThread.IsBackground
            ' Alive only while the worker is busy; the end of DoWork and the completion store False.
            Me._vIsAlive = Me.IsBusy
        End Sub

        Private Sub _vBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _vBackgroundWorker.DoWork
            Try
                ' Pool threads are reused and a thread's Name can be assigned only once, so a
                ' reused thread keeps the name from its first instance.
                If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = Me.Name
                Me.UpdateThreadExInfo()
                Me.OnDoWork(e)
                ' An OnDoWork subscriber that sets e.Cancel turns it into a worker cancel request,
                ' which then skips the work delegate below.
                If e.Cancel AndAlso Not Me.CancellationPending Then Me._vBackgroundWorker.CancelAsync()
                If Not Me.CancellationPending Then
                    If Me._vDoWorkDelegate IsNot Nothing Then Me._vDoWorkDelegate.Invoke(Me, e)
                End If
            Catch ex As Exception
                ' The exception is recorded and swallowed, so RunWorkerCompleted sees no Error and
                ' the run looks like a normal completion apart from BaseClass.IsError.
                CType(Me.BaseClass, IErrorFunction).SetError(ex, False)
            Finally
                Me.WriteLine("IsAlive=False" & Me.ToString)
                Me._vSleeping = False
                ' Set before the remaining steps, so a CancelSync waiter can resume even though
                ' IsBusy stays True until RunWorkerCompleted.
                Me._vDoWorkEndAutoReset.Set()
                Me.UpdateThreadExInfo()
                Me._vIsAlive = False
                RaiseEvent _EDoWorkEndAutoReset(Me, e)
            End Try
        End Sub

        Private Sub _vBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _vBackgroundWorker.ProgressChanged
            Try
                ' Once BaseClass holds an error, progress notifications are dropped completely.
                If BaseClass.IsError Then Exit Sub
                Me.UpdateThreadExInfo()
                Me.OnProgressChanged(e)
                ' The overridable method and the event still run after a cancel request; only the
                ' progress delegate is skipped.
                If Not Me.CancellationPending Then If Me._vDoProgressDelegate IsNot Nothing Then Me._vDoProgressDelegate.Invoke(Me, e)
            Catch ex As Exception
                ' A failure while handling progress also stops the run, by requesting cancellation
                ' before the error is recorded.
                If Not Me.CancellationPending Then Me.CancelAsync()
                CType(Me.BaseClass, IErrorFunction).SetError(ex, False)
            End Try
        End Sub

        Private Sub _vBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _vBackgroundWorker.RunWorkerCompleted
            Try
                Me.UpdateThreadExInfo()
                ' Reading e.Result on a cancelled run throws InvalidOperationException, so the
                ' Result property stays Nothing after a cancel.
                If Not e.Cancelled Then Me._vResult = e.Result
                Me.OnRunWorkerCompleted(e)
                ' CancellationPending stays True until the next run starts. After a cancelled run
                ' the completion delegate is therefore not called, but the event is still raised.
                If Not Me.CancellationPending Then If Me._vDoRunWorkerCompleted IsNot Nothing Then Me._vDoRunWorkerCompleted.Invoke(Me, e)
            Catch ex As Exception
                CType(Me.BaseClass, IErrorFunction).SetError(ex, False)
            End Try
        End Sub
#End Region

#Region "_EDoWork"
        Public Event _EDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Implements IThreadExEvent._EDoWork
        ''' <summary>
        ''' Runs on the worker thread, so subscribers must not touch UI objects directly.
        ''' </summary>
        Protected Overridable Sub OnDoWork(ByVal e As DoWorkEventArgs)
            If Debug.Enabled_Threading Then Me.WriteLine(MethodBase.GetCurrentMethod.Name & Me.ToString)
            RaiseEvent _EDoWork(Me, e)
        End Sub

        Private Sub IThreadExEvent_OnDoWork(ByVal e As DoWorkEventArgs) Implements IThreadExEvent.OnDoWork
            Me.OnDoWork(e)
        End Sub
#End Region

#Region "_EProgressChanged"
        Public Event _EProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements IThreadExEvent._EProgressChanged
        Protected Overridable Sub OnProgressChanged(ByVal e As Global.System.ComponentModel.ProgressChangedEventArgs)
            RaiseEvent _EProgressChanged(Me, e)
        End Sub

        Private Sub IThreadExEvent_OnProgressChanged(ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements IThreadExEvent.OnProgressChanged
            Me.OnProgressChanged(e)
        End Sub
#End Region

#Region "_EAbortRequested"
        Public Event _EAbortRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Implements IThreadExEvent._EAbortRequested
        Protected Overridable Sub OnAbortRequested(ByVal e As CancelEventArgs)
            If Debug.Enabled_Threading Then Me.WriteLine(MethodBase.GetCurrentMethod.Name & Me.ToString)
            RaiseEvent _EAbortRequested(Me, e)
        End Sub

        Private Sub IThreadExEvent_OnAbortRequested(ByVal e As CancelEventArgs) Implements IThreadExEvent.OnAbortRequested
            Me.OnAbortRequested(e)
        End Sub
#End Region

#Region "_ERunWorkerCompleted"
        Public Event _ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements IThreadExEvent._ERunWorkerCompleted
        ''' <summary>
        ''' An override that does not call this base method also skips the deferred DoDispose that
        ''' follows a Dispose made while busy.
        ''' </summary>
        Protected Overridable Sub OnRunWorkerCompleted(ByVal e As Global.System.ComponentModel.RunWorkerCompletedEventArgs)
            If Debug.Enabled_Threading Then
                With Me.BaseClass.StopwatchID
                    Me.WriteLine(MethodBase.GetCurrentMethod.Name & Me.ToString)
                End With
            End If
            RaiseEvent _ERunWorkerCompleted(Me, e)
            ' Completes the disposal that Dispose deferred while the worker was busy.
            If Me.IsDisposing Then Me.DoDispose()
        End Sub

        Private Sub IThreadExEvent_OnRunWorkerCompleted(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements IThreadExEvent.OnRunWorkerCompleted
            Me.OnRunWorkerCompleted(e)
        End Sub
#End Region

#End Region

#Region "Properties "

        Public Overridable ReadOnly Property ThreadEx As IThreadEx
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property BaseClass As IBaseClass Implements IThreadEx.BaseClass
            Get
                Return Me._vBaseClass
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base property so that it can be overridden in subclasses. Calls made through
        ''' a base-typed reference still reach the base member.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        Public ReadOnly Property IsDisposing As Boolean Implements IThreadEx.IsDisposing
            Get
                Return Me._vIsDisposing
            End Get
        End Property

        Public Overridable ReadOnly Property CancellationPending As Boolean Implements IThreadExProperty.CancellationPending
            Get
                Return Me._vBackgroundWorker.CancellationPending
            End Get
        End Property

        Public Overridable ReadOnly Property IsBackground As Boolean Implements IThreadExProperty.IsBackground
            Get
                Return Me._vIsBackground
            End Get
        End Property

        Public Overridable ReadOnly Property IsBusy As Boolean Implements IThreadExProperty.IsBusy
            Get
                Return Me._vBackgroundWorker.IsBusy
            End Get
        End Property

        Public Overridable ReadOnly Property ID As String Implements IThreadExProperty.ID
            Get
                Return CStr(Me._vID)
            End Get
        End Property

        Public Overridable ReadOnly Property Name As String Implements IThreadExProperty.Name
            Get
                Return Me.GetType.Name & CStr(Me._vID)
            End Get
        End Property

        Public Overridable ReadOnly Property Priority As System.Threading.ThreadPriority Implements IThreadExProperty.Priority
            Get
                Return Me._vPriority
            End Get
        End Property

        Public Overridable ReadOnly Property PriorityLevel As System.Diagnostics.ThreadPriorityLevel Implements IThreadExProperty.PriorityLevel
            Get
                Return Me._vPriorityLevel
            End Get
        End Property

        ''' <summary>
        ''' Derived live from the worker: busy with a cancel pending gives StopRequested, busy
        ''' without one gives Running, and idle gives Stopped.
        ''' </summary>
        Public Overridable ReadOnly Property State As System.Threading.ThreadState Implements IThreadExProperty.State
            Get
                If Me.IsBusy Then
                    If Me.CancellationPending Then
                        Return Threading.ThreadState.StopRequested
                    Else
                        Return Threading.ThreadState.Running
                    End If
                Else
                    Return Threading.ThreadState.Stopped
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the cached flag from UpdateThreadExInfo rather than querying the worker, so it
        ''' can differ from IsBusy between updates.
        ''' </summary>
        Public Overridable ReadOnly Property IsAlive As Boolean Implements IThreadExProperty.IsAlive
            Get
                Return Me._vIsAlive
            End Get
        End Property

        ''' <summary>
        ''' Delegates to BaseClass, so it returns whatever error was last recorded there, including
        ''' errors from the handlers above.
        ''' </summary>
        Public ReadOnly Property Exception As Exception Implements IThreadExProperty.Exception
            Get
                Return Me.BaseClass.ErrorException
            End Get
        End Property

        Public ReadOnly Property IsError As Boolean Implements IThreadExProperty.IsError
            Get
                Return Me.BaseClass.IsError
            End Get
        End Property

        ''' <summary>
        ''' Nothing until a run completes without cancellation, and cleared again when the next run
        ''' starts.
        ''' </summary>
        Public ReadOnly Property Result As Object Implements IThreadExProperty.Result
            Get
                Return Me._vResult
            End Get
        End Property

        ''' <summary>
        ''' True only inside the Sleep loop. It is also cleared when DoWork ends.
        ''' </summary>
        Public ReadOnly Property Sleeping As Boolean Implements IThreadExProperty.Sleeping
            Get
                Return Me._vSleeping
            End Get
        End Property

#End Region

    End Class
End Namespace
