' Contract for a parameter that reports a read-only temperature range.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface ITemperatureRange
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Range As Core.Structures.Range

End Interface
End Namespace
