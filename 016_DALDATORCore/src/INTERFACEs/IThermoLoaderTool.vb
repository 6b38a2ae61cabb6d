Namespace INTERFACEs

    ''' <summary>
    ''' Exposes the reader separately, although IThermoLoader also has ThermoReader.
    ''' </summary>
    Public Interface IThermoLoaderTool

        Sub SetThermoLoader(ByVal value As IThermoLoader)
        ReadOnly Property ThermoLoader() As IThermoLoader

        ReadOnly Property ThermoReader() As IThermoReader

    End Interface

End Namespace
