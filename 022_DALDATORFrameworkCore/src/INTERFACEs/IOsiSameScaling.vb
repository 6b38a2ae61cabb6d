' Extends the channel contract with SyncSameScaling and a parameterless SetRangeY, both returning
' Boolean.
Namespace INTERFACEs
Public Interface IOsiSameScaling
  Inherits IOsiChannel

  'new functions and subs
  '----------------------
  Function SyncSameScaling() As Boolean
  Function SetRangeY() As Boolean

End Interface

End Namespace
