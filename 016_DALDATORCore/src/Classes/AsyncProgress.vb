' Runs one delegate on a thread-pool thread and reports its lifecycle through events, tracking
' state with CurStatus under a lock. Start moves to StartPending, raises _ProgressBegin (which can
' cancel) and queues asyncMethode. The worker checks that it is still StartPending, moves to
' Running, raises _ProgressBegin a second time and runs the delegate. Errors are stored and raised
' through _Error. The Finally block always ends in Stopped and _ProgressCompleted. Stop aborts the
' captured worker thread, and ReportProgress stores the latest arguments so that Value, Minimum
' and Maximum can be read from outside.
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class AsyncProgress
        Implements IDisposableEx

#Region "Fields"
        ''' <summary>
        ''' Set to True for StartPending and Running and to False only for Stopped. StopPending
        ''' leaves it unchanged, so IsRunning stays True after Stop until the worker's Finally block
        ''' runs.
        ''' </summary>
        Private _isRunning As Boolean
        Private _thread As Thread
        Private _method As ThreadStart
        Private _status As CurStatus = CurStatus.Stopped
        ''' <summary>
        ''' Holds the last arguments passed to ReportProgress. It is cleared when a run ends, after
        ''' which Value, Minimum and Maximum return 0.
        ''' </summary>
        Private _e As ProgressEventArgs
        ''' <summary>
        ''' Number of milliseconds the worker sleeps in Finally before it reports Stopped and raises
        ''' _ProgressCompleted.
        ''' </summary>
        Private _waitTime As Integer
        ''' <summary>
        ''' Guards the check-and-set of _status and _thread in asyncMethode and Stop. This lets Stop
        ''' see either no thread or the thread that is really running.
        ''' </summary>
        Private ReadOnly _syncRoot As New Object

#End Region

#Region "EventsHandler"
        ''' <summary>
        ''' Also handled by this class itself, in AsyncProgress__ProgressReported, which stores the
        ''' arguments in _e.
        ''' </summary>
        Public Event _ProgressReported(ByVal sender As Object, ByVal e As ProgressEventArgs)

        ''' <summary>
        ''' Returns the arguments so the caller can read Cancel after the handlers have run.
        ''' </summary>
        Public Function RaiseProgressBegin() As ComponentModel.CancelEventArgs
            Return Me.OnProgressBegin(New System.ComponentModel.CancelEventArgs)
        End Function
        Public Function RaiseProgressBegin(ByVal e As ComponentModel.CancelEventArgs) As ComponentModel.CancelEventArgs
            Return Me.OnProgressBegin(e)
        End Function
        Protected Overloads Overridable Function OnProgressBegin(ByVal e As System.ComponentModel.CancelEventArgs) As System.ComponentModel.CancelEventArgs
            RaiseEvent _ProgressBegin(Me, e)
            Return e
        End Function
        Public Event _ProgressBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Public Overridable Overloads Sub RaiseProgressCompleted()
            OnProgressCompleted(System.EventArgs.Empty)
        End Sub
        Public Overridable Overloads Sub RaiseProgressCompleted(ByVal e As System.EventArgs)
            OnProgressCompleted(e)
        End Sub
        Protected Overridable Sub OnProgressCompleted(ByVal e As System.EventArgs)
            RaiseEvent _ProgressCompleted(Me, e)
        End Sub
        Public Event _ProgressCompleted(ByVal sender As Object, ByVal e As System.EventArgs)

        Protected Overridable Function OnError(ByVal e As ErrorEventArgs) As ErrorEventArgs
            RaiseEvent _Error(Me, e)
            Return e
        End Function
        Public Event _Error(ByVal sender As Object, ByVal e As ErrorEventArgs)

#End Region

        ''' <summary>
        ''' The delegate is stored once and invoked again on each Start.
        ''' </summary>
        Public Sub New(ByVal method As ThreadStart)
            _method = method
        End Sub


#Region "Properties"

        Private _isDisposed As Boolean
        Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property
#End Region

#Region "Methodes"

        ''' <summary>
        ''' Dispose
        ''' </summary>
        ''' <param name="disposing">true, to dispose</param>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' The disposing branch runs only on the first call; _isDisposed is set on every call.
            If Not _isDisposed Then
                If disposing Then
                    ' Aborts a running worker before the delegate reference is dropped.
                    Me.Stop()
                    _method = Nothing
                    _ex = Nothing
                End If
            End If
            _isDisposed = True
        End Sub
        ''' <summary>
        ''' Because col is ByRef, the caller's variable is set to Nothing after the list is cleared.
        ''' </summary>
        Private Overloads Sub releaseCollection(ByRef col As IList)
            col.Clear()
            col = Nothing
        End Sub
        ''' <summary>
        ''' Dispose
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)

            GC.SuppressFinalize(Me)
        End Sub

        Public Sub Start()
            ' IsRunning is True during StartPending, Running and StopPending, so a second Start
            ' throws until the previous run has reached Stopped.
            If IsRunning Then
                Throw New ThreadStateException("Previous task not finished. Use status to avoid this kind of error.")
            End If

            ' Set before the event is raised, so handlers see StartPending in Status.
            setStateVar(CurStatus.StartPending)
            ' A cancel here returns the state to Stopped without queueing work, and no
            ' _ProgressCompleted is raised.
            If Me.OnProgressBegin(New System.ComponentModel.CancelEventArgs).Cancel Then
                setStateVar(CurStatus.Stopped)
                Exit Sub
            End If
            ' asyncMethode takes no parameter; VB relaxed delegate conversion binds it to
            ' WaitCallback, and the state argument is ignored.
            ThreadPool.QueueUserWorkItem(AddressOf asyncMethode, Nothing)
        End Sub

        Private Sub asyncMethode()
            Try
                SyncLock _syncRoot
                    ' If Stop ran after queueing but before this point, it found no thread and set
                    ' Stopped, so the worker leaves at once. The Finally block still sleeps, sets
                    ' Stopped and raises _ProgressCompleted.
                    If _status <> CurStatus.StartPending Then
                        Exit Sub
                    End If

                    setStateVar(CurStatus.Running)

                    ' Captured inside the lock so that Stop aborts this exact thread.
                    _thread = Thread.CurrentThread
                End SyncLock
                ' The name is the type name followed by the hash code, e.g. "AsyncProgress12345".
                ' A pool thread keeps a name once set, so only an unnamed thread is named.
                If _thread.Name Is Nothing Then
                    _thread.Name = Me.[GetType]().Name & Me.GetHashCode()
                End If

                ' The second begin event, raised on the worker thread. A cancel skips the
                ' delegate, but Finally still raises _ProgressCompleted.
                If Me.OnProgressBegin(New System.ComponentModel.CancelEventArgs).Cancel Then
                    Exit Sub
                End If

                _method()
            Catch e As Exception
                'if e is thread.abort() then dont handle
                If TypeOf e Is System.Threading.ThreadAbortException Then
                    ' An abort caused by Stop is neither stored nor reported. Finally still runs
                    ' afterward.
                    Return
                End If

                ' Kept after the run and exposed by the Exception property. Nothing here clears it
                ' when a new run starts.
                _ex = e

                ' A handler that sets Handled to True suppresses the message box.
                If Not Me.OnError(New ErrorEventArgs(e)).Handled Then
                    MsgBox(e.Message, MsgBoxStyle.Critical)
                End If

            Finally
                ' IsRunning stays True for the whole delay. With the default of 0 there is no
                ' delay.
                Thread.Sleep(WaitTime)

                ' Stopped is set before _ProgressCompleted, so a handler can call Start without
                ' getting ThreadStateException.
                setStateVar(CurStatus.Stopped)
                Me.OnProgressCompleted(System.EventArgs.Empty)

                ' Cleared only after _ProgressCompleted, so completion handlers can still read
                ' Value, Minimum, Maximum and WorkerThread.
                _thread = Nothing
                _e = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' The state changes under the lock and Abort is called outside it. With no worker
        ''' captured, the status goes straight to Stopped. Otherwise it becomes StopPending until
        ''' the worker's Finally block sets Stopped.
        ''' </summary>
        Public Sub [Stop]()
            Dim t As Thread
            SyncLock _syncRoot
                t = _thread
                If t Is Nothing Then
                    setStateVar(CurStatus.Stopped)
                Else
                    setStateVar(CurStatus.StopPending)
                End If
            End SyncLock
            If t IsNot Nothing Then
                t.Abort()
            End If
        End Sub

        ''' <summary>
        ''' Minimum is fixed at 0; for example, ReportProgress(25, 100) gives Value 25, Minimum 0
        ''' and Maximum 100.
        ''' </summary>
        Public Sub ReportProgress(ByVal value As Double, ByVal max As Double)
            RaiseEvent _ProgressReported(Me, New ProgressEventArgs(value, 0, max))
        End Sub

        Public Sub ReportProgress(ByVal value As Double, ByVal min As Double, ByVal max As Double)
            RaiseEvent _ProgressReported(Me, New ProgressEventArgs(value, min, max))
        End Sub

        Private Sub AsyncProgress__ProgressReported(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles Me._ProgressReported
            _e = e
        End Sub

        ''' <summary>
        ''' StopPending changes only _status and leaves _isRunning as it was.
        ''' </summary>
        Private Sub setStateVar(ByVal state As CurStatus)
            Select Case state
                Case CurStatus.Running, CurStatus.StartPending
                    _isRunning = True
                Case CurStatus.Stopped
                    _isRunning = False
            End Select

            _status = state
        End Sub

#End Region

#Region "Property's"

        Public Enum CurStatus

            ' The _thread has stopped or has been aborted. This
            ' cannot be restarted.
            Stopped = 0

            ' The Stop method has been called. Operations to cleanup
            ' are being performed. The _worker thread will not execute
            ' additional work and is expected to have been aborted.
            StopPending = 1

            ' The Start method has been called. The _worker thread
            ' has been created and will start processing data soon.
            StartPending = 2

            ' The _worker thread is processing data.
            Running = 3
        End Enum

        Public Overridable ReadOnly Property Status() As CurStatus
            Get
                Return _status
            End Get
        End Property

        Public Overridable Property WaitTime() As Integer
            Get
                Return _waitTime
            End Get
            Set(ByVal value As Integer)
                _waitTime = value
            End Set
        End Property


        Public ReadOnly Property WorkerThread() As Thread
            Get
                Return _thread
            End Get
        End Property
        Public ReadOnly Property WorkerMothod() As ThreadStart
            Get
                Return _method
            End Get
        End Property

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return _isRunning
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 before the first report and after a run has ended. The same holds for Minimum
        ''' and Value.
        ''' </summary>
        Public Overridable ReadOnly Property Maximum() As Double
            Get
                If _e Is Nothing Then
                    Return 0
                End If

                Return _e.Maximum
            End Get
        End Property

        Public Overridable ReadOnly Property Minimum() As Double
            Get
                If _e Is Nothing Then
                    Return 0
                End If

                Return _e.Minimum
            End Get
        End Property

        Public Overridable ReadOnly Property Value() As Double
            Get
                If _e Is Nothing Then
                    Return 0
                End If

                Return _e.Value
            End Get
        End Property

        Private _ex As Exception
        ''' <summary>
        ''' The last exception caught from the delegate, or Nothing once the object is disposed.
        ''' </summary>
        Public Overridable ReadOnly Property Exception() As Exception
            Get
                Return _ex
            End Get
        End Property
        ''' <summary>
        ''' Handled starts as False. The worker shows a message box unless a handler of _Error sets
        ''' it.
        ''' </summary>
        Public Class ErrorEventArgs
            Inherits System.EventArgs

            Private _handled As Boolean
            Private _ex As Exception
            Public Sub New(ByVal ex As Exception)
                _ex = ex
            End Sub

            Public ReadOnly Property Exception() As Exception
                Get
                    Return _ex
                End Get
            End Property

            Public Property Handled() As Boolean
                Get
                    Return _handled
                End Get
                Set(ByVal value As Boolean)
                    _handled = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Stores the three values exactly as given; nothing checks that min is not above value or
        ''' that value is not above max.
        ''' </summary>
        Public Class ProgressEventArgs
            Inherits System.EventArgs

            Private _max As Double
            Private _min As Double
            Private _value As Double

            Public Sub New(ByVal value As Double, ByVal min As Double, ByVal max As Double)
                _value = value
                _min = min
                _max = max
            End Sub

            Public ReadOnly Property Maximum() As Double
                Get
                    Return _max
                End Get
            End Property

            Public ReadOnly Property Minimum() As Double
                Get
                    Return _min
                End Get
            End Property

            Public ReadOnly Property Value() As Double
                Get
                    Return _value
                End Get
            End Property
        End Class

#End Region
    End Class
End Namespace
