' Declares a measuring step with read-only start, stop and duration values, plus Start, Stop and
' Reset.
Namespace INTERFACEs

Public Interface IMeasuringSTEPProperty
  ReadOnly Property SampleStartDate() As Date
  ReadOnly Property SampleStopDate() As Date
  ReadOnly Property Duration() As Long
End Interface

Public Interface IMeasuringSTEPFunction
  Sub [Start]()
  Sub [Stop]()
  Sub Reset()
End Interface

End Namespace
