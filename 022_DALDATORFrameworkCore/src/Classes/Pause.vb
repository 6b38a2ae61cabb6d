' Lets one thread ask another to halt at a checkpoint and later release it. Setting Paused to True
' creates an unsignalled AutoResetEvent and records the requesting thread. A worker calling
' SetStatePause then raises PauseBegin, PauseChanged and Paused, blocks on that event, and raises
' PauseChanged and PauseEnd once released. Setting Paused to False signals the event and drops it.
Imports System.Threading
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<DebuggerNonUserCode()>
Public Class Pause
    Implements IPause


#Region "Fields"

    ''' <summary>
    ''' A non-Nothing event means a pause is requested. _pauseEnabled is True only while a thread is
    ''' inside the wait section, and _pauseCaller is the thread that asked for the pause.
    ''' </summary>
    Friend _autoResetEvent As AutoResetEvent
    Friend _pauseEnabled As Boolean
    Friend _pauseCaller As Thread

#End Region

#Region "Members"

    Private _IsDisposed As Boolean
    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        <DebuggerNonUserCode>
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Disposing releases any waiting thread through Paused = False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
                Paused = False
            End If
        End If
        _IsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    Public Overridable Sub SetStatePause() Implements IPause.SetStatePause
        If PauseRequired Then
            ' The requesting thread may not wait on its own request, since nothing would then
            ' release it.
            If _pauseCaller Is Thread.CurrentThread Then Throw New InvalidOperationException("In order to avoid blocking in your program is MultiThreading required")

            ' A handler that sets Cancel withdraws the whole request, so the recheck below skips
            ' the wait.
            If CBool(OnPauseBegin(New CancelEventArgs())) Then Paused = False

            If PauseRequired Then
                _pauseEnabled = True
                OnPauseChanged(EventArgs.Empty)
                OnPaused(EventArgs.Empty)

                ' Checked again because PauseChanged or Paused handlers may already have released
                ' the request.
                If (PauseRequired) Then
                    ' When SetPaused(False) already dropped the event, there is nothing to wait for
                    ' and the resume events follow.
                    Dim waitEvent As AutoResetEvent = _autoResetEvent
                    If waitEvent IsNot Nothing Then waitEvent.WaitOne()
                    _pauseEnabled = False
                    OnPauseChanged(EventArgs.Empty)
                    OnPauseEnd(EventArgs.Empty)
                End If
            End If
        End If
    End Sub

    Public Overridable Sub SetPaused(value As Boolean) Implements IPause.SetPaused
        ' Ignoring a repeated True keeps the existing event, so a thread already waiting on it can
        ' still be released.
        If value = PauseRequired Then Return

        Select Case value
            Case True
                _autoResetEvent = New AutoResetEvent(False)
                _pauseCaller = Thread.CurrentThread

            Case False
                ' The event stays signalled until one waiter passes, so a waiter that copied it
                ' just before this still returns at once.
                If _autoResetEvent IsNot Nothing Then _autoResetEvent.Set()
                _autoResetEvent = Nothing
                _pauseCaller = Nothing

        End Select
    End Sub


#Region "Events"

    Protected Overridable Function OnPauseBegin(e As CancelEventArgs) As Object
        RaiseEvent _PauseBegin(Me, e)
        Return e.Cancel
    End Function
    Public Event _PauseBegin As IPause._PauseBeginEventHandler Implements IPause._PauseBegin

    Protected Overridable Sub OnPaused(e As EventArgs)
        RaiseEvent _paused(Me, e)
    End Sub
    Private Event _paused As IPause._PausedEventHandler Implements IPause._Paused

    Protected Overridable Sub OnPauseChanged(e As EventArgs)
        RaiseEvent _pauseChanged(Me, e)
    End Sub
    Private Event _pauseChanged As IPause._PauseChangedEventHandler Implements IPause._PauseChanged

    Protected Overridable Sub OnPauseEnd(e As EventArgs)
        RaiseEvent _PauseEnd(Me, e)
    End Sub
    Public Event _PauseEnd As IPause._PauseEndEventHandler Implements IPause._PauseEnd

#End Region


    Public Overridable ReadOnly Property PauseRequired As Boolean Implements IPause.PauseRequired
        Get
            Return _autoResetEvent IsNot Nothing
        End Get
    End Property

    Public Overridable Property Paused As Boolean Implements IPause.Paused
        Get
            Return (PauseRequired AndAlso _pauseEnabled)
        End Get
        Set(value As Boolean)
            SetPaused(value)
        End Set
    End Property
End Class
End Namespace
