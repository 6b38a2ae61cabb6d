' Record control that also exposes an inner IThermoRecord and a factory for one.
Namespace INTERFACEs

    Public Interface IThermoRecordControl
        Inherits IFrameRecordControl, IThermoRecord

        Function CreateThermoRecord() As IThermoRecord
        ReadOnly Property ThermoRecord() As IThermoRecord


    End Interface

End Namespace
