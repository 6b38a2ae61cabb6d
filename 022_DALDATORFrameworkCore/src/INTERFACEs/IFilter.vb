' Declares an averaging filter with a selectable Ordnung that returns an average for each input
' value and can be cleared, either empty or to a given value.
Namespace INTERFACEs
Public Interface IFilter
    Inherits IDisposableEx

    Function GetAvg(ByVal value As Double) As Double

    Sub Clear()

    Sub Clear(ByVal value As Double)

    Sub SetOrdnung(value As Enums.FilterOrdnung)

    ReadOnly Property Ordnung As Enums.FilterOrdnung

End Interface
End Namespace
