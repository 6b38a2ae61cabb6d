' Declares a stopwatch whose Stop returns a Long. It reports elapsed time at three resolutions
' plus start, stop and difference times. The type converter lets property grids expand it.
Namespace INTERFACEs
<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
Public Interface IStopwatchEx


    Sub Start()
    Sub Reset()
    Function [Stop]() As Long

    ReadOnly Property IsRunning() As Boolean
    ReadOnly Property ElapsedMilliseconds() As Long
    ReadOnly Property ElapsedMicroseconds() As Long
    ReadOnly Property ElapsedNanoseconds() As Long

    ReadOnly Property StopwatchStartDate() As Date
    ReadOnly Property StopwatchStopDate() As Date
    ReadOnly Property StopwatchDiffDate() As TimeSpan

End Interface
End Namespace
