' Parameter exposing a single read-only temperature value as Single.
Namespace INTERFACEs
  Public Interface ITemperature
    Inherits IPARAM

    ReadOnly Property Value As Single

  End Interface
End Namespace
