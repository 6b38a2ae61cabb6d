' Implements a polled timeout. Start arms a Stopwatch with a limit in milliseconds, and each later
' call to Progress, directly or through Exceed, Start or Ignore, compares elapsed time with the
' limit and raises one of four events. Nothing fires on its own, so a timeout is detected only
' when the caller polls. One TimeOutEventArgs instance, created with the object, is passed to
' every event and reads this object's properties live. IsRunning, taken from the stopwatch, is the
' state every step branches on.
Imports DALDATOR.Core
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports System.Threading
Imports System.Reflection

Namespace Global.DALDATOR
<System.Diagnostics.DebuggerNonUserCode()> <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Class TimeOutClass

    Inherits DALDATOR.Core.Classes.DALDATORBaseClass

    Implements DALDATOR.Core.INTERFACEs.ITimeOut

#Region " Constructors "

    Public Sub New()

        MyBase.New(GetType(TimeOutClass))

        _vStopwatch = New System.Diagnostics.Stopwatch()
        ' Created once and reused for every event, so handlers should read its values during the
        ' event rather than keep it.
        _vTimeOutEventArgs = New DALDATOR.Core.EventArgs.TimeOutEventArgs(Me)

    End Sub

#End Region ' Constructors

#Region " TimeOutImpl "
    ''' <summary>
    ''' SetTimeOutImpl()
    ''' </summary>
    Public Overridable Sub SetTimeOutImpl(ByVal vTimeOutImpl As ITimeOut) Implements ITimeOut.SetTimeOutImpl

    End Sub


    Public Overridable Sub SetTimeOut(ByVal vTimeOut As Integer) Implements ITimeOut.SetTimeOut

        ' Changing the limit mid-run would shift the point where value clamps, so it is refused.
        ' Zero is accepted, though Progress will not start with it.
        If IsRunning Then Throw New Exception("Timeout value cannot be changed while running")

        If vTimeOut < 0 Then Throw New Exception("Timeout value must be positive")

        _vTimeOut = vTimeOut


    End Sub


    Public Function Exceed(ByRef vIgnore As Boolean) As Boolean Implements ITimeOut.Exceed
        ' Exceed only polls a running timeout; Start must come first.
        If Not IsRunning Then Throw New Exception("Please start """ & GetType(Core.Classes.DALDATORErrorClass).Name & """ before exceeding it")

        Return Progress(TimeOut, vIgnore)
    End Function


    Public Function Start(ByVal vTimeOut As Integer) As Object Implements ITimeOut.Start
        Return Progress(vTimeOut, False)
    End Function


    Public Function Start(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Object Implements ITimeOut.Start
        Return Progress(vTimeOut, vIgnore)
    End Function

    ''' <summary>
    ''' Uses the stored limit, so with no earlier SetTimeOut or start the limit is 0 and nothing
    ''' starts.
    ''' </summary>
    Public Function Start() As Object Implements ITimeOut.Start
        Return Progress(TimeOut, False)
    End Function

    ''' <summary>
    ''' Stops a running timeout with the Ignored event; on an idle one it does nothing.
    ''' </summary>
    Public Overridable Sub Ignore() Implements ITimeOut.Ignore
        Progress(TimeOut, True)
    End Sub

    Public Function TimeOutExceeded() As Boolean Implements ITimeOut.TimeOutExceeded
        ' Because value is clamped to TimeOut, this is True as soon as elapsed time reaches the
        ' limit, but only while the stopwatch still runs. After Progress stops it, this reads
        ' False.
        Return (IsRunning AndAlso value = TimeOut)
    End Function

    Public Function Progress(ByVal vTimeOut As Integer, ByRef vIgnore As Boolean) As Boolean Implements ITimeOut.Progress

        Do
            ' When idle, a call starts the timeout unless ignore is requested or the limit is not
            ' positive. When running, the vTimeOut argument is unused and the call acts as a poll.
            ' vIgnore is never assigned despite being ByRef.
            If Not IsRunning Then
                Do
                    If vIgnore Then
                        Exit Do
                    End If

                    If vTimeOut <= 0 Then
                        Exit Do
                    End If

                    SetTimeOut(vTimeOut)

                    _vStopwatch.Reset()
                    _vStopwatch.Start()

                    Call OnTimeOutExceedBegin(_vTimeOutEventArgs)

                    Exit Do

                Loop

                Exit Do
            End If

            If vIgnore Then

                _vStopwatch.Stop()

                Call OnTimeOutIgnored(_vTimeOutEventArgs)

                Exit Do
            End If


            ' Example: after Start(500), a poll at 200 ms raises Exceeding and returns True. A
            ' poll at 520 ms sees value clamped to 500, stops the stopwatch, raises Exceeded and
            ' returns False.
            If TimeOutExceeded() Then

                _vStopwatch.Stop()

                Call OnTimeOutExceeded(_vTimeOutEventArgs)

                Exit Do

            End If

            Call OnTimeOutExceeding(_vTimeOutEventArgs)

            Exit Do

        Loop

        ' True means the timeout is still counting. False means it was exceeded, ignored or never
        ' started.
        Return IsRunning

    End Function

    Private _vStopwatch As Diagnostics.Stopwatch

#End Region ' TimeOutImpl

#Region " ToString "

    Public Overrides Function ToString() As String

        ' The limit is returned as text, e.g. a limit of 500 gives 500.
        Return TimeOut

    End Function

#End Region ' ToString



#Region " ITimeOutProperty "

    Public Overridable ReadOnly Property [TimeOut]() As Integer Implements ITimeOut.TimeOut
        Get
            Return _vTimeOut
        End Get
    End Property

    ''' <summary>
    ''' Maximum
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Overridable ReadOnly Property Maximum() As Integer Implements ITimeOutProperty.Maximum
        Get
            Return Me.TimeOut
        End Get
    End Property

    ''' <summary>
    ''' value
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Overridable ReadOnly Property value() As Integer Implements ITimeOutProperty.value
        Get
            ' Elapsed time is capped at the limit, so value runs from 0 to TimeOut. The Long
            ' elapsed count is returned only while it is below an Integer limit.
            If _vStopwatch.ElapsedMilliseconds < _vTimeOut Then
                Return _vStopwatch.ElapsedMilliseconds
            End If
            Return _vTimeOut
        End Get
    End Property

#Region " Fields "

    Dim _vTimeOutEventArgs As DALDATOR.Core.EventArgs.TimeOutEventArgs

    Dim _vTimeOut As Integer

#End Region ' Fields

    Public Overridable ReadOnly Property [IsRunning]() As Boolean Implements ITimeOut.IsRunning
        Get
            Return _vStopwatch.IsRunning
        End Get
    End Property

#End Region ' ITimeOutProperty

#Region " TimeOutImpl "

    ''' <summary>
    ''' TimeOutImpl
    ''' </summary>
    Public Overridable ReadOnly Property TimeOutImpl() As ITimeOut Implements ITimeOut.TimeOutImpl
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' DALDATORTimeOutClass
    ''' </summary>
    Public Overridable ReadOnly Property DALDATORTimeOutClass() As ITimeOut
        Get
            Return Me
        End Get
    End Property

#End Region ' TimeOutImpl

#Region " IBaseClassEx "

    Public Shadows ReadOnly Property [IsDisposed]() As Boolean
        Get
            Return MyBase.IsDisposed
        End Get
    End Property


#End Region ' IBaseClassEx

#Region " ITimeOutEvents implementation "

    Public Event _ETimeOutExceedBegin As ITimeOutEvents._ETimeOutExceedBeginEventHandler Implements ITimeOutEvents._ETimeOutExceedBegin

    ''' <summary>
    ''' Occurs when Time Out procedure has been started
    ''' </summary>
    Public Overridable Sub OnTimeOutExceedBegin(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceedBegin
        ' Each On method logs the class name with its own method name, found by reflection, then
        ' raises its event.
        Core.Classes.Debug.WriteLine(Me, ClassName & "." & MethodInfo.GetCurrentMethod.Name)

        RaiseEvent _ETimeOutExceedBegin(Me, e)

    End Sub


    Public Event _ETimeOutExceeded As ITimeOutEvents._ETimeOutExceededEventHandler Implements ITimeOutEvents._ETimeOutExceeded

    ''' <summary>
    ''' Occurs when Time Out procedure has been exceeded
    ''' </summary>
    Public Overridable Sub OnTimeOutExceeded(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceeded
        Core.Classes.Debug.WriteLine(Me, ClassName & "." & MethodInfo.GetCurrentMethod.Name)

        RaiseEvent _ETimeOutExceeded(Me, e)

    End Sub

    Public Event _ETimeOutExceeding As ITimeOutEvents._ETimeOutExceedingEventHandler Implements ITimeOutEvents._ETimeOutExceeding

    ''' <summary>
    ''' Occurs when Time Out procedure is in progress
    ''' </summary>
    Public Overridable Sub OnTimeOutExceeding(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutExceeding
        ' Progress events also log elapsed time and limit, e.g. 200-500, before raising.
        Core.Classes.Debug.WriteLine(Me, ClassName & "." & MethodInfo.GetCurrentMethod.Name & " " & e.value & "-" & e.Maximum)

        RaiseEvent _ETimeOutExceeding(Me, e)

    End Sub

    Public Event _ETimeOutIgnored As ITimeOutEvents._ETimeOutIgnoredEventHandler Implements ITimeOutEvents._ETimeOutIgnored

    ''' <summary>
    ''' Occurs when Time Out procedure has been etstablished as ignored
    ''' </summary>
    Public Overridable Sub OnTimeOutIgnored(ByVal e As DALDATOR.Core.EventArgs.TimeOutEventArgs) Implements ITimeOutEvents.OnTimeOutIgnored
        Core.Classes.Debug.WriteLine(Me, ClassName & "." & MethodInfo.GetCurrentMethod.Name)

        RaiseEvent _ETimeOutIgnored(Me, e)


    End Sub

#End Region ' ITimeOutEvents implementation

#Region " IDisposable "

    Public Overrides Sub Dispose()

        Do
            ' A second Dispose returns before reaching the base Dispose. The first stops the
            ' stopwatch, so IsRunning reads False afterwards.
            If Me.IsDisposed Then Return

            _vStopwatch.Stop()

            Exit Do
        Loop

        MyBase.Dispose()

    End Sub

#End Region ' IDisposable

End Class
End Namespace
