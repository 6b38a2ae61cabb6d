Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' Display formats of the X and Y scaling labels.
    ''' </summary>
    Public Interface IScaleable
        Property RangeXdisplayFormat() As String
        Property RangeYdisplayFormat() As String
        Function SetRangeXdisplayFormat(ByVal value As String) As Boolean
        Function SetRangeYdisplayFormat(ByVal value As String) As Boolean
    End Interface

End Namespace
