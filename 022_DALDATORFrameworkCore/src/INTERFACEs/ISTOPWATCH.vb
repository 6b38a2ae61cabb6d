' Stopwatch contract reporting nanoseconds, with a running flag and settable Interval.
Namespace INTERFACEs

  Public Interface ISTOPWATCH
    Sub Start()
    Sub [Stop]()
    Sub Reset()

    ReadOnly Property ElapsedNanoseconds As Long ' Watch would overflow after 292 year!)
    ReadOnly Property IsRunning As Boolean
    Property Interval As Integer
  End Interface

End Namespace
