' Supplies logging handlers for port and discovery events. Each writes a header line and then
' selected fields of its argument record through WriteLine from the imported debugger module. The
' handlers take their arguments ByRef to match the event signatures but only read them.
' OnDiscoverFound chooses which settings to dump from the found flags, and OnDiscoverProgressed
' writes nothing.
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.Port.Port
Imports DALDATOR.MyLogger.DllApiDebugger

Namespace API.Event
Public Module [Event]

#Region "Logging"
    Public Sub OnPortOpened(ByRef e As PortOpenedEventArgs)
        WriteLine("OnPortOpen ...")
        ' The tab inside each string indents field lines under the header line. Values are joined
        ' with &, so Booleans appear as True or False.
        WriteLine("	e.PortName=" & e.PortName)
        WriteLine("	e.ErrorMessage=" & e.ErrorMessage)
    End Sub
    Public Sub OnPortClosing(ByRef e As PortClosingEventArgs)
        WriteLine("OnPortClosing ...")
        WriteLine("	e.PortName=" & e.PortName)
        ' This shows CancelClosingThisPort as it stands when this handler runs; the handler itself
        ' never changes it.
        WriteLine("	e.CancelClosingThisPort=" & e.CancelClosingThisPort)
    End Sub
    Public Sub OnPortClosed(ByRef e As PortClosedEventArgs)
        WriteLine("OnPortClose ...")
        WriteLine("	e.PortName=" & e.PortName)
    End Sub
    Public Sub OnDiscoverBegin(ByRef e As DiscoverBeginEventArgs)
        WriteLine("OnDiscoverBegin ...")
        ' For address, baud rate and port alike, the maximum bound is logged before its minimum.
        WriteLine("	e.DiscoverAddressUiMax=" & e.DiscoverAddressUiMax)
        WriteLine("	e.DiscoverAddressUiMin=" & e.DiscoverAddressUiMin)
        WriteLine("	e.DiscoverBaudRateUiMax=" & e.DiscoverBaudRateUiMax)
        WriteLine("	e.DiscoverBaudRateUiMin=" & e.DiscoverBaudRateUiMin)
        WriteLine("	e.DiscoverPortUiMax=" & e.DiscoverPortUiMax)
        WriteLine("	e.DiscoverPortUiMin=" & e.DiscoverPortUiMin)

    End Sub
    ''' <summary>
    ''' The body is empty, so progress events leave no trace in the log.
    ''' </summary>
    Public Sub OnDiscoverProgressed(ByRef e As DiscoverProgressedEventArgs)
    End Sub
    Public Sub OnDiscoverFound(ByRef e As DiscoverFoundEventArgs)
        WriteLine("OnDiscoverFound ...")
        ' The three flags are logged first in every case, so a record with neither flag set yields
        ' only these lines after the header.
        WriteLine("	e.IgnoreFoundDeviceSensor=" & e.IgnoreFoundDeviceSensor)
        WriteLine("	e.DeviceFound=" & e.DeviceFound)
        WriteLine("	e.SensorFound=" & e.SensorFound)
        ' SensorFound is checked first, so when both flags are True only the sensor settings are
        ' logged. DeviceSettings is read only when SensorFound is False and DeviceFound is True.
        If e.SensorFound = True Then
            WriteLine("	e.SensorSettings.Address=" & e.SensorSettings.Address)
            WriteLine("	e.SensorSettings.Number=" & e.SensorSettings.Number)
            WriteLine("	e.SensorSettings.Header.ArticleNumber=" & e.SensorSettings.Header.ArticleNumber)
            WriteLine("	e.SensorSettings.Header.CommunicationInterface=" & e.SensorSettings.Header.CommunicationInterface)
            WriteLine("	e.SensorSettings.Header.IdentificationNumber=" & e.SensorSettings.Header.IdentificationNumber)
            WriteLine("	e.SensorSettings.Header.Name=" & e.SensorSettings.Header.Name)
            WriteLine("	e.SensorSettings.Header.FirmwareVersion=" & e.SensorSettings.Header.FirmwareVersion)
            WriteLine("	e.SensorSettings.Header.Serialnumber=" & e.SensorSettings.Header.Serialnumber)
            WriteLine("	e.SensorSettings.Header.Status_sc=" & e.SensorSettings.Header.Status_sc)
            WriteLine("	e.SensorSettings.Header.Status_st=" & e.SensorSettings.Header.Status_st)
            WriteLine("	e.SensorSettings.Header.Status_su=" & e.SensorSettings.Header.Status_su)
        ElseIf e.DeviceFound = True Then
            WriteLine("	e.DeviceSettings.b7Bits=" & e.DeviceSettings.b7Bits)
            WriteLine("	e.DeviceSettings.Address=" & e.DeviceSettings.Address)
            WriteLine("	e.DeviceSettings.Baudrate=" & e.DeviceSettings.Baudrate)
            WriteLine("	e.DeviceSettings.Number=" & e.DeviceSettings.Number)
            ' The labels differ from the property names here: Port carries PortName and
            ' SensorNumber carries SensorCount, which matters when searching the log.
            WriteLine("	e.DeviceSettings.Port=" & e.DeviceSettings.PortName)
            WriteLine("	e.DeviceSettings.SensorNumber=" & e.DeviceSettings.SensorCount)
            WriteLine("	e.DeviceSettings.Header.ArticleNumber=" & e.DeviceSettings.Header.ArticleNumber)
            WriteLine("	e.DeviceSettings.Header.CommunicationInterface=" & e.DeviceSettings.Header.CommunicationInterface)
            WriteLine("	e.DeviceSettings.Header.IdentificationNumber=" & e.DeviceSettings.Header.IdentificationNumber)
            WriteLine("	e.DeviceSettings.Header.Name=" & e.DeviceSettings.Header.Name)
            WriteLine("	e.DeviceSettings.Header.FirmwareVersion=" & e.DeviceSettings.Header.FirmwareVersion)
            WriteLine("	e.DeviceSettings.Header.Serialnumber=" & e.DeviceSettings.Header.Serialnumber)
            WriteLine("	e.DeviceSettings.Header.Status_sc=" & e.DeviceSettings.Header.Status_sc)
            WriteLine("	e.DeviceSettings.Header.Status_st=" & e.DeviceSettings.Header.Status_st)
            WriteLine("	e.DeviceSettings.Header.Status_su=" & e.DeviceSettings.Header.Status_su)

        End If

    End Sub
    Public Sub OnDiscoverCompleted(ByRef e As DiscoverCompletedEventArgs)
        WriteLine("OnDiscoverCompleted ...")
        ' Only the total count is logged at completion; details of each device appear only in the
        ' earlier OnDiscoverFound lines.
        WriteLine("	e.TotalFoundDeviceCount=" & e.TotalFoundDeviceCount)
    End Sub
#End Region


End Module
End Namespace
