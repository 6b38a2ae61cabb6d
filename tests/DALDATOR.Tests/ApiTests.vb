' Tests the port, discovery, parameter, sensor-file, conversion, image and configuration-file API
' modules end to end, against the driver devices on COM1 and COM2 and against the plug-in reached
' through the port named in its settings. One-time setup writes the registry value the plug-in
' looks for, points the settings-file folder at a fresh temp folder and opens both driver ports.
' Every test therefore shares one driver state and may assume both ports are already open.
' Discovery runs through two helpers that switch off one source of devices for the call. Tests
' that move a device away from the state others expect, such as its unit or address, write it back
' at the end.
Imports System.Runtime.Serialization
Imports DALDATOR.API.Cons.Cons
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.Parameter.Parameter
Imports DALDATOR.API.Port.Port
Imports NUnit.Framework

''' <summary>
''' The API modules of DALDATOR.API (012 + 003) over the stand-in native driver (stubs/pyapi:
''' COM1 holds device 00 and device 01 with sensors S1 and S2, COM2 device 05 at 9600 baud) and the
''' RedLab plug-in over the MccDaq stand-in.
''' </summary>
<TestFixture>
Public Class ApiTests

    ''' <summary>
    ''' Registry path under HKEY_LOCAL_MACHINE for the installer's assembly entry. Setup and
    ''' teardown both reach it through CreateSubKey, which opens the key when it already exists and
    ''' creates it otherwise.
    ''' </summary>
    Private Const RedLabKey As String = "SOFTWARE\Classes\Installer\Assemblies\Global"
    ''' <summary>
    ''' The value name is the full assembly identity text, with its quotes doubled for VB. Setup
    ''' stores it as a one-item multi-string.
    ''' </summary>
    Private Const RedLabValue As String = "MccDaq,Version=""2.9.0.0"",PublicKeyToken=""A37EEFCF5C6CA10A"",Culture=""neutral"",FileVersion=""2.9.0.0"",ProcessorArchitecture=""MSIL"""
    ''' <summary>
    ''' Temp folder that receives the .sen and .pyr files the save tests write. It is created fresh
    ''' for each fixture run and deleted with its contents at teardown.
    ''' </summary>
    Private folder As String

    <OneTimeSetUp>
    Public Sub SetUp()
        ' The plug-in's registry gate: the installer entry of the MccDaq assembly.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RedLabKey).SetValue(RedLabValue, New String() {"MccDaq"}, Microsoft.Win32.RegistryValueKind.MultiString)
        ' The "N" format gives the GUID as 32 hex digits without dashes, so the folder name is
        ' unique and contains only plain characters.
        folder = IO.Path.Combine(IO.Path.GetTempPath(), "api-tests-" & Guid.NewGuid.ToString("N"))
        ' The sensor and device file APIs write into this folder, so every file the tests create
        ' stays inside it.
        DALDATOR.MySettings.DllApiSettings.FolderPyr = folder
        ' Both driver ports are opened once for the whole fixture, and later tests address their
        ' devices without opening them again.
        OpenPort("COM1", 0)
        OpenPort("COM2", 0)
    End Sub

    <OneTimeTearDown>
    Public Sub TearDown()
        ' With False, DeleteValue does not throw when the value is missing, so teardown still runs
        ' if setup stopped before SetValue.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RedLabKey).DeleteValue(RedLabValue, False)
        ' Directory.Delete throws on a missing folder, and the folder only exists once a save test
        ' has written into it.
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Runs Discover over a single port with third-party discovery switched off, so only the
    ''' driver's devices are reported. Each found event is added to the given list, and the helper
    ''' returns Discover's message: "" on success and "canceled" when the progress handler cancels.
    ''' The setting is restored in the Finally block even if Discover throws.
    ''' </summary>
    Private Shared Function DiscoverDriver(port As String, adr As Integer, found As List(Of DiscoverFoundEventArgs), Optional onprogress As OnDiscoverProgressedDelegate = Nothing) As String
        Dim third = DALDATOR.MySettings.DllApiSettings.Discover3partEnabled
        DALDATOR.MySettings.DllApiSettings.Discover3partEnabled = False
        Try
            ' Discover fills in the device count, but this helper throws the count away.
            Dim devcnt = 0
            ' The lambda takes its event ByRef to match the delegate. The handlers passed as
            ' Nothing are simply not called.
            Return Discover(devcnt, DISC_DEVMAX, port, PORT_TYPE.ALL, adr, DISC_BAUD_ALL, 1, 0, Nothing, onprogress, Sub(ByRef e) found.Add(e), Nothing, Nothing, Nothing, Nothing)
        Finally
            DALDATOR.MySettings.DllApiSettings.Discover3partEnabled = third
        End Try
    End Function

    <Test>
    Public Sub Discover_ReportsDevicesThenTheirSensorsAndCountsDevices()
        Dim found As New List(Of DiscoverFoundEventArgs)
        Dim completed As DiscoverCompletedEventArgs = Nothing
        Dim devcnt = 0
        ' Switched off so the count covers only the two driver devices on COM1, and switched back
        ' on right after the call.
        DALDATOR.MySettings.DllApiSettings.Discover3partEnabled = False
        Dim result = Discover(devcnt, DISC_DEVMAX, "COM1", PORT_TYPE.ALL, DISC_ADR_ALL, DISC_BAUD_ALL, 1, 0, Nothing, Nothing,
                              Sub(ByRef e) found.Add(e), Sub(ByRef e) completed = e, Nothing, Nothing, Nothing)
        DALDATOR.MySettings.DllApiSettings.Discover3partEnabled = True
        Assert.AreEqual("", result)
        ' The count covers devices only: four found events, but two devices.
        Assert.AreEqual(2, devcnt)
        Assert.AreEqual(2, completed.TotalFoundDeviceCount)
        ' Each device is reported before its sensors. Device 00 has no sensors and device 01 has
        ' S1 and S2, so the projection gives the device address alone for device events and
        ' "device sensor" for sensor events.
        Assert.AreEqual({"00", "01", "01 S1", "01 S2"}, found.Select(Function(f) If(f.SensorFound, f.DeviceSettings.Address & " " & f.SensorSettings.Address, f.DeviceSettings.Address)).ToArray)
        ' found(1) is the event for device 01 itself, carrying its header, sensor count and baud
        ' rate.
        Assert.AreEqual("PYRO 20M", found(1).DeviceSettings.Header.Name)
        Assert.AreEqual(2, found(1).DeviceSettings.SensorCount)
        Assert.AreEqual(19200, found(1).DeviceSettings.Baudrate)
        ' found(3) is the event for S2, whose sensor number is 2.
        Assert.AreEqual(2, found(3).SensorSettings.Number)
    End Sub

    <Test>
    Public Sub Discover_FiltersByAddressAndStopsOnCancel()
        Dim found As New List(Of DiscoverFoundEventArgs)
        ' Address 1 limits the scan to device "01": its own event plus its two sensors makes 3.
        DiscoverDriver("COM1", 1, found)
        Assert.AreEqual(3, found.Count)
        Assert.IsTrue(found.All(Function(f) f.DeviceSettings.Address = "01"))

        found.Clear()
        ' The progress handler cancels at the very first progress report, so nothing is found and
        ' Discover returns "canceled".
        Dim result = DiscoverDriver("COM1", DISC_ADR_ALL, found, Sub(ByRef e) e.CancelDiscover = True)
        Assert.AreEqual(0, found.Count)
        Assert.AreEqual("canceled", result)
    End Sub

    <Test>
    Public Sub Ports_OpenReportsEachPortAndClosingCanBeRefused()
        Dim opened As New List(Of PortOpenedEventArgs)
        Dim found = 0, openedcnt = 0
        ' OpenPorts fills found and openedcnt through its ByRef arguments and raises one opened
        ' event for COM3. An empty return string means success.
        Assert.AreEqual("", OpenPorts(found, openedcnt, "COM3", PORT_TYPE.ALL, Sub(ByRef e) opened.Add(e)))
        Assert.AreEqual(1, openedcnt)
        Assert.IsTrue(opened.Single.PortOpened)
        Assert.IsTrue(PortOpened("COM3"))

        ' The closing handler sets CancelClosingThisPort, so the close is refused and COM3 stays
        ' open.
        ClosePort("COM3", Sub(ByRef e) e.CancelClosingThisPort = True, Nothing, 0)
        Assert.IsTrue(PortOpened("COM3"))
        Dim closed As PortClosedEventArgs = Nothing
        ' Without a veto the port closes, and the closed event reports the port name with an empty
        ' error message.
        ClosePort("COM3", Nothing, Sub(ByRef e) closed = e, 0)
        Assert.IsFalse(PortOpened("COM3"))
        Assert.AreEqual("COM3", closed.PortName)
        Assert.AreEqual("", closed.ErrorMessage)
        ' A port the driver doesn't know is reported through the returned message rather than by
        ' an exception.
        Assert.AreEqual("no port found", OpenPort("COM9", 0))
    End Sub

    <Test>
    Public Sub Parameters_ListedByIndex()
        ' ReadParamCount's result is converted with CInt before it is compared; the list holds at
        ' least 11 parameters.
        Assert.GreaterOrEqual(CInt(ReadParamCount()), 11)
        ' Indexes are positions in the parameter list: index 0 is temp and index 2 is emissivity
        ' in the settings group.
        Assert.AreEqual("temp", ReadParamNameByIndex(0))
        Assert.AreEqual("emissivity", ReadParamFullNameByIndex(2))
        Assert.AreEqual("True", ReadParamMeasurableByIndex(0))
        Assert.AreEqual("settings", ReadParamGroupNameByIndex(2))
    End Sub

    <Test>
    Public Sub Parameters_WriteAndReadMaskedAndUnmasked()
        ' The write returns the value as read back from the device, formatted with three decimals,
        ' so "0.95" comes back as "0.950". Across these tests, the last argument is 1 when the
        ' value is given as its masked text (°F, DigitalOut, High) and 0 when it is given raw or
        ' as a list index.
        Assert.AreEqual("0.950", WriteParamValBySettings("emi", "0.95", "COM1", "00", 19200, "", 1, 0, Nothing, Nothing, 0))
        Assert.AreEqual("0.950", ReadParamPropertyBySettings(ParameterProperty.ItemValu, True, "emi", "COM1", "00", 19200, "", True, False, Nothing))

        ' The unit is written as its text. Read unmasked it is list index 1, and temp's Units
        ' property follows the unit setting.
        Assert.AreEqual("°F", WriteParamValBySettings("unit", "°F", "COM1", "00", 19200, "", 1, 0, Nothing, Nothing, 1))
        Assert.AreEqual("1", ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, "unit", "COM1", "00", 19200, "", True, False, Nothing))
        Assert.AreEqual("°F", ReadParamPropertyBySettings(ParameterProperty.Units, True, "temp", "COM1", "00", 19200, "", True, False, Nothing))
        ' ReadParamMaskBySettings maps the raw value "0" to its text "°C" without writing
        ' anything.
        Assert.AreEqual("°C", ReadParamMaskBySettings("unit", "0", "COM1", "00", 19200, "", 1, 0, Nothing))
        ' The unit is set back to index 0 so the temperature below, and later tests, read in °C.
        WriteParamValBySettings("unit", "0", "COM1", "00", 19200, "", 1, 0, Nothing, Nothing, 0)

        ' The unmasked value is parsed with the invariant culture, so a dot separator is read the
        ' same under any thread culture.
        Dim temp = Double.Parse(ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, "temp", "COM1", "00", 19200, "", True, False, Nothing), Globalization.CultureInfo.InvariantCulture)
        Assert.That(temp, [Is].InRange(700, 900))
    End Sub

    <Test>
    Public Sub Parameters_RefusedWritesAndBadSettingsTellWhy()
        ' trans is first set to a known 0.8, so the refused write below has a value to report.
        WriteParamValBySettings("trans", "0.8", "COM2", "05", 9600, "", 1, 0, Nothing, Nothing, 0)
        ' A value out of range is refused. The write returns the unchanged 0.800, and the reason
        ' is kept as COM2's last error.
        Assert.AreEqual("0.800", WriteParamValBySettings("trans", "1.5", "COM2", "05", 9600, "", 1, 0, Nothing, Nothing, 0))
        Assert.AreEqual("value out of range", DALDATOR.API.Err.Err.ReadLastErrorMessage("COM2"))
        ' temp can't be written. The attempt only leaves "parameter is read only" as the port's
        ' last error.
        WriteParamValBySettings("temp", "100", "COM2", "05", 9600, "", 1, 0, Nothing, Nothing, 0)
        Assert.AreEqual("parameter is read only", DALDATOR.API.Err.Err.ReadLastErrorMessage("COM2"))

        ' temp belongs to the sensors of a multi-sensor device, not to the device itself
        Assert.AreEqual("False", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "temp", "COM1", "01", 19200, "", True, False, Nothing))
        ' With sensor address "S2" the same parameter is supported, whereas the device alone ("")
        ' rejects it.
        Assert.AreEqual("True", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "temp", "COM1", "01", 19200, "S2", True, False, Nothing))
        ' no device at that address: the supported scan ends with tout, other reads fail with DRV?
        Assert.AreEqual("tout", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "temp", "COM1", "42", 19200, "", True, False, Nothing))
        Assert.AreEqual("DRV?", ReadParamPropertyBySettings(ParameterProperty.DrvNumb, True, "temp", "COM1", "42", 19200, "", True, False, Nothing))
        Assert.AreEqual("time out", DALDATOR.API.Err.Err.ReadLastErrorMessage("COM1"))
    End Sub

    <Test>
    Public Sub Parameters_NewAddressAsksForANewDiscovery()
        ' A nullable structure that stays Nothing unless the reload handler is called.
        Dim reload As DALDATOR.API.Cfg.Cfg.ReloadRequiredEventArgs? = Nothing
        ' Address 7 is written as masked text and comes back as the two-digit "07". The handler
        ' reports that a new discovery is needed and names the changed parameter.
        Assert.AreEqual("07", WriteParamValBySettings("devadr", "7", "COM2", "05", 9600, "", 1, 0, Nothing, Sub(ByRef e) reload = e, 1))
        Assert.IsTrue(reload.Value.discoverrequired)
        Assert.AreEqual("devadr", reload.Value.changedparamname)
        ' The device now answers at 07, which shows that the address change took effect.
        Assert.AreEqual("True", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "emi", "COM2", "07", 9600, "", True, False, Nothing))
        ' The address is set back to 05 so the other tests find the device where they expect it.
        WriteParamValBySettings("devadr", "5", "COM2", "07", 9600, "", 1, 0, Nothing, Nothing, 0)
    End Sub

    <Test>
    Public Sub Pyr_SaveChangeLoadRestoresAndDeleteRemoves()
        Dim file = IO.Path.Combine(folder, "s2.sen")
        Dim events As New List(Of DALDATOR.API.Pyr.Pyr.PyrSaveLoadEventArgs)
        Dim onpyr As DALDATOR.API.Pyr.Pyr.OnPyrSaveLoadDelegate = Sub(ByRef e) events.Add(e)
        ' emi on S2 is set to a known 0.7 so the saved file holds that value.
        WriteParamValBySettings("emi", "0.7", "COM1", "01", 19200, "S2", 1, 0, Nothing, Nothing, 0)
        ' SaveSen raises a begin event flagged as a save, a progress event for each parameter with
        ' its current value, and a completed event last.
        Assert.AreEqual("", DALDATOR.API.Pyr.Pyr.SaveSen(file, "COM1", "01", 19200, "S2", True, False, Nothing, onpyr))
        Assert.IsTrue(events.First.bbegin AndAlso events.First.bsave)
        Assert.IsTrue(events.Last.bcompleted)
        Assert.IsTrue(events.Any(Function(e) e.bprogressed AndAlso e.eprogressed.paramname = "emi" AndAlso e.eprogressed.paramcurvalue = "0.700"))

        ' emi is changed to 0.5 so the load has something to restore.
        WriteParamValBySettings("emi", "0.5", "COM1", "01", 19200, "S2", 1, 0, Nothing, Nothing, 0)
        events.Clear()
        Assert.AreEqual("", DALDATOR.API.Pyr.Pyr.LoadSen(file, "COM1", "01", 19200, "S2", True, False, Nothing, onpyr))
        Assert.AreEqual("0.700", ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, "emi", "COM1", "01", 19200, "S2", True, False, Nothing))
        ' Exactly one progress event for emi: it is flagged as a load and as streamed, and it
        ' carries the value it replaced (0.500).
        Dim emi = events.Single(Function(e) e.bprogressed AndAlso e.eprogressed.paramname = "emi")
        Assert.IsTrue(emi.bload AndAlso emi.eprogressed.bstreamed)
        Assert.AreEqual("0.500", emi.eprogressed.paramoldvalue)

        ' Once DeleteSen removes the file, LoadSen on the same path returns a non-empty error
        ' message.
        Assert.AreEqual("", DALDATOR.API.Pyr.Pyr.DeleteSen(file, "COM1", "01", 19200, "S2", True, False, Nothing, onpyr))
        Assert.IsFalse(IO.File.Exists(file))
        Assert.IsNotEmpty(DALDATOR.API.Pyr.Pyr.LoadSen(file, "COM1", "01", 19200, "S2", True, False, Nothing, onpyr))
    End Sub

    <Test>
    Public Sub Pyr_AllDevicesOfTheDiscoveryAndCancel()
        ' The discovery fills the device list that SavePyrs and LoadPyrs read when given -1. Its
        ' found events are not needed here.
        DiscoverDriver("COM1", DISC_ADR_ALL, New List(Of DiscoverFoundEventArgs))
        Dim events As New List(Of DALDATOR.API.Pyr.Pyr.PyrSaveLoadEventArgs)
        Assert.AreEqual("", DALDATOR.API.Pyr.Pyr.SavePyrs(-1, 0, Nothing, Sub(ByRef e) events.Add(e)))
        ' One .pyr file per discovered device, so the two COM1 devices give two files.
        Assert.AreEqual(2, IO.Directory.GetFiles(folder, "*.pyr").Length)
        Assert.IsTrue(events.Any(Function(e) e.devno = 2 AndAlso e.bprogressed))
        Dim pyr = IO.File.ReadAllText(IO.Path.Combine(folder, "PYRO 20M_20511.pyr"))
        ' The file for device 01 holds a section for each of its sensors.
        StringAssert.Contains("[S1]", pyr)
        StringAssert.Contains("[S2]", pyr)

        ' The handler cancels at the first event, so LoadPyrs stops and returns "canceled".
        Dim canceled = DALDATOR.API.Pyr.Pyr.LoadPyrs(-1, 0, Nothing, Sub(ByRef e) e.bcancel = True)
        Assert.AreEqual("canceled", canceled)
    End Sub

    <Test>
    Public Sub Conv_DotBecomesTheCultureSeparator()
        ' The thread culture is saved and restored in Finally, so a failed assertion doesn't leave
        ' de-DE for later tests.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ' Under de-DE the dot becomes a comma. With 0.001 as the second argument, "0.95" is
            ' padded to three decimals, and text that is not a number comes back unchanged.
            Assert.AreEqual("12,5", DALDATOR.API.Conv.Conv.dot2comma("12.5", 1, False))
            Assert.AreEqual("0,950", DALDATOR.API.Conv.Conv.dot2comma("0.95", 0.001, False))
            Assert.AreEqual("°C", DALDATOR.API.Conv.Conv.dot2comma("°C", 0.001, False))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Test>
    Public Sub RedLab_PlugInAddsBoardsAndAnswersForItsPort()
        Dim binder As New DALDATOR.AP3.AP3Binder
        Dim port = DALDATOR.AP3.RedLab.MySettings.LNG_REDLAB_PORT_NAME
        ' The check succeeds because of the registry value written in setup.
        Assert.IsTrue(DALDATOR.AP3.RedLab.RedLabInstalled())
        ' The plug-in adds its own port to the list of available ports.
        Assert.Contains(port, AvailablePortsOf())

        Dim found As New List(Of DiscoverFoundEventArgs)
        ' Two boards are found. Each board reports itself and then 16 entries for its lines, which
        ' the count groups as 8 + 8.
        Assert.AreEqual(2, DiscoverPlugIns(found))
        Assert.AreEqual(2 * (1 + 8 + 8), found.Count)
        ' Event 0 is the first board, and 1 to 4 are A_CH0 to A_CH3, so found(4) is A_CH3.
        Assert.AreEqual("A_CH3", found(4).SensorSettings.Address)

        ' The result is not used; the call sits between discovery and the first parameter read, as
        ' in the other plug-in tests.
        ReadParamCount()
        ' Plug-in reads take baud 0. The unmasked analog reading of A_CH1 on board 00 lies in
        ' -10..10.
        Dim volts = ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, "ai_reading", port, "00", 0, "A_CH1", True, False, Nothing)
        Assert.That(Double.Parse(volts), [Is].InRange(-10, 10))
        ' DIO2 is switched to output first, before its state is written.
        WriteParamValBySettings("io_direction", "DigitalOut", port, "01", 0, "DIO2", 1, 0, Nothing, Nothing, 1)
        Assert.AreEqual("High", WriteParamValBySettings("io_state", "High", port, "01", 0, "DIO2", 1, 0, Nothing, Nothing, 1))
        ' ai_range is supported on an analog channel but not on a digital line.
        Assert.AreEqual("True", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "ai_range", port, "00", 0, "A_CH1", True, False, Nothing))
        Assert.AreEqual("False", ReadParamPropertyBySettings(ParameterProperty.ItemOpto, True, "ai_range", port, "00", 0, "DIO1", True, False, Nothing))
        ' None of the calls above left an error on the plug-in port.
        Assert.AreEqual("", DALDATOR.API.Err.Err.ReadLastErrorMessage(port))

        Dim key As String = Nothing
        Dim image As Bitmap = Nothing
        ' With only the port given, the image key is the plug-in port's own, and an image is
        ' returned.
        DALDATOR.API.Image.Image.GetImageBySettings(key, image, port, "", 0, "", "")
        Assert.AreEqual("port_redlab", key)
        Assert.IsNotNull(image)
    End Sub

    <Test>
    Public Sub RedLab_ConfigurationFileKeepsBoardSettings()
        Dim binder As New DALDATOR.AP3.AP3Binder
        Dim port = DALDATOR.AP3.RedLab.MySettings.LNG_REDLAB_PORT_NAME
        DiscoverPlugIns(New List(Of DiscoverFoundEventArgs))
        ReadParamCount()
        ' The range is set to Bip2Volts so the saved configuration carries a known value.
        WriteParamValBySettings("ai_range", "Bip2Volts", port, "00", 0, "A_CH0", 1, 0, Nothing, Nothing, 1)
        ' A SerializationInfo collects what FileStreamSaving adds, the way a configuration file
        ' save would.
        Dim info As New SerializationInfo(GetType(Object), New FormatterConverter)
        DALDATOR.API.File.File.FileStreamSaving(New DALDATOR.Devices.FileStreamSavingEventArgs("test.cfg", Nothing, info, Nothing))
        Dim saved As New Dictionary(Of String, Object)
        Dim it = info.GetEnumerator()
        ' The entries are copied into a dictionary so one can be looked up by name.
        While it.MoveNext()
            saved(it.Name) = it.Value
        End While
        Dim sn = ReadParamPropertyBySettings(ParameterProperty.ItemValu, True, "RL_sn", port, "00", 0, "", True, False, Nothing)
        ' Board settings are keyed by the board's serial number, channel and parameter, so the key
        ' is built from the RL_sn read above.
        Assert.AreEqual("Bip2Volts", saved(String.Format("RedLab_{0}_A_CH0_ai_range", sn)))

        ' The range is changed so the load below has to bring Bip2Volts back.
        WriteParamValBySettings("ai_range", "Bip10Volts", port, "00", 0, "A_CH0", 1, 0, Nothing, Nothing, 1)
        ' Loading from the same info object restores the saved range.
        DALDATOR.API.File.File.FileStreamLoadBegin(New DALDATOR.Devices.FileStreamLoadBeginEventArgs("test.cfg", Nothing, info, Nothing))
        Assert.AreEqual("Bip2Volts", ReadParamPropertyBySettings(ParameterProperty.ItemValu, True, "ai_range", port, "00", 0, "A_CH0", True, False, Nothing))
    End Sub

    <Test>
    Public Sub RedLab_UnmaskedWritesTakeTheListIndexTheUnmaskedReadGives()
        Dim binder As New DALDATOR.AP3.AP3Binder
        Dim port = DALDATOR.AP3.RedLab.MySettings.LNG_REDLAB_PORT_NAME
        DiscoverPlugIns(New List(Of DiscoverFoundEventArgs))
        ReadParamCount()
        ' Unmasked, a range is its index in the offered list: 1 is Bip2Volts.
        WriteParamValBySettings("ai_range", "1", port, "00", 0, "A_CH2", 1, 0, Nothing, Nothing, 0)
        Assert.AreEqual("Bip2Volts", ReadParamPropertyBySettings(ParameterProperty.ItemValu, True, "ai_range", port, "00", 0, "A_CH2", True, False, Nothing))
        Assert.AreEqual("1", ReadParamPropertyBySettings(ParameterProperty.ItemValu, False, "ai_range", port, "00", 0, "A_CH2", True, False, Nothing))
        ' A line set to output by its unmasked index has an editable state, read masked or not.
        Dim output = CStr(DALDATOR.AP3.RedLab.DIODirectionList.IndexOf("DigitalOut"))
        WriteParamValBySettings("io_direction", output, port, "01", 0, "DIO3", 1, 0, Nothing, Nothing, 0)
        Assert.AreEqual("DigitalOut", ReadParamPropertyBySettings(ParameterProperty.ItemValu, True, "io_direction", port, "01", 0, "DIO3", True, False, Nothing))
        ' Once the line is an output, io_state is editable both unmasked and masked.
        Assert.AreEqual("True", ReadParamPropertyBySettings(ParameterProperty.ItemEdit, False, "io_state", port, "01", 0, "DIO3", True, False, Nothing))
        Assert.AreEqual("True", ReadParamPropertyBySettings(ParameterProperty.ItemEdit, True, "io_state", port, "01", 0, "DIO3", True, False, Nothing))
    End Sub

    ''' <summary>
    ''' Runs a discovery over all ports with the driver's own discovery off, so only plug-in boards
    ''' are reported, and returns the device count. The setting is set back to True, not to its
    ''' earlier value.
    ''' </summary>
    Private Shared Function DiscoverPlugIns(found As List(Of DiscoverFoundEventArgs)) As Integer
        Dim devcnt = 0
        DALDATOR.MySettings.DllApiSettings.DiscoverDaldatorEnabled = False
        Try
            Discover(devcnt, DISC_DEVMAX, "", PORT_TYPE.ALL, DISC_ADR_ALL, DISC_BAUD_ALL, 1, 0, Nothing, Nothing, Sub(ByRef e) found.Add(e), Nothing, Nothing, Nothing, Nothing)
        Finally
            DALDATOR.MySettings.DllApiSettings.DiscoverDaldatorEnabled = True
        End Try
        Return devcnt
    End Function

    Private Shared Function AvailablePortsOf() As String()
        ' Lists the available ports by reading the count once and then each index from 0 to count
        ' - 1.
        Return Enumerable.Range(0, ReadAvailablePortCount(PORT_TYPE.ALL)).Select(Function(i) ReadAvailablePortByIndex(i, PORT_TYPE.ALL)).ToArray
    End Function

End Class
