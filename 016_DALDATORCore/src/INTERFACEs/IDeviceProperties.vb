' Descriptive device properties, each exposed as an IPARAM: name, serial and article numbers, ID,
' St, Su, pa, firmware version and measurement range, alongside LoadProperties.
Namespace INTERFACEs
    Public Interface IDeviceProperties

        Overloads Sub LoadProperties()


        ReadOnly Property Name() As IPARAM

        ReadOnly Property SerialNumber() As IPARAM
        ReadOnly Property ArticleNumber() As IPARAM

        ReadOnly Property ID() As IPARAM

        ReadOnly Property St() As IPARAM
        ReadOnly Property Su() As IPARAM
        ReadOnly Property pa() As IPARAM

        ReadOnly Property FirmwareVersion() As IPARAM

        ReadOnly Property MeasurementRange() As IPARAM
    End Interface
End Namespace
