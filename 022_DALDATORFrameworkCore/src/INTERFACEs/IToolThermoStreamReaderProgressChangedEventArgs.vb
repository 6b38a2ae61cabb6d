' Declares OnProgessChanged, which takes this library's ThermoReaderEventArgs for reader progress.
Namespace INTERFACEs

    Public Interface IToolThermoStreamReaderProgressChangedEventArgs

        Sub OnProgessChanged(ByVal e As EventArgs.ThermoReaderEventArgs)

    End Interface

End Namespace
