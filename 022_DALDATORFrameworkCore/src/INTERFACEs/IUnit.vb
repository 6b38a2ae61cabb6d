' Temperature unit parameter that exposes the TempUnit value together with IsC and IsF Boolean
' views, all settable.
Namespace INTERFACEs

    Public Interface IUnit : Inherits IPARAM

        Property Value() As Enums.TempUnit
        Property IsC() As Boolean
        Property IsF() As Boolean

    End Interface

End Namespace
