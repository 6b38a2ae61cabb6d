' Parameter holding a settable temperature Range, unlike the read-only ITemperatureRange.
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs
  Public Interface ITemperatureSubRange
    Inherits IPARAM

    Property Range As Range

  End Interface
End Namespace
