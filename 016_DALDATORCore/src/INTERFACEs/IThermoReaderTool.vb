' Enable-aware tool bound to an IThermoReader, with a factory that returns another such tool.
Namespace INTERFACEs

    Public Interface IThermoReaderTool
        Inherits ITool, IToolEnabledProperty

        Sub SetThermoReader(ByVal value As IThermoReader)
        ReadOnly Property ThermoReader() As IThermoReader

        Function CreateToolThermoStreamReaderCore() As IThermoReaderTool
    End Interface
End Namespace
