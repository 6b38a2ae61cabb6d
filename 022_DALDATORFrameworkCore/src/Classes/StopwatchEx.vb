' Wraps a Stopwatch and adds wall-clock start and stop dates, plus elapsed time in milli-, micro-
' and nanoseconds computed from raw ticks. The first Start after construction calls Reset to stamp
' the start date. Later Starts resume the stopwatch without touching the dates, so pauses count in
' the date difference but not in the elapsed values. ToString reports the date difference, not the
' stopwatch time.
Imports System.Diagnostics
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Represents an structure of class System.Diagnostics.Stopwatch with member System.Diagnostics.Stopwatch.StartTime
''' </summary>
''' <remarks></remarks>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class StopwatchEx
    Implements IStopwatchEx


#Region "Class Variables"

    Private _vStopwatch As New Stopwatch()
    Private _vSampleStartDate As Date
    Private _vSampleStopDate As Date
    ''' <summary>
    ''' The default Date value, used to detect that no start date has been stamped yet.
    ''' </summary>
    Private _vEmptyDate As New Date

#End Region

#Region "Class Functions"

    Overridable Sub Start() Implements IStopwatchEx.Start

        If _vSampleStartDate = _vEmptyDate Then Reset()
        _vStopwatch.Start()

    End Sub

    Overridable Sub Reset() Implements IStopwatchEx.Reset

        ' Reset while running leaves both dates alone. Stopwatch.Reset also stops the stopwatch,
        ' so IsRunning is False afterwards.
        If Not IsRunning Then
            _vSampleStartDate = Now
            _vSampleStopDate = _vSampleStartDate
        End If

        _vStopwatch.Reset()

    End Sub

    ''' <summary>
    ''' Stops the running System.Diagnostics.Stopwatch
    ''' </summary>
    ''' <returns>Returns "System.Diagnostics.Stopwatch.ElapsedMilliseconds"</returns>
    ''' <remarks></remarks>
    Overridable Function [Stop]() As Long Implements IStopwatchEx.Stop

        ' -1 means the stopwatch was not running, so a second Stop neither moves the stop date nor
        ' reports a time.
        If Not IsRunning Then Return -1

        _vStopwatch.Stop()
        _vSampleStopDate = Now
        Return _vStopwatch.ElapsedMilliseconds

    End Function

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Gets a value indicating whether Stopwatch is currently recording events.
    ''' </summary>
    Overridable ReadOnly Property IsRunning As Boolean Implements IStopwatchEx.IsRunning
        Get
            Return Me._vStopwatch.IsRunning
        End Get
    End Property

    ''' <summary>
    ''' 'ElapsedMilliseconds' returns accurately on all platforms
    ''' </summary>
    Overridable ReadOnly Property ElapsedMilliseconds As Long Implements IStopwatchEx.ElapsedMilliseconds
        Get

            If Stopwatch.IsHighResolution Then
                ' Converts ticks through Frequency in Double arithmetic. Example: at 10,000,000
                ' ticks per second, 25,000,000 ticks give 2500 ms. CLng rounds to the nearest
                ' whole number instead of truncating.
                Return CLng(Me._vStopwatch.ElapsedTicks * 1000.0 / Stopwatch.Frequency)
            End If

            Return Me._vStopwatch.ElapsedMilliseconds
        End Get
    End Property

    ''' <summary>
    ''' 'ElapsedMicroseconds' returns accurately on all platforms
    ''' </summary>
    Overridable ReadOnly Property ElapsedMicroseconds As Long Implements IStopwatchEx.ElapsedMicroseconds
        Get
            If Stopwatch.IsHighResolution Then
                Return CLng(Me._vStopwatch.ElapsedTicks * 1000000.0 / Stopwatch.Frequency)
            End If

            ' Without a high-resolution timer, the value is only millisecond-precise, scaled up.
            Return CLng(Me._vStopwatch.ElapsedMilliseconds * 1000.0)
        End Get
    End Property

    ''' <summary>
    ''' 'ElapsedNanoseconds' returns accurately on all platforms
    ''' </summary>
    Overridable ReadOnly Property ElapsedNanoseconds As Long Implements IStopwatchEx.ElapsedNanoseconds
        Get
            If Stopwatch.IsHighResolution Then
                Return CLng(Me._vStopwatch.ElapsedTicks * 1000000000.0 / Stopwatch.Frequency)
            End If

            Return CLng(Me._vStopwatch.ElapsedMilliseconds * 1000000.0)
        End Get
    End Property

    Overridable ReadOnly Property StopwatchStartDate As Date Implements IStopwatchEx.StopwatchStartDate
        Get
            Return _vSampleStartDate
        End Get

    End Property

    Overridable ReadOnly Property StopwatchStopDate As Date Implements IStopwatchEx.StopwatchStopDate
        Get
            ' Reads Date.Now directly rather than the overridable Now property.
            If IsRunning Then Return Date.Now
            Return _vSampleStopDate
        End Get

    End Property

    Overridable ReadOnly Property StopwatchDiffDate() As TimeSpan Implements IStopwatchEx.StopwatchDiffDate
        Get
            ' Includes any paused time between Stop and a later Start, unlike the Elapsed
            ' properties.
            Return StopwatchStopDate.Subtract(StopwatchStartDate)
        End Get

    End Property

    Public Overrides Function ToString() As String
        ' Mid keeps the first 12 characters of the TimeSpan text. Example: "00:00:02.5000000"
        ' becomes "{Elapsed=00:00:02.500}".
        Return "{Elapsed=" & Mid(StopwatchDiffDate.ToString, 1, 12) & "}"
    End Function

#End Region

End Class
End Namespace
