' Reports the sample start and stop dates and the duration of a step.
Namespace INTERFACEs
Public Interface IMeasuringSTEPProperty

#Region "Property"
    ReadOnly Property SampleStartDate() As Date
    ReadOnly Property SampleStopDate() As Date
    ''' <summary>
    ''' The duration is a Long.
    ''' </summary>
    ReadOnly Property Duration() As Long
#End Region

End Interface
End Namespace
