' Reader that also exposes an inner IThermoReader and a factory method for one.
Namespace INTERFACEs

    Public Interface IThermoReaderControl
        Inherits IThermoReader

        Function CreateThermoReader() As IThermoReader
        ReadOnly Property ThermoReader() As IThermoReader

    End Interface

End Namespace
