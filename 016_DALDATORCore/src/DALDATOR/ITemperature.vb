' Contract for a parameter that reports a single temperature value.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface ITemperature
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Value As Single

End Interface
End Namespace
