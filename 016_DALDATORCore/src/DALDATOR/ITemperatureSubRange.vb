' Contract for a parameter with a settable temperature sub-range.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface ITemperatureSubRange
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    Property Range As Core.Structures.Range

End Interface
End Namespace
