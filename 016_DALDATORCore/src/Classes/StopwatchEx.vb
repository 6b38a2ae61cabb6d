' Wraps a Stopwatch with wall-clock start and stop dates, and derives millisecond, microsecond and
' nanosecond readings from the counter. StopwatchID adds an owner ID: the first Start with a
' non-empty ID holds it, and while running only that ID can stop or reset the timer. ForceStop
' ends a run whatever the caller's ID. A Boolean busy flag is set by Start and cleared when the
' owner stops. The dates come from Now on Reset and Stop, while elapsed values come from the
' counter, so the two can differ slightly.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports System.Management
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design

Namespace Classes

    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class StopwatchEx
        Implements INTERFACEs.IStopwatchEx

        Private _vStopwatch As New Stopwatch

        Private _vSampleStartDate As Date
        Private _vSampleStopDate As Date
        ''' <summary>
        ''' The default Date value marks "never started", so the first Start knows to stamp the
        ''' dates through Reset.
        ''' </summary>
        Private _vEmptyDate As New Date


        Public Overridable Sub Start() Implements INTERFACEs.IStopwatchEx.Start
            ' Only the first Start stamps the start date. Later Starts resume the counter from its
            ' elapsed value, and StopwatchStartDate keeps the first time.
            If _vSampleStartDate = _vEmptyDate Then Reset()
            _vStopwatch.Start()
        End Sub

        Public Overridable Sub Reset() Implements INTERFACEs.IStopwatchEx.Reset
            ' When not running, both dates are set to the same Now, so StopwatchDiffDate becomes
            ' zero. When running, the dates stay as they are, while Stopwatch.Reset both zeroes
            ' and stops the counter.
            If Me.IsRunning = False Then
                _vSampleStartDate = Now
                _vSampleStopDate = _vSampleStartDate
            End If
            _vStopwatch.Reset()
        End Sub

        Public Overridable Function [Stop]() As Long Implements INTERFACEs.IStopwatchEx.Stop
            If Me.IsRunning = False Then
                ' The value -1 tells a call on a stopped timer apart from a genuine 0 ms reading.
                Return -1
            End If
            _vStopwatch.Stop()
            _vSampleStopDate = Now
            Return _vStopwatch.ElapsedMilliseconds()
        End Function

        Public Overridable ReadOnly Property IsRunning As Boolean Implements INTERFACEs.IStopwatchEx.IsRunning
            Get
                Return _vStopwatch.IsRunning
            End Get
        End Property

        Public Overridable ReadOnly Property ElapsedMilliseconds As Long Implements INTERFACEs.IStopwatchEx.ElapsedMilliseconds
            Get
                'https://msdn.microsoft.com/en-us/library/t7cxwy1y.aspx
                'Uses the system's high-resolution performance counter to retrieve the elapsed time, which is a recommended practice. 
                If Stopwatch.IsHighResolution Then
                    ' For example, 5,000,000 counter ticks at a Frequency of 10,000,000 give 500
                    ' ms. These are counter ticks, not 100 ns TimeSpan ticks.
                    Return CLng((_vStopwatch.ElapsedTicks * 1000.0) / Stopwatch.Frequency)
                Else
                    Return _vStopwatch.ElapsedMilliseconds
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property ElapsedMicroseconds As Long Implements INTERFACEs.IStopwatchEx.ElapsedMicroseconds
            Get
                'https://msdn.microsoft.com/en-us/library/t7cxwy1y.aspx
                'Uses the system's high-resolution performance counter to retrieve the elapsed time, which is a recommended practice. 
                'It also implements these steps as needed:
                'Multiplies the value by the seconds in a tick(microseconds) if the performance counter is based on ticks(if the system(If Stopwatch.IsHighResolution) has a high-resolution performance counter).
                If Stopwatch.IsHighResolution Then
                    ' For example, 1234 ticks at 10,000,000 Hz give 123.4, which CLng rounds to
                    ' 123 µs. The low-resolution branch only has whole milliseconds, so its result
                    ' is a multiple of 1000.
                    Return CLng(_vStopwatch.ElapsedTicks * 1000000.0 / Stopwatch.Frequency)
                Else
                    Return CLng(_vStopwatch.ElapsedMilliseconds * 1000.0)
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property ElapsedNanoseconds As Long Implements INTERFACEs.IStopwatchEx.ElapsedNanoseconds
            Get
                'https://msdn.microsoft.com/en-us/library/t7cxwy1y.aspx
                'Uses the system's high-resolution performance counter to retrieve the elapsed time, which is a recommended practice. 
                'It also implements these steps as needed:
                'Multiplies the value by the seconds in a tick(microseconds) if the performance counter is based on ticks(if the system(If Stopwatch.IsHighResolution) has a high-resolution performance counter).
                If Stopwatch.IsHighResolution Then
                    ' At 10,000,000 Hz one tick is 100 ns. The low-resolution branch gives whole
                    ' milliseconds times 10^6.
                    Return CLng(_vStopwatch.ElapsedTicks * 1000000000.0 / Stopwatch.Frequency)
                Else
                    Return CLng(_vStopwatch.ElapsedMilliseconds * 1000000.0)
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property StopwatchStartDate As Date Implements INTERFACEs.IStopwatchEx.StopwatchStartDate
            Get
                Return _vSampleStartDate
            End Get
        End Property

        Public Overridable ReadOnly Property StopwatchStopDate As Date Implements INTERFACEs.IStopwatchEx.StopwatchStopDate
            Get
                ' While running, the stop date is the current time, so StopwatchDiffDate grows
                ' live.
                If Me.IsRunning Then Return Date.Now
                Return _vSampleStopDate
            End Get
        End Property

        Public Overridable ReadOnly Property StopwatchDiffDate As TimeSpan Implements INTERFACEs.IStopwatchEx.StopwatchDiffDate
            Get
                Return Me.StopwatchStopDate.Subtract(Me.StopwatchStartDate)
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Keeps the first 12 characters of the TimeSpan text. "00:01:05.1234567" becomes
            ' "00:01:05.123", and with days, "1.02:03:04.5678901" becomes "1.02:03:04.5".
            Return "{Elapsed=" & Mid(Me.StopwatchDiffDate.ToString, 1, 12) & "}"
        End Function

    End Class

    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class StopwatchID
        Inherits Classes.StopwatchEx
        Implements IStopwatchID


        ''' <summary>
        ''' A ByRef argument cannot be stored, so the busy flag is copied here. The caller's
        ''' variable changes again only through the Stop(vID, ByRef) overload.
        ''' </summary>
        Private _vLockID As String
        Private _vIsBusyRef As Boolean

        Public Sub New()

        End Sub

        Public Overloads Sub Start(vID As String, ByRef vIsBusyRef As Boolean) Implements IStopwatchID.Start
            Start(vID)
            ' The caller's flag becomes True whenever the inner Start returns, including when the
            ' timer was already running under another ID. An empty ID throws first, so the flag is
            ' left untouched.
            vIsBusyRef = True
            _vIsBusyRef = vIsBusyRef
        End Sub

        Public Overloads Sub Start(vID As String) Implements IStopwatchID.Start
            ' Ignored while running, so the first ID keeps the lock. LockID is not cleared on
            ' Stop, so it still shows in ToString afterwards.
            If IsRunning Then Exit Sub
            If String.IsNullOrEmpty(vID) = False Then
                MyBase.Start()
                _vLockID = vID
            Else
                Throw New Exception("Bad start Stopwatch ID")
            End If
        End Sub

        Public Overloads Sub Reset(vID As String) Implements IStopwatchID.Reset
            ' While running, only the owning ID can reset. When stopped, any ID can reset.
            If Not IsRunning OrElse _vLockID = vID Then MyBase.Reset()
        End Sub

        Public Function ForceStop() As Long Implements IStopwatchID.ForceStop
            If IsRunning Then
                ' Going through Stop(LockID) always matches the owner, so the stored busy flag is
                ' cleared as well. When not running, the current elapsed value is returned
                ' unchanged.
                If String.IsNullOrEmpty(LockID) = False Then
                    Return [Stop](LockID)
                Else
                    Return [Stop]()
                End If
            End If
            Return ElapsedMilliseconds()
        End Function

        Public Overloads Function [Stop](vID As String) As Long Implements IStopwatchID.Stop
            ' A non-owner gets the current elapsed milliseconds and the timer keeps running. Check
            ' IsRunning to tell whether the stop took effect.
            If IsRunning AndAlso _vLockID = vID Then
                _vIsBusyRef = False
                Return MyBase.Stop()
            End If
            Return ElapsedMilliseconds()
        End Function

        ''' <summary>
        ''' Takes the flag that Start set: it is cleared once this ID stops the stopwatch.
        ''' </summary>
        Public Overloads Function [Stop](vID As String, ByRef vIsBusyRef As Boolean) As Long Implements IStopwatchID.Stop
            Dim vElapsed As Long = [Stop](vID)
            ' A caller whose ID did not match receives the stored value, which stays True while
            ' the owner still runs.
            vIsBusyRef = _vIsBusyRef
            Return vElapsed
        End Function

        Public ReadOnly Property LockID As String Implements IStopwatchID.LockID
            Get
                Return _vLockID
            End Get
        End Property

        Public Overrides Function ToString() As String
            If String.IsNullOrEmpty(LockID) Then
                ' The base text has a single closing brace, at the end, so the ID is appended
                ' inside it, for example "{Elapsed=00:00:01.500; ID=pump}".
                Return MyBase.ToString.Replace("}", "; ID=null}")
            End If
            Return MyBase.ToString.Replace("}", "; ID=" & LockID & "}")
        End Function

    End Class

End Namespace
