' Declares an averager: GetAvg feeds values and returns averages, AvgMode and Interval can be set
' through properties or through the Boolean setters, and _AvgBuilt is its event.
Namespace INTERFACEs

    ''' <summary>
    ''' Averages a stream of values (AvgBuilder).
    ''' </summary>
    Public Interface IAvgBuilder
        Inherits IDisposableEx

        Event _AvgBuilt(ByVal sender As Object, ByVal e As EventArgs.AvgBuiltEventArgs)

        Function GetAvg(ByVal value As Double) As Double
        Sub Clear()
        Function SetAvgMode(ByVal value As Enums.AvgMode) As Boolean
        Function SetInterval(ByVal value As Integer) As Boolean
        Property AvgMode() As Enums.AvgMode
        Property Interval() As Integer

    End Interface

End Namespace
