' Parameter exposing a temperature Range that is read-only, unlike ITemperatureSubRange.
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs
  Public Interface ITemperatureRange
    Inherits IPARAM

    ReadOnly Property Range As Range

  End Interface
End Namespace
