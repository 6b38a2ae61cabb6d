' Progress receiver that takes the ThermoReaderEventArgs used by the reader's frame and seek
' events.
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs

    Public Interface IToolThermoStreamReaderProgressChangedEventArgs
        Sub OnProgessChanged(ByVal e As ThermoReaderEventArgs)
    End Interface

End Namespace
