' Extends IOsiChannel with two Boolean-returning same-scaling synchronisation calls.
Namespace INTERFACEs
Public Interface IOsiSameScaling
    Inherits IOsiChannel

    'SameScaling
    Function SyncSameScaling() As Boolean
    Function SetRangeY() As Boolean

End Interface
End Namespace
