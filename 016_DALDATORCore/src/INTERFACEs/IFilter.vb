Namespace INTERFACEs

    ''' <summary>
    ''' Value filter. Each GetAvg call takes a new value and returns an average. Clear() resets the
    ''' filter, Clear(value) resets it with a start value, and SetOrdnung sets the order read back
    ''' by Ordnung.
    ''' </summary>
    Public Interface IFilter
        Inherits IDisposableEx

#Region "Durchschnitt zurückgeben"

        ' Gibt einen errechneten Durchschnitt zurück
        Function GetAvg(ByVal value As Double) As Double

#End Region

#Region "Löschen der alten Werte"

        ' Löschen des Filters                                    
        Sub Clear()

        ' Löschen des Filters und setzen eines Startwertes        
        Sub Clear(ByVal value As Double)

#End Region

#Region "Ordnung"

        ' Setzt die Ordnung des Framefilters                      
        Sub SetOrdnung(ByVal value As DALDATOR.Core.Enums.FilterOrdnung)

        ' Ordnung                                                        
        ReadOnly Property Ordnung() As DALDATOR.Core.Enums.FilterOrdnung

#End Region

    End Interface

End Namespace
