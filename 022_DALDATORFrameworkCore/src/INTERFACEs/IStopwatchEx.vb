' Stopwatch whose Stop returns a Long, reporting elapsed milli-, micro- and nanoseconds plus
' start, stop and difference times.
Imports System.ComponentModel

Namespace INTERFACEs

  ''' <summary>
  ''' ExpandableObjectConverter lets a property grid expand an instance into its members.
  ''' </summary>
  <TypeConverter(GetType(ExpandableObjectConverter))>
  Public Interface IStopwatchEx
    Sub Start()
    Sub Reset()
    Function [Stop]() As Long

    ReadOnly Property IsRunning() As Boolean

    ReadOnly Property ElapsedMilliseconds As Long ' Watch would overflow after 292 year!)
    ReadOnly Property ElapsedMicroseconds As Long
    ReadOnly Property ElapsedNanoseconds As Long
    ReadOnly Property StopwatchStartDate As Date
    ReadOnly Property StopwatchStopDate As Date
    ReadOnly Property StopwatchDiffDate As TimeSpan

  End Interface

End Namespace
