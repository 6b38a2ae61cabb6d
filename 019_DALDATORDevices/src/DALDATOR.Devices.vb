' Runs a background loop that keeps calling DoEvents on a device or on a device collection, keeps
' a list of pending parameter requests, and holds serial port settings. A DoEventsGenerator is
' bound to either one Device or one DeviceCollection. The collection's events start the loop after
' a connect or a finished discovery, and stop it when a discovery begins. TryRunDoEventThread
' queues DoEventThread on the thread pool, which calls DoEvents until Cancel turns True; its
' Finally block resets the thread state, raises Stopped and completes any dispose that
' DisposeAsync or Dispose had to defer. DoEventQueueCollection merges duplicate requests and only
' marks removed ones invalid until CleanUp drops them, while Settings carries the connection
' values and opens or closes the named port.
Imports System.CodeDom
Imports System.ComponentModel
Imports DALDATOR.API.Discover
Imports System.Threading
Imports System.Resources
Imports DALDATOR.API.Devices.Devices
Imports DALDATOR.API.Devices
Imports DALDATOR.API.Port
Imports DALDATOR.API.Parameter
Imports DALDATOR.APN
Imports System.Windows.Forms
Imports DALDATOR.Interfaces
Imports DALDATOR.API
''' <summary>
''' Klasse für Port DoEventGenerator
''' </summary>
<DebuggerDisplay("{ToString}")>
<Serializable>
Public Class DoEventsGenerator
    Implements Interfaces.IDisposable
    Implements IDoEventsGenerator

    ''' <summary>
    ''' Per defintion all RUNNING THREAD are listet .. SO we have a global overview
    ''' </summary>
    Public Shared RunningThreads As List(Of System.Threading.Thread) = New List(Of System.Threading.Thread)

    ''' <summary>
    ''' Is Dispose pending
    ''' </summary>
    ''' <remarks>DisposeAsync sets this true</remarks>
    Private _disposerequired As Boolean


#Region " Disposing "

    ''' <summary>
    ''' _isdisposing mirrors the last disposing argument given to Dispose(Boolean). _isdisposed
    ''' turns True at the end of every Dispose call, even while the loop thread is still stopping.
    ''' </summary>
    Private _isdisposing As Boolean
    Private _isdisposed As Boolean

    ''' <summary>
    ''' Dispose - Asynchron - Component.Dispose would freeze the UI (until all DoEvent Interactions complete)
    ''' </summary>
    Public Overridable Function DisposeAsync() As Boolean Implements Interfaces.IDisposable.DisposeAsync

        ' While a loop is running or queued, the dispose is deferred: the stop flag is set, and
        ' Me_Stopped disposes the owner once DoEventThread exits. Returns True in that case, so
        ' the caller knows the dispose has not happened yet. False means the owner was disposed
        ' synchronously.
        If DoEventThreadRunning Then

            _disposerequired = True
            StopDoEventThread()
            DisposeAsync = True

        Else

            DisposeParent()
            DisposeAsync = False

        End If

    End Function

    ''' <summary>
    ''' Raised from the Finally block of DoEventThread, after the thread fields are reset. It acts
    ''' only when DisposeAsync asked for the deferred dispose.
    ''' </summary>
    Private Sub Me_Stopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Stopped
        If _disposerequired Then
            Me.DisposeParent()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the owner, not this generator. The collection wins when both are set, and the owner
    ''' is skipped when it already reports disposing or disposed, so it is not disposed a second
    ''' time.
    ''' </summary>
    Friend Sub DisposeParent()

        Dim objecttodispose As Interfaces.IDisposable = Nothing

        If Not Me.DeviceCollection Is Nothing Then
            objecttodispose = Me.DeviceCollection
        ElseIf Not Me.Device Is Nothing Then
            objecttodispose = Me.Device
        End If

        If Not objecttodispose Is Nothing AndAlso Not objecttodispose.IsDisposing AndAlso Not objecttodispose.IsDisposed Then
            objecttodispose.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' These handlers fire only for a generator built on a DeviceCollection, because _devices is
    ''' the only WithEvents field. After a connect or a finished discovery the loop is started
    ''' again; TryRunDoEventThread ignores the call when a loop already exists or is queued.
    ''' </summary>
    Private Sub _devices_Connected(sender As Object, e As ConnectedEventArgs) Handles _devices.Connected
        Me.TryRunDoEventThread()
    End Sub

    Private Sub _devices_DiscoverCompleted(sender As Object, e As DiscoverCompletedEventArgs) Handles _devices.DiscoverCompleted
        Me.TryRunDoEventThread()
    End Sub

    ''' <summary>
    ''' Discovery must not overlap with the loop, so the loop is stopped and the handler waits up to
    ''' 1000 ms for it to end. When the handler runs on the loop thread itself, it returns without
    ''' waiting.
    ''' </summary>
    Private Sub _devices_DiscoverBegin(sender As Object, e As DiscoverBeginEventArgs) Handles _devices.DiscoverBegin
        Me.StopDoEventThreadAndWait(1000)
    End Sub


    ''' <summary>
    ''' Device is preferred here, while DisposeParent and DebugLine prefer DeviceCollection;
    ''' SetDeviceCollection clears the device, so normally only one is set. Example: a running
    ''' generator for a collection prints "Running for " followed by the collection's text.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim dev As IDoEventsGenerator
        If Not Me.Device Is Nothing Then
            dev = Me.Device
        ElseIf Not Me.DeviceCollection Is Nothing Then
            dev = Me.DeviceCollection
        Else
            dev = Nothing
        End If

        If dev Is Nothing Then
            ToString = MyBase.ToString
        Else
            If Me.DoEventThreadRunning Then
                ToString = String.Format("Running for {0}", dev.ToString)
            Else
                ToString = String.Format("Stopped for {0}", dev.ToString)
            End If
        End If

    End Function

    ''' <summary>
    ''' Is Device Disposing
    ''' </summary>
    ''' <remarks>Component.Dispose(disposing as Boolean) will ste IsDisposing = disposing</remarks>
    Public Overridable ReadOnly Property IsDisposing As Boolean Implements Interfaces.IDisposable.IsDisposing
        <DebuggerNonUserCode()> Get
            Return _isdisposing
        End Get
    End Property

    ''' <summary>
    ''' Is Dipose already done
    ''' </summary>
    ''' <remarks>Component.Dispose(disposing as Boolean) will set IsDisposed = true at the end of the function</remarks>
    Public Overridable ReadOnly Property IsDisposed As Boolean Implements Interfaces.IDisposable.IsDisposed
        <DebuggerNonUserCode()> Get
            Return _isdisposed
        End Get
    End Property

    ''' <summary>
    ''' Sets _isdisposed even when the loop is still alive. The loop's Finally block then sees
    ''' IsDisposed and calls DisposeElements itself. When no loop exists, the elements are cleared
    ''' at once. Called with False, only the two flags change.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        Me.DebugLine(".Dispose() ...")

        Me._isdisposing = disposing

        If Not Me.IsDisposed Then

            ''' 1. Dispose Managed Resources
            If disposing Then

                If Me.DoEventThreadRunning Then
                    Me.StopDoEventThread()
                Else
                    Me.DisposeElements()
                End If

            End If

            ''' 2. Dispose Unmanaged Resources

        End If

        Me._isdisposed = True

    End Sub

    ''' <summary>
    ''' Drops the device reference and resets the thread, exception and pending fields. The
    ''' DeviceCollection reference and its event wiring stay in place.
    ''' </summary>
    Private Sub DisposeElements()

        Me.SetDevice = Nothing
        Me.SetDevice = Nothing
        Me._doeventsthread = Nothing
        Me._doeventsthreadexception = Nothing
        Me._doeventsthreadpending = False

    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised after each DoEvents pass that reached the owner, with Nothing as args, on whatever
    ''' thread called DoEvents (normally the loop thread). Handlers that touch UI controls must
    ''' marshal the call themselves.
    ''' </summary>
    <Serializable()> Public Delegate Sub DoEventRaisedEventHandler(ByVal sender As Object, ByVal e As SourceObjectEventArgs)
    ''' <summary>
    ''' Event: Is raised when a DoEvent is cycling
    ''' </summary>
    Public Event DoEventRaised As DoEventRaisedEventHandler

    ''' <summary>
    ''' Started and Stopped are raised on the loop thread, at the start and at the end of
    ''' DoEventThread. Stopped also drives the deferred dispose in Me_Stopped.
    ''' </summary>
    <Serializable()> Public Delegate Sub StartedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Started As StartedEventHandler

    <Serializable()> Public Delegate Sub StoppedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Stopped As StoppedEventHandler

#End Region

    ''' <summary>
    ''' _doeventsthread is the pool thread currently inside DoEventThread. _doeventsthreadpending
    ''' covers the gap between queueing and that thread starting. Once a failed loop sets
    ''' _doeventsthreadexception, every later TryRunDoEventThread call returns early; within this
    ''' class only DisposeElements clears it.
    ''' </summary>
    Friend _doeventsthread As System.Threading.Thread
    Friend _doeventsthreadpending As Boolean
    Friend _doeventsthreadexception As Exception

    Public Sub New(ByVal device As Device)
        Me.SetDevice = device
    End Sub
    ''' <summary>
    ''' Assigning the collection also clears the device and, through WithEvents, hooks the
    ''' collection's Connected and Discover events to the handlers above.
    ''' </summary>
    Public Sub New(ByVal devices As DeviceCollection)
        Me.SetDeviceCollection = devices
    End Sub

    Public Overridable Sub TryRunDoEventThread() Implements IDoEventsGenerator.TryRunDoEventThread

        ' The checks and the pending flag run under one lock, so two concurrent callers cannot
        ' both queue a thread. A loop that ended with an exception is never restarted, and without
        ' an owner there is nothing to loop over.
        SyncLock Me
            ''' Start a New DoEvent-Thread only when ...
            ''' 1. there is no other DoEvent-Thread running
            ''' 2. and no other DoEvent-Thread is pending
            If Me.DoEventsObject Is Nothing Then
                Return
            ElseIf Me._doeventsthreadpending Then
                Return
            ElseIf Not Me._doeventsthreadexception Is Nothing Then
                Return
            ElseIf Not Me._doeventsthread Is Nothing Then
                Return
            End If


            ' Set before queueing, so DoEventThreadRunning reports True at once and a second call
            ' returns early. DoEventThread clears it once it owns the thread.
            Me._doeventsthreadpending = True
            ThreadPool.QueueUserWorkItem(AddressOf Me.DoEventThread)

        End SyncLock
    End Sub

    Public Overridable Sub StopDoEventThread() Implements IDoEventsGenerator.StopDoEventThread
        ' Only sets a flag. Cancel reads it, so the loop ends after the current DoEvents pass
        ' returns. When no loop is running or queued, nothing happens.
        If Me.DoEventThreadRunning Then
            Me._stop_required = True
            Me.DebugLine(".StopDoEventThread()")
        End If
    End Sub

    Public Overridable Sub StopDoEventThreadAndWait(ByVal tout As Integer) Implements IDoEventsGenerator.StopDoEventThreadAndWait

        If Me.DoEventThreadRunning Then
            Me.DebugLine(".StopDoEventThreadAndWait({0})", tout.ToString)

            Me.StopDoEventThread()

            ' Waiting here would block the very thread that has to see the flag and leave the
            ' loop, so the call returns at once.
            If Thread.CurrentThread Is Me._doeventsthread Then
                ''' No Wait ...
                ''' DoEventThread is Stopping itself ...
            Else

                ' Polls every 10 ms until the loop ends or the timeout passes. Reaching the
                ' timeout is not an error, and the method returns silently either way. Example:
                ' tout=1000 allows about 100 polls.
                Dim Waituntil As DateTime = DateTime.Now.AddMilliseconds(tout)
                Do While Me.DoEventThreadRunning

                    Thread.Sleep(10)
                    If DateTime.Compare(DateTime.Now, Waituntil) > 0 Then
                        Exit Do
                    End If

                Loop

            End If

        End If

    End Sub


    ''' <summary>
    ''' DoEvent ensures that Pending Operations (such as read/write on port or Console Updates) Executes DURING LOOPS ...
    ''' </summary>
    Protected Friend Overridable Sub DoEvents()
        ' Without an owner the call does nothing and no event is raised.
        If Not Me.DoEventsObject Is Nothing Then

            If Not Me.DeviceCollection Is Nothing Then
                ''' Do not execute DoEvents when Discover is running ...
                ''' Do not execute DoEvents when LoadFromStream is Running ...
                If Me.DeviceCollection.DiscoverRunning OrElse Me.DeviceCollection.LoadFromStreamRunning Then
                    ' While the collection is discovering or loading, each pass is skipped.
                    ' _discoverrunning remembers the pause, so the debug line is written once per
                    ' pause and not on every pass.
                    If Not Me._discoverrunning Then
                        Me.DebugLine(".DoEvent() Pending ...")
                    End If
                    Me._discoverrunning = True
                    Return

                End If

            End If
            ' On the first pass after such a pause, the marker is cleared and the pass waits 10 ms
            ' before pumping the owner again.
            If Me._discoverrunning Then
                Me._discoverrunning = False
                Thread.Sleep(10)
            End If

            ''' <remarks>
            ''' DoEvents():
            '''     Executes ALL PendingOperations
            '''         that are queued ...
            '''     Remember to AvoidLoops
            '''         wrap them in a try{}finally{}
            Me.DoEventsObject.DoEvents()
            ' Raised only when the owner's DoEvents returned normally. An exception from it
            ' propagates to DoEventThread and ends the loop.
            RaiseEvent DoEventRaised(Me, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Explicit interface member that forwards to the overridable DoEvents, so overrides also serve
    ''' callers that use the interface.
    ''' </summary>
    Private Sub IDoEventsGenerator_DoEvents() Implements IDoEventsGenerator.DoEvents
        Me.DoEvents()
    End Sub

#Region " Shared Values "

    Private _discoverrunning As Boolean = False

    ''' <summary>
    ''' Prefixes the message with the owner's text, collection first. func is a composite format
    ''' string filled from args. Example: DebugLine(".StopDoEventThreadAndWait({0})", "1000") logs
    ''' "&lt;owner&gt; ### .StopDoEventThreadAndWait(1000)". With no owner, ToString supplies the
    ''' prefix, and it then returns the base text.
    ''' </summary>
    Friend Sub DebugLine(func As String, ParamArray args As String())

        If Not Me.DeviceCollection Is Nothing Then

            MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Filter7, "{0} ### {1}", Me.DeviceCollection.ToString, String.Format(func, args))
        ElseIf Not Me.Device Is Nothing Then

            MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Filter7, "{0} ### {1}", Me.Device.ToString, String.Format(func, args))
        Else
            MyLogger.DllApiDebugger.WriteLine(MyLogger.DllApiDebugger.Filter.Filter7, "{0} ### {1}", ToString, String.Format(func, args))
        End If

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Is a Thread Running
    ''' </summary>
    Public Overridable ReadOnly Property DoEventThreadRunning As Boolean Implements IDoEventsGenerator.DoEventThreadRunning
        <DebuggerNonUserCode()> Get
            ' True from the moment a thread is queued until the Finally block of DoEventThread
            ' clears the thread field, so the start-up gap counts as running.
            Return Not Me._doeventsthread Is Nothing OrElse Me._doeventsthreadpending
        End Get
    End Property

    Private _device As Device
    Public Overridable ReadOnly Property Device As Device
        <DebuggerNonUserCode()> Get
            Return Me._device
        End Get
    End Property
    Protected Overridable WriteOnly Property SetDevice As Device
        <DebuggerNonUserCode()> Set(value As Device)
            If Me._device Is value Then
            Else
                Me._device = value
            End If
        End Set
    End Property

    Private WithEvents _devices As DeviceCollection
    Public Overridable ReadOnly Property DeviceCollection As DeviceCollection
        <DebuggerNonUserCode()> Get
            Return Me._devices
        End Get
    End Property
    ''' <summary>
    ''' Changing the collection clears the device, so the generator keeps a single owner. Because
    ''' _devices is WithEvents, the new collection's events reach the handlers above and the old
    ''' one's no longer do.
    ''' </summary>
    Protected Overridable WriteOnly Property SetDeviceCollection As DeviceCollection
        <DebuggerNonUserCode()> Set(value As DeviceCollection)

            If Me._devices Is value Then
            Else
                Me._devices = value
                Me.SetDevice = Nothing
            End If

        End Set
    End Property

    ''' <summary>
    ''' Chooses what DoEvents is actually called on. A device that belongs to a collection defers to
    ''' that collection. Example: a generator for such a device calls the collection's DoEvents, not
    ''' the device's.
    ''' </summary>
    Public Overridable ReadOnly Property DoEventsObject As IDoEventsGenerator
        <DebuggerNonUserCode()> Get
            If Me.Device Is Nothing AndAlso Me.DeviceCollection Is Nothing Then
                Return Nothing
            ElseIf Not Me.Device Is Nothing Then
                If Not Me.Device.DeviceCollection Is Nothing Then
                    Return Me.Device.DeviceCollection
                Else
                    Return Me.Device
                End If
            ElseIf Not Me.DeviceCollection Is Nothing Then
                Return Me.DeviceCollection
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Is a Cancel Request signalized
    ''' </summary>
    Protected Overridable ReadOnly Property Cancel As Boolean
        <DebuggerNonUserCode()> Get

            ' Evaluated before every DoEvents pass. Dispose and stop requests win over everything
            ' else. A running discovery keeps the loop alive even if the collection is disposed,
            ' and the loop keeps spinning through skipped passes meanwhile. Any path that ends
            ' without a Return yields False, so an owner that is still alive keeps the loop going.
            If Me._disposerequired Then
                Return True

            ElseIf Me._stop_required Then
                Return True

            ElseIf Not Me.DeviceCollection Is Nothing Then
                If Me.DeviceCollection.DiscoverRunning Then
                    Return False

                ElseIf Me.DeviceCollection.IsDisposed Then
                    Return True

                End If

            ElseIf Not Me.Device Is Nothing Then

                If Me.Device.IsDisposed Then
                    Return True
                End If

            Else

                Return False

            End If

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Counts loop threads of every generator, because RunningThreads is shared by all instances.
    ''' </summary>
    Public Shared ReadOnly Property StillLive As Boolean
        <DebuggerNonUserCode()> Get
            Return RunningThreads.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Polls every 10 ms until no generator loop is registered or tout milliseconds pass. It only
    ''' waits; it does not stop or abort any thread itself.
    ''' </summary>
    Public Shared Sub WaitUntilAllThreadsAborted(ByVal tout As Integer)

        Dim Waituntil As DateTime = DateTime.Now.AddMilliseconds(tout)
        Do While StillLive

            Thread.Sleep(10)

            If DateTime.Compare(DateTime.Now, Waituntil) > 0 Then
                Exit Do
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Set by StopDoEventThread and read through Cancel. It is reset each time a new loop starts.
    ''' </summary>
    Private _stop_required As Boolean
    Protected Overridable Sub DoEventThread()

        Try

            ' Guard against a second loop on the same generator. The throw lands in the Catch
            ' below, which stores the exception, and that blocks later TryRunDoEventThread calls.
            If Not Me._doeventsthread Is Nothing Then
                Throw New Exception(String.Format("{0} is running", System.Reflection.MethodBase.GetCurrentMethod.Name))
            End If

            Me._doeventsthread = System.Threading.Thread.CurrentThread
            Me._doeventsthread.Priority = ThreadPriority.Highest
            ' A pool thread keeps the name of an earlier loop; Thread.Name can be set only once.
            If Me._doeventsthread.Name Is Nothing Then Me._doeventsthread.Name = String.Format("{0}.{1}()", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Both flags are cleared only after _doeventsthread is set, so DoEventThreadRunning
            ' stays True through the hand-over. A stop requested while the thread was only queued
            ' is discarded here.
            Me._doeventsthreadpending = False
            Me._stop_required = False


            ' Registered in the shared list so StillLive and WaitUntilAllThreadsAborted can see
            ' it. The Contains check avoids a duplicate entry.
            If Not RunningThreads.Contains(_doeventsthread) Then RunningThreads.Add(_doeventsthread)

            RaiseEvent Started(Me, EventArgs.Empty)

            Me.DebugLine("DoEventThread() Running ...")

            ' Each pass pumps the owner once. Cancel is checked before every pass, so a stop takes
            ' effect after the current pass returns.
            Do Until Me.Cancel

                Me.DoEvents()

            Loop

        Catch ex As Threading.ThreadAbortException
            ''' Do nothing
            ''' Thread was Aborted ...

        Catch ex As Exception

            ' Storing the exception keeps TryRunDoEventThread from starting this loop again. The
            ' error goes to the owner's HandleException, collection first, or to
            ' Py.HandleException when there is no owner.
            Me._doeventsthreadexception = ex

            If Not Me.DeviceCollection Is Nothing Then
                Me.DeviceCollection.HandleException(ex)
            ElseIf Not Me.Device Is Nothing Then
                Me.Device.HandleException(ex)
            Else
                Py.HandleException(Me, ex)
            End If

        Finally

            ' When Dispose ran while the loop was alive, the deferred element cleanup happens
            ' here. Otherwise only the thread field is cleared so that a new loop can start; any
            ' stored exception stays set.
            If Me.IsDisposed Then
                Me.DisposeElements()
            Else
                Me._doeventsthread = Nothing
            End If

            ' The thread is removed before Stopped is raised, so a Stopped handler already finds
            ' it gone from RunningThreads.
            If RunningThreads.Contains(Thread.CurrentThread) Then RunningThreads.Remove(Thread.CurrentThread)
            RaiseEvent Stopped(Me, EventArgs.Empty)

            Me.DebugLine("DoEventThread() STOPPED!")

        End Try

    End Sub

    ''' <summary>
    ''' DoEventsObject returns a Device or a DeviceCollection typed as this interface, so the
    ''' generator can start, stop and pump those owners through the same members it implements
    ''' itself.
    ''' </summary>
    Public Interface IDoEventsGenerator

        ReadOnly Property DoEventThreadRunning As Boolean

        Sub DoEvents()

        Sub TryRunDoEventThread()
        Sub StopDoEventThread()
        Sub StopDoEventThreadAndWait(tout As Integer)

    End Interface

    ''' <summary>
    ''' An owner of a loop (DeviceCollection) that reports the diagnosis events of its queue.
    ''' </summary>
    Public Interface IDoEventsGeneratorObject
        Sub RaiseEventQueued(e As RaiseEventArgs)
        Sub RaiseEventRaised(e As RaiseEventArgs)
        Sub RaiseEventRaising(e As RaiseEventArgs)
        Sub RaiseEventModeChanged(e As EventArgs)
    End Interface

End Class


''' <summary>
''' Klasse für Port DoEventQueue
''' </summary>
<DebuggerDisplay("{ToString}")>
<Serializable()>
Public Class DoEventQueue

    ''' <summary>
    ''' Everything except Valid and Date is set only in the constructor. _thread is the thread that
    ''' created the request, and ToString and the thread properties report it.
    ''' </summary>
    Friend _queuetype As DoEventQueueType
    Private _thread As System.Threading.Thread
    Private _paramname As String
    Private _paramprop As API.Parameter.Parameter.ParameterProperty
    Private _newvalue As String
    Private _runfunctionname As String
    Private _runfunctionargs() As String
    ''' <summary>
    ''' Soft-delete flag. The collection marks entries False instead of removing them, and Add sets
    ''' a matching entry back to True.
    ''' </summary>
    Private _valid As Boolean = False

    Public [Date] As DateTime
    Public Overrides Function ToString() As String

        Dim type As String
        Dim value As String
        ' Only three types get their own label; ReadParameterProperty, RunFunction and any other
        ' type print as ReadParameter followed by the parameter property. Example: writing "5" to
        ' parameter X from a thread named T gives "id=T, WriteParameter (X, 5)"; an unnamed thread
        ' shows its ManagedThreadId instead.
        If Me.PresentParameterRequired Then
            type = "PresentParameter"
            value = Nothing
        ElseIf Me.WriteParameterValueRequired Then
            type = "WriteParameter"
            value = Me.NewValue
        ElseIf Me.ReadParameterUnmaskedRequired Then
            type = "ReadParameterUnmasked"
            value = Nothing
        Else
            type = "ReadParameter"
            value = Me.ParameterProperty.ToString
        End If
        If value Is Nothing Then
        Else
            value = String.Format(", {0}", value)
        End If

        ToString = String.Format("id={1}, {0} ({2}{3})", type, IIf(String.IsNullOrEmpty(Me.Thread.Name), Me.Thread.ManagedThreadId, Me.Thread.Name), Me.ParameterName, value)
        If Not Me.Valid Then
            ToString &= " <NotValid>"
        End If
    End Function

    ''' <summary>
    ''' Captures the calling thread and the current time, and starts as Valid. The runfunctionargs
    ''' array reference is stored as passed.
    ''' </summary>
    Public Sub New(ByVal queuetype As DoEventQueueType, ByVal paramname As String, ByVal paramprop As DALDATOR.API.Parameter.Parameter.ParameterProperty, ByVal newvalue As String, ByVal runfunctionname As String, ParamArray runfunctionargs() As String)
        Me._queuetype = queuetype
        Me._thread = System.Threading.Thread.CurrentThread
        Me._paramname = paramname
        Me._paramprop = paramprop
        Me._newvalue = newvalue
        Me._runfunctionname = runfunctionname
        Me._runfunctionargs = runfunctionargs
        Me.Valid = True
        Me.Date = Now
    End Sub

    ''' <summary>
    ''' Equality looks only at parameter name, property and new value. Queue type, thread, function
    ''' name and Valid are ignored, so two requests of different types with equal parameter fields
    ''' compare equal. Two Nothing operands are equal; a single Nothing is not.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal queue1 As DoEventQueue, ByVal queue2 As DoEventQueue) As Boolean

        If queue1 Is Nothing AndAlso queue2 Is Nothing Then
            Return True
        ElseIf Not queue1 Is Nothing AndAlso queue2 Is Nothing Then
            Return False
        ElseIf Not queue2 Is Nothing AndAlso queue1 Is Nothing Then
            Return False
        Else
            Return queue1.ParameterName = queue2.ParameterName AndAlso queue1.ParameterProperty = queue2.ParameterProperty AndAlso queue1.NewValue = queue2.NewValue

        End If

    End Operator

    Public Overloads Shared Operator <>(ByVal queue1 As DoEventQueue, ByVal queue2 As DoEventQueue) As Boolean
        Return Not queue1 = queue2
    End Operator

    Public Overridable ReadOnly Property Thread As System.Threading.Thread
        <DebuggerNonUserCode()> Get
            Return Me._thread
        End Get
    End Property
    Public Overridable ReadOnly Property ManagedThreadId As Integer
        <DebuggerNonUserCode()> Get
            If Me._thread Is Nothing Then
                Return 0
            Else
                Return Me._thread.ManagedThreadId
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property IsBackgroundThread As Boolean
        <DebuggerNonUserCode()> Get
            If Me._thread Is Nothing Then
                Return False
            Else
                Return Me._thread.IsBackground
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property ParameterName As String
        <DebuggerNonUserCode()> Get
            Return Me._paramname
        End Get
    End Property
    Public Overridable ReadOnly Property ParameterProperty As API.Parameter.Parameter.ParameterProperty
        <DebuggerNonUserCode()> Get
            Return Me._paramprop
        End Get
    End Property
    Public Overridable ReadOnly Property NewValue As String
        <DebuggerNonUserCode()> Get
            Return Me._newvalue
        End Get
    End Property

    Public Overridable ReadOnly Property RunFunctionName As String
        <DebuggerNonUserCode()> Get
            Return Me._runfunctionname
        End Get
    End Property
    Public Overridable ReadOnly Property RunFunctionArgs As [String]()
        <DebuggerNonUserCode()> Get
            Return Me._runfunctionargs
        End Get
    End Property
    ''' <summary>
    ''' Each ...Required property tests _queuetype against one DoEventQueueType value, so at most
    ''' one of the five is True for a given entry.
    ''' </summary>
    Public Overridable ReadOnly Property RunFunctionRequired As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._queuetype = DoEventQueueType.RunFunction
        End Get
    End Property
    Public Overridable ReadOnly Property WriteParameterValueRequired As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._queuetype = DoEventQueueType.WriteParameterValue
        End Get
    End Property
    Public Overridable ReadOnly Property ReadParameterPropertyRequired As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._queuetype = DoEventQueueType.ReadParameterProperty
        End Get
    End Property
    Public Overridable ReadOnly Property PresentParameterRequired As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._queuetype = DoEventQueueType.PresentParameter
        End Get
    End Property
    Public Overridable ReadOnly Property ReadParameterUnmaskedRequired As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._queuetype = DoEventQueueType.ReadParameterPropertyUnmasked
        End Get
    End Property
    Public Overridable ReadOnly Property DoEventQueueType As DoEventQueueType
        <DebuggerNonUserCode()> Get
            Return Me._queuetype
        End Get
    End Property

    Public Property Valid() As Boolean
        <DebuggerNonUserCode()> Get
            Return Me._valid
        End Get
        Set(value As Boolean)
            Me._valid = value
        End Set
    End Property
End Class

''' <summary>
''' A list of pending requests. Add merges duplicates into the existing entry, Remove only marks
''' entries invalid, and CleanUp is what actually shrinks the list.
''' </summary>
<DebuggerDisplay("{ToString}")>
<Serializable()>
Public Class DoEventQueueCollection
    Inherits List(Of DoEventQueue)

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("({0}) Queues", Me.Count)
    End Function

    ''' <summary>
    ''' Returns the index of the first match, or -1. A queuetype of -1 matches any type, which the
    ''' Remove overload relies on. Example: with entries [Write X=5, Write X=7],
    ''' IndexOf(WriteParameterValue, "X", p, "7", ...) returns 1. This method takes no lock itself;
    ''' Add calls it while holding one.
    ''' </summary>
    Public Overloads Function IndexOf(ByVal queuetype As DoEventQueueType, ByVal paramname As String, ByVal paramproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty, ByVal newvalue As String, ByVal runfunctionname As String, ParamArray runfunctionargs() As String) As Integer
        For index As Integer = 0 To Me.Count - 1 Step 1

            ' If(a, True, b) acts as a short-circuit Or: either the entry's type matches, or the
            ' wildcard -1 was passed.
            If If(Me.Item(index)._queuetype = queuetype, True, queuetype = -1) Then

                ' RunFunction entries match on name alone, and arguments are not compared.
                If Me.Item(index).RunFunctionRequired AndAlso Me.Item(index).RunFunctionName = runfunctionname Then

                    Return index

                ElseIf Not Me.Item(index).RunFunctionRequired AndAlso Me.Item(index).ParameterName = paramname AndAlso Me.Item(index).ParameterProperty = paramproperty AndAlso Me.Item(index).NewValue = newvalue Then
                    Return index

                End If
            End If

        Next

        Return -1
    End Function

    Public Function CleanUp() As Boolean

        ' Removes the first Nothing or invalid entry and restarts the scan, since removal
        ' shifts the indices. Recursion depth equals the number of such entries, and the
        ' result is True if anything was removed. Takes the lock Add takes.
        SyncLock Me
            For index As Integer = 0 To Me.Count - 1 Step 1
                If Me.Item(index) Is Nothing OrElse Me.Item(index).Valid = False Then
                    ' MyBase.Remove is the List removal, so it bypasses this class's soft Remove
                    ' overloads.
                    MyBase.Remove(Me.Item(index))
                    CleanUp()
                    Return True
                End If

            Next
        End SyncLock

        Return False

    End Function

    Public Overloads Sub Add(ByVal queuetype As DoEventQueueType, ByVal paramname As String, ByVal paramproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty, ByVal newvalue As String, ByVal runfunctionname As String, ParamArray runfunctionargs() As String)

        ' Runs under the same lock as CleanUp, so an entry cannot be dropped between the lookup
        ' and its revival. A matching entry, even one already marked invalid, is revived instead
        ' of being added twice, and it keeps its original thread and Date.
        SyncLock Me

            Dim index As Integer = Me.IndexOf(queuetype, paramname, paramproperty, newvalue, runfunctionname, runfunctionargs)


            If index > -1 Then
                Me.Item(index).Valid = True
                Exit Sub
            End If

            MyBase.Add(New DoEventQueue(queuetype, paramname, paramproperty, newvalue, runfunctionname, runfunctionargs))

        End SyncLock

    End Sub

    ''' <summary>
    ''' Soft removal: the entry stays in the list with Valid set to False until CleanUp runs.
    ''' Returns True only if the entry was still valid, so a second Remove of the same entry returns
    ''' False. item must not be Nothing.
    ''' </summary>
    Public Overloads Function Remove(ByVal item As DoEventQueue) As Boolean
        Remove = item.Valid
        item.Valid = False
    End Function

    ''' <summary>
    ''' Looks up any queue type through the -1 wildcard and soft-removes the first match. Returns
    ''' False when nothing matches or when the match was already invalid.
    ''' </summary>
    Public Overloads Function Remove(ByVal paramname As String, ByVal paramproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty, ByVal masked As Boolean, ByVal newvalue As String, ByVal runfunctionname As String, ParamArray runfunctioargs() As String) As Boolean
        Dim index As Integer = Me.IndexOf(-1, paramname, paramproperty, newvalue, runfunctionname, runfunctioargs)
        If index > -1 Then
            Return Me.Remove(Me.Item(index))
        Else
            Return False
        End If
    End Function

End Class

''' <summary>
''' Serial connection settings: port name, device address, baud rate, read timeout and sensor
''' address. Equality and copying both use these five values.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString}")>
<DebuggerNonUserCode>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class Settings
    Private _port As String
    Private _devadr As String
    Private _baud As Integer
    Private _senadr As String
    Private _tout As Integer
    ''' <summary>
    ''' Shared default instances: an empty port name or the port name TEMPLATE, with address "00",
    ''' 19200 baud, timeout 1000 and no sensor address.
    ''' </summary>
    Public Shared Empty As Settings = New Settings("", "00", 19200, 1000, "")
    Public Shared Template As Settings = New Settings("TEMPLATE", "00", 19200, 1000, "")

    Public Overrides Function ToString() As String
        Return String.Format("port={0}, devadr={1}, baud={2}, tout={3}, senadr={4}",
                             PortName, DeviceAddress, Baudrate, ReadTimeOut, SensorAddress)
    End Function

    ''' <summary>
    ''' Compares all five values; ReadTimeOut compares as strings because that property is typed
    ''' String. Nothing equals only Nothing.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal s1 As Settings, ByVal s2 As Settings) As Boolean

        If s1 Is Nothing AndAlso s2 Is Nothing Then
            Return True
        ElseIf Not s1 Is Nothing AndAlso s2 Is Nothing Then
            Return False
        ElseIf s1 Is Nothing AndAlso Not s2 Is Nothing Then
            Return False
        Else
            Return s1.Baudrate = s2.Baudrate AndAlso s1.DeviceAddress = s2.DeviceAddress AndAlso s1.PortName = s2.PortName AndAlso s1.ReadTimeOut = s2.ReadTimeOut AndAlso s1.SensorAddress = s2.SensorAddress
        End If

    End Operator
    Public Overloads Shared Operator <>(ByVal s1 As Settings, ByVal s2 As Settings) As Boolean
        Return Not s1 = s2
    End Operator

    ''' <summary>
    ''' The defaults match Settings.Empty apart from the port. The timeout goes through the String
    ''' property, so the Integer is turned into text and then stored as a number again.
    ''' </summary>
    Public Sub New(ByVal port As String, Optional ByVal devadr As String = "00", Optional ByVal baud As Integer = 19200, Optional ByVal tout As Integer = 1000, Optional ByVal senadr As String = "")
        Me.PortName = port
        Me.DeviceAddress = devadr
        Me.SensorAddress = senadr
        Me.Baudrate = baud
        Me.ReadTimeOut = tout
    End Sub
    ''' <summary>
    ''' Copy constructor; settingsinstance must not be Nothing. Copy below builds the same result
    ''' from the current instance.
    ''' </summary>
    Public Sub New(ByVal settingsinstance As Settings)
        Me.New(settingsinstance.PortName, settingsinstance.DeviceAddress, settingsinstance.Baudrate, settingsinstance.ReadTimeOut, settingsinstance.SensorAddress)
    End Sub
    ''' <summary>
    ''' Takes port, address and baud rate from a discovered device, while the sensor address and
    ''' timeout keep their values. The sensor overload changes only the sensor address.
    ''' </summary>
    Public Sub UpdateFromDiscoverFoundEvent(ByVal devset As DALDATOR.API.Discover.DiscoverModule.devset)
        Me.PortName = devset.PortName
        Me.DeviceAddress = devset.Address
        Me.Baudrate = devset.Baudrate
    End Sub
    Public Sub UpdateFromDiscoverFoundEvent(ByVal senset As DALDATOR.API.Discover.DiscoverModule.senset)
        Me.SensorAddress = senset.Address
    End Sub

    Public Overridable Function Copy() As Settings
        Return New Settings(Me.PortName, Me.DeviceAddress, Me.Baudrate, Me.ReadTimeOut, Me.SensorAddress)
    End Function

    ''' <summary>
    ''' The port call reports its outcome as a string. Any result that differs from "" is thrown as
    ''' the exception message, and ClosePort below follows the same rule.
    ''' </summary>
    Public Overridable Sub OpenPort()
        Dim str As String = DALDATOR.API.Port.Port.OpenPort(Me.PortName, 0)
        If str <> "" Then Throw New Exception(str)
    End Sub
    Public Overridable Sub ClosePort()
        Dim str As String = DALDATOR.API.Port.Port.ClosePort(Me.PortName, Nothing, Nothing, 0)
        If str <> "" Then Throw New Exception(str)
    End Sub

    Public Overridable ReadOnly Property PortOpened As Boolean
        <DebuggerNonUserCode()> Get
            Return DALDATOR.API.Port.Port.PortOpened(Me.PortName)
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The order is port, device address, baud rate, timeout and sensor address. The baud rate is
    ''' turned into text by implicit conversion. strarray(4) declares five elements, indices 0 to 4.
    ''' </summary>
    Public Overridable Function ToArray() As String()
        Dim strarray(4) As [String]

        strarray(0) = Me.PortName
        strarray(1) = Me.DeviceAddress
        strarray(2) = Me.Baudrate
        strarray(3) = Me.ReadTimeOut
        strarray(4) = Me.SensorAddress

        Return strarray
    End Function

    Public Overridable Property PortName() As String
        <DebuggerNonUserCode()> Get
            Return _port
        End Get
        Set(value As String)
            Me._port = value
        End Set
    End Property
    Public Overridable Property DeviceAddress() As String
        <DebuggerNonUserCode()> Get
            Return Me._devadr
        End Get
        Set(value As String)
            Me._devadr = value
        End Set
    End Property
    Public Overridable Property Baudrate() As Integer
        <DebuggerNonUserCode()> Get
            Return Me._baud
        End Get
        Set(value As Integer)
            Me._baud = value
        End Set
    End Property
    Public Overridable Property SensorAddress() As String
        <DebuggerNonUserCode()> Get
            Return Me._senadr
        End Get
        Set(value As String)
            Me._senadr = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as String but stored in the Integer _tout, so the setter converts the text and a
    ''' non-numeric value fails with an InvalidCastException. The getter returns the number as text.
    ''' </summary>
    Public Overridable Property ReadTimeOut() As String
        <DebuggerNonUserCode()> Get
            Return Me._tout
        End Get
        Set(value As String)
            Me._tout = value
        End Set
    End Property

End Class
