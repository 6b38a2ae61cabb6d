' A temperature-unit parameter: an IPARAM with a typed Value and the IsC and IsF flags.
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
    Public Interface IUnit
        Inherits IPARAM

        Property Value() As TempUnit
        Property IsC() As Boolean
        Property IsF() As Boolean
    End Interface
End Namespace
