Imports System.Threading

Imports DALDATOR.Core.Interfaces

Namespace Classes
    ''' <summary>
    ''' A pause is requested with SetPaused(True) on one thread and taken by a worker calling
    ''' SetStatePause at points where it may stop. SetPaused(False) releases it. With Just My Code
    ''' enabled, the debugger steps over this class.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Class Pause
        Implements DALDATOR.Core.INTERFACEs.IPause


        ''' <summary>
        ''' A non-Nothing event means a pause is requested. SetStatePause blocks on it until
        ''' SetPaused(False) signals it.
        ''' </summary>
        Friend _autoResetEvent As AutoResetEvent
        Friend _pauseEnabled As Boolean
        ''' <summary>
        ''' This is the thread that requested the pause, and SetStatePause refuses to block on it.
        ''' </summary>
        Friend _pauseCaller As Thread
        Private _IsDisposed As Boolean
        ''' <summary>
        ''' Gets a value that indicates if the object is disposed
        ''' </summary>
        ''' <value>True, object is disposed else False</value>
        ''' <returns>True, object is disposed else False</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' Dispose
        ''' </summary>
        ''' <param name="disposing">True, to dispose</param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not _IsDisposed Then
                If disposing Then
                    ' Setting Paused to False signals the event, so a thread blocked in
                    ' SetStatePause is released on Dispose.
                    Me.Paused = False
                End If
            End If
            ' The object is marked disposed even when disposing is False, and the event is left
            ' untouched in that case.
            _IsDisposed = True
        End Sub

        ''' <summary>
        ''' Dispose
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Set the state to pause even if can't be paused
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub SetStatePause() Implements IPause.SetStatePause
            ' Read only once the PauseRequired to avoid the dependecy
            ' if thread 2 changed the _autoResetEvent = Nothing 
            ' to prevent NULL-Reference exception
            If Not Me.PauseRequired Then
                Return
            End If


            ' SetPaused(True) stored its calling thread. Blocking that same thread would leave
            ' nothing to call SetPaused(False).
            If _pauseCaller Is Thread.CurrentThread Then
                'Pause without MultiThreading can't take effect and will produce a deadlock
                Throw New InvalidOperationException("In order to avoid blocking in your program is MultiThreading required")
            End If

            ' When a handler sets Cancel, this calls SetPaused(False). That clears the request, so
            ' the next check returns without blocking.
            Dim e = Me.OnPauseBegin(New System.ComponentModel.CancelEventArgs)
            If e Then
                Me.Paused = False
            End If

            ' read only once the PauseRequired to avoid the dependecy
            ' if thread 2 changed the _autoResetEvent = Nothing 
            ' to prevent NULL-Reference exception
            If Not Me.PauseRequired Then
                Return
            End If


            ' PauseChanged and Paused are raised on the worker thread before it blocks, while
            ' Paused reads True.
            _pauseEnabled = True
            OnPauseChanged(System.EventArgs.Empty)
            Me.OnPaused(System.EventArgs.Empty)

            ' read only once the PauseRequired to avoid the dependecy
            ' if thread 2 changed the _autoResetEvent = Nothing 
            ' to prevent NULL-Reference exception
            If Not Me.PauseRequired Then
                Return
            End If

            ' Blocks until SetPaused(False) calls Set. The event starts unsignaled. When that call
            ' already dropped the event, there is nothing to wait for and the resume events follow.
            Dim waitEvent As AutoResetEvent = _autoResetEvent
            If waitEvent IsNot Nothing Then waitEvent.WaitOne()
            ' The resume events are raised on the worker thread after it wakes.
            _pauseEnabled = False
            OnPauseChanged(System.EventArgs.Empty)
            OnPauseEnd(System.EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Set a value that indicates if pause is required
        ''' </summary>
        ''' <param name="value">True, if pause is required else False</param>
        ''' <remarks>
        ''' To resume call this method with a parameter of  <paramref name="value"/> (with False)
        ''' </remarks>
        Public Overridable Sub SetPaused(ByVal value As Boolean) Implements IPause.SetPaused
            ' Repeating the current value does nothing, so a second True never replaces the event
            ' a worker may be waiting on.
            If value = Me.PauseRequired Then
                Exit Sub
            End If

            If Not value Then
                If _autoResetEvent IsNot Nothing Then
                    ' Signals before dropping the reference so that a waiting worker wakes.
                    _autoResetEvent.Set()
                End If
                _autoResetEvent = Nothing
                _pauseCaller = Nothing
            ElseIf value Then
                ' Starts unsignaled so the next SetStatePause blocks.
                _autoResetEvent = New AutoResetEvent(False)
                _pauseCaller = Thread.CurrentThread
            End If
        End Sub


        ''' <summary>
        ''' Raises the PaueseBegin Event
        ''' </summary>
        ''' <param name="e">Passes to award EventArgs</param>
        ''' <returns>Cancel (as object)</returns>
        ''' <remarks>The return value can be used to cancel the Pause execute. Just make e.Cancel = True to Cancel execute.</remarks>
        Protected Overridable Function OnPauseBegin(ByVal e As System.ComponentModel.CancelEventArgs) As Object
            RaiseEvent _PauseBegin(Me, e)
            Return e.Cancel
        End Function

        Public Event _PauseBegin(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Implements IPause._PauseBegin


        ''' <summary>
        ''' Occurs when pause is changing
        ''' </summary>
        ''' <param name="e">Passes to award EventArgs</param>
        ''' <remarks></remarks>
        Protected Overridable Sub OnPaused(ByVal e As System.EventArgs)
            RaiseEvent _paused(Me, e)
        End Sub

        Private Event _paused(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._Paused

        ''' <summary>
        ''' Occurs when value of paused property is changing
        ''' </summary>
        ''' <param name="e">Passes to award EventArgs</param>
        ''' <remarks>PauseChanged occurs after Paused, instead of Paused occurs PauseChanged setter state</remarks>
        Protected Overridable Sub OnPauseChanged(ByVal e As System.EventArgs)
            RaiseEvent _pauseChanged(Me, e)
        End Sub

        Private Event _pauseChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._PauseChanged

        ''' <summary>
        ''' Occurs when pause state is ending
        ''' </summary>
        ''' <param name="e">Passes to award EventArgs</param>
        ''' <remarks>PauseEnd occurs continue executing before paused</remarks>
        Protected Overridable Sub OnPauseEnd(ByVal e As System.EventArgs)
            RaiseEvent _PauseEnd(Me, e)
        End Sub
        Public Event _PauseEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._PauseEnd
        ''' <summary>
        ''' Gets a value that indicates if pause is requied
        ''' </summary>
        ''' <value>
        ''' True, if this object wants that all executing be paused (SetStatePause was called), else False (use SetPaused for more information)</value>
        ''' <remarks>
        ''' if the value of <see cref="Paused" /> is True and the value of <see cref="PauseRequired"/> is False
        ''' that means that SetPaused is called with value True but was not called with value SetPaused with value False or SetStatePause 
        ''' If the value of <see cref="PauseRequired"/> is True and the value of <see cref="Paused"/> is False
        ''' that means that <see cref="SetPaused"/> was called with value True or the <see cref="SetStatePause"/> was can be called
        ''' </remarks>
        Public Overridable ReadOnly Property PauseRequired() As Boolean Implements IPause.PauseRequired
            Get
                Return _autoResetEvent IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a value that indicates if executing was paused
        ''' </summary>
        ''' <value>
        ''' True, if the execute was paused, else False
        ''' When Value is True and <see cref="PauseRequired"/> (can be changed with <see cref="SetPaused" />) property is:
        ''' True:   then pause was activated (<see cref="SetStatePause"/>) else don't true on next call of SetStatePause
        ''' False:  then pause doesn't take effect
        ''' </value>
        ''' <returns>
        ''' True, if the execute is paused, else False</returns>
        ''' <remarks>
        ''' The difference between Paused and <see cref="PauseRequired"/> is to allow activating of the pause
        ''' when can resuming without blocking the execute.
        ''' Example: if you download a file and user wants pause and then you enter SetStatePause() 
        ''' and waiting to shutdown the internet sollection, the Paused value will be changed after shutdown the internet sollection not before.
        ''' </remarks>
        Public Overridable Property Paused() As Boolean Implements IPause.Paused
            Get
                ' True only while a worker sits inside SetStatePause, between raising the pause
                ' events and waking up.
                Return (PauseRequired AndAlso _pauseEnabled)
            End Get
            Set(ByVal value As Boolean)
                SetPaused(value)
            End Set
        End Property
    End Class
End Namespace
