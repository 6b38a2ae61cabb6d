' Starts, stops and resets a measurement step.
Namespace INTERFACEs
Public Interface IMeasuringSTEPFunction

#Region "Function"
    Sub Start()
    ''' <summary>
    ''' Stop is a VB keyword, so brackets are needed.
    ''' </summary>
    Sub [Stop]()
    Sub Reset()
#End Region

End Interface
End Namespace
