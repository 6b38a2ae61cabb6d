' Runs a single delegate on a thread-pool thread and tracks it through the CurStatus values,
' publishing begin, progress, error and completion events. Start sets the status to StartPending,
' raises the begin event and queues asyncMethode. That worker claims the run under _syncRoot,
' invokes the delegate and, however it exits, returns the status to Stopped and raises completion.
' Stop takes the same lock to read the worker thread, then aborts it. Progress reported through
' ReportProgress is also kept in _e, so Value, Minimum and Maximum show the last report.
#Region "Imports"

Imports System.Threading
Imports DALDATOR.Framework.Core.INTERFACEs

#End Region

Namespace Classes

    Public Class AsyncProgress

        Implements IDisposableEx

#Region "Fields"

        ''' <summary>
        ''' Follows _status: true for StartPending and Running, false only for Stopped. StopPending
        ''' leaves it unchanged, so it stays true until the worker's Finally block runs.
        ''' </summary>
        Private _isRunning As Boolean
        Private _thread As Thread
        Private _method As ThreadStart
        Private _status As CurStatus = CurStatus.Stopped
        ''' <summary>
        ''' Last reported progress, set by this class's own handler of _ProgressReported and cleared
        ''' at the end of each run. Value, Minimum and Maximum read from it.
        ''' </summary>
        Private _e As ProgressEventArgs
        Private _waitTime As Integer
        ''' <summary>
        ''' Guards the handoff between asyncMethode claiming the run and Stop reading _thread. Stop
        ''' either sees the worker thread or sees none and marks the run Stopped before the worker
        ''' can claim it.
        ''' </summary>
        Private ReadOnly _syncRoot As New Object

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised synchronously on whichever thread calls ReportProgress, normally the worker
        ''' running the delegate.
        ''' </summary>
        Public Event _ProgressReported(sender As Object, e As ProgressEventArgs)
        Public Function RaiseProgressBegin() As System.ComponentModel.CancelEventArgs
            Return OnProgressBegin(New System.ComponentModel.CancelEventArgs())
        End Function
        Public Function RaiseProgressBegin(e As System.ComponentModel.CancelEventArgs) As System.ComponentModel.CancelEventArgs
            Return OnProgressBegin(e)
        End Function
        ''' <summary>
        ''' Returns the same args instance, so callers can read Cancel after every handler has run.
        ''' </summary>
        Protected Overridable Function OnProgressBegin(e As System.ComponentModel.CancelEventArgs) As System.ComponentModel.CancelEventArgs
            RaiseEvent _ProgressBegin(Me, e)
            Return e
        End Function
        Public Event _ProgressBegin(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Public Overridable Sub RaiseProgressCompleted()
            OnProgressCompleted(EventArgs.Empty)
        End Sub
        Public Overridable Sub RaiseProgressCompleted(e As EventArgs)
            OnProgressCompleted(e)
        End Sub
        Protected Overridable Sub OnProgressCompleted(e As EventArgs)
            RaiseEvent _ProgressCompleted(Me, e)
        End Sub
        Public Event _ProgressCompleted(sender As Object, e As EventArgs)
        ''' <summary>
        ''' Handlers set Handled on the returned args to suppress the message box that asyncMethode
        ''' otherwise shows.
        ''' </summary>
        Protected Overridable Function OnError(e As ErrorEventArgs) As ErrorEventArgs
            RaiseEvent _Error(Me, e)
            Return e
        End Function
        Public Event _Error(sender As Object, e As ErrorEventArgs)

#Region "EventArgs"

        ''' <summary>
        ''' Handled starts False, so an error counts as unhandled unless a handler sets it.
        ''' </summary>
        Public Class ErrorEventArgs

            Inherits EventArgs

#Region "Constructors"

            Public Sub New(ex As Exception)
                _ex = ex
            End Sub

#End Region

#Region "Properties"

            Private _handled As Boolean
            Public ReadOnly Property Exception As Exception
                Get
                    Return _ex
                End Get
            End Property
            Private _ex As Exception
            Public Property Handled As Boolean
                Get
                    Return _handled
                End Get
                Set(value As Boolean)
                    _handled = value
                End Set
            End Property

#End Region

        End Class
        Public Class ProgressEventArgs

            Inherits EventArgs

#Region "Constructors"

            ''' <summary>
            ''' min is stored as given; the two-argument ReportProgress overload passes 0.
            ''' </summary>
            Public Sub New(value As Double, min As Double, max As Double)
                _value = value
                _min = min
                _max = max
            End Sub

#End Region

#Region "Properties"

            Public ReadOnly Property Maximum As Double
                Get
                    Return _max
                End Get
            End Property
            Public ReadOnly Property Minimum As Double
                Get
                    Return _min
                End Get
            End Property
            Public ReadOnly Property Value As Double
                Get
                    Return _value
                End Get
            End Property
            Private _max As Double
            Private _min As Double
            Private _value As Double

#End Region

        End Class

#End Region


#End Region

#Region "Constructors"

        ''' <summary>
        ''' The delegate is invoked once per Start on a pool thread and can call ReportProgress to
        ''' publish progress.
        ''' </summary>
        Public Sub New(method As ThreadStart)
            _method = method
        End Sub

#End Region

#Region "Dispose"

        Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property
        Private _isDisposed As Boolean
        ''' <summary>
        ''' When disposing is true, stops any running worker and drops the delegate and the last
        ''' exception. _isDisposed is set even when disposing is false.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    Me.Stop()
                    _method = Nothing
                    _ex = Nothing
                End If
            End If
            _isDisposed = True
        End Sub
        Private Sub releaseCollection(ByRef col As IList)
            col.Clear()
            col = Nothing
        End Sub
        Public Sub Dispose() Implements IDisposableEx.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "Functions"

        ''' <summary>
        ''' Throws while IsRunning is true, which covers StartPending, Running and StopPending. The
        ''' begin event is raised on the caller's thread, and cancelling it returns to Stopped
        ''' without queueing any work.
        ''' </summary>
        Public Sub [Start]()
            If IsRunning Then
                Throw New ThreadStateException("Previous task not finished. Use status to avoid this kind of error.")
            Else
                setStateVar(CurStatus.StartPending)
                If Me.OnProgressBegin(New System.ComponentModel.CancelEventArgs()).Cancel Then
                    setStateVar(CurStatus.Stopped)
                Else
                    ThreadPool.QueueUserWorkItem(Sub() Me.asyncMethode())
                End If
            End If
        End Sub
        ''' <summary>
        ''' Runs on a pool thread and raises the begin event a second time there, exiting if it is
        ''' cancelled. Every exit, including the early ones, passes through Finally, so completion
        ''' is always raised.
        ''' </summary>
        Private Sub asyncMethode()
            Try
                SyncLock _syncRoot
                    ' If Stop ran before this point, it found no thread and set Stopped, so the
                    ' run ends here and Finally still raises completion.
                    If _status <> CurStatus.StartPending Then Exit Sub
                    setStateVar(CurStatus.Running)
                    _thread = System.Threading.Thread.CurrentThread
                End SyncLock
                ' A pool thread keeps a name once set, so only an unnamed thread is named.
                If _thread.Name Is Nothing Then _thread.Name = Me.GetType().Name & Me.GetHashCode
                If Me.OnProgressBegin(New System.ComponentModel.CancelEventArgs()).Cancel Then Exit Sub
                _method.Invoke()

            Catch ex As Exception
                ' An abort from Stop is not reported as an error, but Finally still runs and
                ' raises completion.
                If TypeOf ex Is ThreadAbortException Then
                Else
                    _ex = ex
                    ' If no handler marks the error Handled, a message box is shown on the worker
                    ' thread.
                    If Not Me.OnError(New ErrorEventArgs(ex)).Handled Then MsgBox(ex.Message, MsgBoxStyle.Critical)
                End If
            Finally
                ' Delays the Stopped state and the completion event by WaitTime milliseconds. With
                ' the default of 0, the thread only gives up the rest of its time slice.
                System.Threading.Thread.Sleep(WaitTime)
                setStateVar(CurStatus.Stopped)
                Me.OnProgressCompleted(EventArgs.Empty)
                _thread = Nothing
                _e = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sets StopPending while the worker is alive, so IsRunning stays true until the worker's
        ''' Finally block sets Stopped. The abort happens outside the lock.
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
            ' Thread.Abort raises ThreadAbortException in the worker, where asyncMethode catches
            ' it.
            If t IsNot Nothing Then t.Abort()
        End Sub

        ''' <summary>
        ''' Passes 0 as the minimum. For example, ReportProgress(5, 10) gives Value 5, Minimum 0 and
        ''' Maximum 10.
        ''' </summary>
        Public Sub ReportProgress(value As Double, max As Double)
            RaiseEvent _ProgressReported(Me, New ProgressEventArgs(value, 0, max))
        End Sub

        Public Sub ReportProgress(value As Double, min As Double, max As Double)
            RaiseEvent _ProgressReported(Me, New ProgressEventArgs(value, min, max))
        End Sub

        ''' <summary>
        ''' Keeps the latest args in _e for the Value, Minimum and Maximum properties.
        ''' </summary>
        Private Sub AsyncProgress__ProgressReported(sender As Object, e As ProgressEventArgs) Handles Me._ProgressReported
            Me._e = e
        End Sub
        ''' <summary>
        ''' For example, Stop during Running sets StopPending and leaves _isRunning true; only
        ''' Stopped clears it.
        ''' </summary>
        Private Sub setStateVar(state As CurStatus)
            Select Case state
                Case CurStatus.Stopped
                    Me._isRunning = False
                Case CurStatus.StopPending
                Case CurStatus.StartPending, CurStatus.Running
                    Me._isRunning = True
            End Select
            _status = state
        End Sub

#End Region

#Region "Properties"

        Public Enum CurStatus
            Stopped = 0
            StopPending = 1
            StartPending = 2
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
            Set(value As Integer)
                _waitTime = value
            End Set
        End Property
        Public ReadOnly Property WorkerThread As System.Threading.Thread
            Get
                Return _thread
            End Get
        End Property
        Public ReadOnly Property WorkerMothod As System.Threading.ThreadStart
            Get
                Return _method
            End Get
        End Property
        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return _isRunning
            End Get
        End Property
        Public Overridable ReadOnly Property Maximum() As Double
            Get
                ' Returning Nothing from a Double property yields 0, so before any report, or
                ' after a run ends, Maximum, Minimum and Value all read 0.
                If _e Is Nothing Then Return Nothing Else Return _e.Maximum
            End Get
        End Property
        Public Overridable ReadOnly Property Minimum() As Double
            Get
                If _e Is Nothing Then Return Nothing Else Return _e.Minimum
            End Get
        End Property
        Public Overridable ReadOnly Property Value() As Double
            Get
                If _e Is Nothing Then Return Nothing Else Return _e.Value
            End Get
        End Property
        Public Overridable ReadOnly Property Exception As Exception
            Get
                Return _ex
            End Get
        End Property
        Private _ex As Exception

#End Region

    End Class

End Namespace
