' Implements a timeout on top of a Stopwatch, with Progress as the single state machine behind
' Start, Exceed and Ignore. When idle, a positive timeout is stored, the stopwatch is restarted
' and the begin event is raised. When running, each call stops it on ignore, stops it once the
' capped value reaches the limit, or raises the exceeding event. Callers arm it with Start and
' then poll Exceed until it returns False. value and Maximum give the elapsed time and the limit
' on the same scale.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

    <DebuggerNonUserCode()>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
    Public Class TimeOutClass
        Inherits DALDATORBaseClass
        Implements ITimeOut

        Private _vTimeOutEventArgs As DALDATOR.Core.EventArgs.TimeOutEventArgs
        Private _vStopwatch As New Stopwatch
        Private _vTimeOut As Integer

        Public Sub New()
            MyBase.New(GetType(TimeOutClass))
            ' One event-args object, bound to this instance, is reused for every event raised.
            _vTimeOutEventArgs = New DALDATOR.Core.EventArgs.TimeOutEventArgs(Me)
        End Sub

        Public Overridable Sub SetTimeOutImpl(ByVal vTimeOutImpl As ITimeOut) Implements ITimeOut.SetTimeOutImpl

        End Sub

        Public Overridable Sub SetTimeOut(ByVal vTimeOut As Integer) Implements ITimeOutFunction.SetTimeOut
            ' A zero allowed here is never acted on by Progress, which arms the timer only for
            ' values above zero.
            If IsRunning Then Throw New Exception("Timeout value cannot be changed while running")
            If (vTimeOut < 0) Then Throw New Exception("Timeout value must be positive")
            _vTimeOut = vTimeOut
        End Sub

        ''' <summary>
        ''' Polls against the stored limit. It returns True while waiting continues and False once
        ''' the limit is reached or the wait was ignored; a further call then throws because the
        ''' stopwatch is stopped.
        ''' </summary>
        Public Function Exceed(ByRef vIgnore As Boolean) As Boolean Implements ITimeOutFunction.Exceed

            If Not IsRunning Then Throw New Exception("Please start """ & GetType(DALDATORErrorClass).Name & """ before exceeding it")
            Return Progress(TimeOut, vIgnore)

        End Function

        ''' <summary>
        ''' A zero or negative value leaves the timer idle and returns False. If it is already
        ''' running, the call acts as one more poll and the new value is ignored.
        ''' </summary>
        Public Function Start(ByVal vTimeOut As Integer) As Object Implements ITimeOutFunction.Start
            Dim vIgnore As Boolean = False
            Return Progress(vTimeOut, vIgnore)
        End Function

        Public Function Start(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Object Implements ITimeOutFunction.Start
            Return Progress(vTimeOut, vIgnore)
        End Function

        ''' <summary>
        ''' Uses the limit from the last SetTimeOut or Start; with the initial limit of 0, nothing
        ''' is armed.
        ''' </summary>
        Public Function Start() As Object Implements ITimeOutFunction.Start
            Dim vIgnore As Boolean = False
            Return Progress(TimeOut, vIgnore)
        End Function

        ''' <summary>
        ''' Stops the stopwatch and raises the ignored event only while running; when idle it has no
        ''' effect.
        ''' </summary>
        Public Overridable Sub Ignore() Implements ITimeOutFunction.Ignore
            Dim vIgnore As Boolean = True
            Progress(TimeOut, vIgnore)
        End Sub

        ''' <summary>
        ''' Because value is capped at the limit, equality holds exactly when the elapsed time has
        ''' reached it. For example, a limit of 500 with 520 ms elapsed gives value 500, so the
        ''' result is True.
        ''' </summary>
        Public Function TimeOutExceeded() As Boolean Implements ITimeOutFunction.TimeOutExceeded
            Return IsRunning AndAlso (value = TimeOut)
        End Function

        ''' <summary>
        ''' The result is IsRunning after the step, so True means keep waiting.
        ''' </summary>
        Public Function Progress(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Boolean Implements ITimeOutFunction.Progress
            If Not IsRunning Then ' Subito prima dell'inizio
                If vIgnore Then
                Else
                    If (vTimeOut > 0) Then
                        SetTimeOut(vTimeOut)
                        _vStopwatch.Reset()
                        _vStopwatch.Start()
                        OnTimeOutExceedBegin(_vTimeOutEventArgs)
                    End If
                End If
            Else
                ' Ignore takes precedence over the exceeded check, so an ignored wait raises only
                ' the ignored event even if the limit has passed.
                If vIgnore Then
                    _vStopwatch.Stop()
                    OnTimeOutIgnored(_vTimeOutEventArgs)
                ElseIf TimeOutExceeded() Then
                    _vStopwatch.Stop()
                    OnTimeOutExceeded(_vTimeOutEventArgs)
                Else
                    OnTimeOutExceeding(_vTimeOutEventArgs)
                End If
            End If
            Return IsRunning
        End Function

        Public Overrides Function ToString() As String
            ' The Integer converts implicitly to text, so a limit of 500 gives "500".
            Return TimeOut
        End Function

        Public Overridable ReadOnly Property TimeOut As Integer Implements ITimeOutProperty.TimeOut
            Get
                Return _vTimeOut
            End Get
        End Property

        Public Overridable ReadOnly Property Maximum As Integer Implements ITimeOut.Maximum
            Get
                Return TimeOut
            End Get
        End Property

        Public Overridable ReadOnly Property value As Integer Implements ITimeOut.value
            Get ' Cast a Integer
                ' Example: a limit of 1000 with 250 ms elapsed returns 250, and with 1200 ms
                ' elapsed returns 1000. The Long fits in Integer because it is below the limit.
                If (_vStopwatch.ElapsedMilliseconds < _vTimeOut) Then
                    Return _vStopwatch.ElapsedMilliseconds
                Else
                    Return _vTimeOut
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property IsRunning As Boolean Implements ITimeOut.IsRunning
            Get
                Return _vStopwatch.IsRunning
            End Get
        End Property

        Public Overridable ReadOnly Property TimeOutImpl As ITimeOut
            Get
                Return Me
            End Get
        End Property

        Public Overridable ReadOnly Property DALDATORTimeOutClass As ITimeOut Implements ITimeOut.TimeOutImpl
            Get
                Return Me
            End Get
        End Property

#Region "ITimeOutEvents"

        Public Event _ETimeOutExceedBegin(ByVal sender As Object,
                                          ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents._ETimeOutExceedBegin
        Public Overridable Sub OnTimeOutExceedBegin(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceedBegin
            DALDATOR.Core.Classes.Debug.WriteLine(Me, ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _ETimeOutExceedBegin(Me, e)
        End Sub

        Public Event _ETimeOutExceeded(ByVal sender As Object,
                                       ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents._ETimeOutExceeded
        Public Overridable Sub OnTimeOutExceeded(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceeded
            DALDATOR.Core.Classes.Debug.WriteLine(Me, ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _ETimeOutExceeded(Me, e)
        End Sub

        Public Event _ETimeOutExceeding(ByVal sender As Object,
                                        ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents._ETimeOutExceeding
        Public Overridable Sub OnTimeOutExceeding(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceeding
            DALDATOR.Core.Classes.Debug.WriteLine(Me, ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " " & e.value & "-" & e.Maximum)
            RaiseEvent _ETimeOutExceeding(Me, e)
        End Sub

        Public Event _ETimeOutIgnored(ByVal sender As Object,
                                      ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents._ETimeOutIgnored
        Public Overridable Sub OnTimeOutIgnored(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutIgnored
            DALDATOR.Core.Classes.Debug.WriteLine(Me, ClassName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name)
            RaiseEvent _ETimeOutIgnored(Me, e)
        End Sub

#End Region

        ''' <summary>
        ''' The early exit makes a second Dispose do nothing; the stopwatch is stopped before the
        ''' base Dispose runs.
        ''' </summary>
        Public Overrides Sub Dispose()

            If IsDisposed Then Exit Sub

            _vStopwatch.Stop()
            MyBase.Dispose()

        End Sub

        Public Overloads ReadOnly Property IsDisposed As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

    End Class

End Namespace
