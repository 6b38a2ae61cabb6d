' Recorder that is also a thermo stream: WriteThermo takes a frame as a header plus data,
' SetThermoStreamHeader supplies the file header, and SetThermoRecordData takes an imaging control
' and returns a Boolean.
Namespace INTERFACEs

    Public Interface IThermoRecord
        Inherits IFrameRecord, IThermoStream

        Sub WriteThermo( _
            ByVal vThermoStreamFrameHeader As IThermoStreamFrameHeader, _
            ByVal vThermoStreamFrameData As IThermoStreamFrameData _
        )

        Function SetThermoRecordData( _
            ByVal vThermalImagingControl As IThermalImagingControl _
        ) As Boolean


        Sub SetThermoStreamHeader( _
            ByVal vThermoStreamHeader As IThermoStreamHeader _
        )


    End Interface

End Namespace
