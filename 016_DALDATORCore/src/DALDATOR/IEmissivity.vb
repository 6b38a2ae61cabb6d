' Contract for a parameter exposing an emissivity value and its range.
Imports DALDATOR.Core
Namespace Global.DALDATOR
Public Interface IEmissivity
    Inherits Core.Obsolete.INTERFACEs.IPARAM

    ReadOnly Property Range As Core.Structures.Range
    Property Value As Single

End Interface
End Namespace
