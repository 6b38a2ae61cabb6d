Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports NUnit.Framework

''' <summary>
''' 025's UPP device classes as DALDATOR.exe joins them, against the stand-in pyrometer of
''' stubs/upp (TCP on 127.0.0.1, discovery answered only to 127.0.0.0/8).
''' </summary>
<TestFixture, NonParallelizable, Order(1)>
Public Class ProgramTests

    Private _stub As Process
    Private _tcpPort As Integer

    ''' <summary>Starts stubs/upp/upp_stub.py on a free port of 127.0.0.1 and waits until it serves.</summary>
    Private Shared Function StartStub(ByVal args As String, ByRef tcpPort As Integer) As Process
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start() : tcpPort = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        Dim script = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "stubs", "upp", "upp_stub.py")
        Dim p = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --tcp {1} {2}", script, tcpPort, args)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine() ' "UPP stand-in ready"
        Return p
    End Function

    <OneTimeSetUp>
    Public Sub StartStandIn()
        _stub = StartStub("", _tcpPort)
    End Sub

    <OneTimeTearDown>
    Public Sub StopStandIn()
        If _stub IsNot Nothing AndAlso Not _stub.HasExited Then _stub.Kill()
    End Sub

    ''' <summary>
    ''' TcpPort.Open returns once the socket is connected; its first receive is set up by the
    ''' connect callback a moment later, so the first request waits for that.
    ''' </summary>
    Private Shared Sub OpenPort(ByVal port As PORT)
        port.Open()
        Threading.Thread.Sleep(200)
    End Sub

    ''' <summary>A device on a loopback TCP port: serve talks to the one client until the port closes.</summary>
    Private Shared Function StartTcpDevice(ByVal serve As Action(Of Net.Sockets.Socket)) As Net.Sockets.TcpListener
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim device As New Threading.Thread(Sub()
                                               Using client = listener.AcceptSocket()
                                                   Try
                                                       serve(client)
                                                   Catch ex As Exception ' the port closed
                                                   End Try
                                               End Using
                                           End Sub) With {.IsBackground = True}
        device.Start()
        Return listener
    End Function

    Private Function OpenDevice() As DaldatorDevice
        Dim dev As New DaldatorDevice(New DaldatorTcpPort("127.0.0.1", _tcpPort), "00", 19200)
        OpenPort(dev.PORT)
        Return dev
    End Function

    <Test>
    Public Sub ParamPanel_ShowingTheMasksWithoutLoading_EndsTheLoadingState()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        Try
            Dim panel = CType(dev.ParamPanel, ParamPanel)
            panel.CheckBox_bLoad.Checked = False ' its "load" box unchecked: the masks are shown, not read
            panel.LoadParameters(0)
            Assert.IsFalse(panel.LoadRunning)
            Assert.IsTrue(panel.Button_load.Enabled)
        Finally
            dev.Dispose() ' the panel answers the uploads of every device until its device is gone
        End Try
    End Sub

    <Test>
    Public Sub Pi6000_ThatStopsAnswering_IsReportedLost()
        Dim link As String = Nothing
        Dim stub = StartPtyStub("--pi6000", link)
        Dim pi As New pi6000()
        Try
            pi.Connect(link)
            Process.Start("kill", "-STOP " & stub.Id).WaitForExit() ' the controller falls silent, its port stays open
            Try
                Assert.Throws(Of pi6000LostException)(AddressOf pi.ReadCurStates)
                Assert.Throws(Of pi6000LostException)(AddressOf pi.TryThrowPi6000LostException)
            Finally
                Process.Start("kill", "-CONT " & stub.Id).WaitForExit()
            End Try
        Finally
            pi.Disconnect()
            ReleaseThisThreadsLogFile()
            StopPtyStub(stub, link)
        End Try
    End Sub

    <Test>
    Public Sub Discover_OnTcp_FindsTheDeviceOnItsPort()
        ' Its own stand-in, started just now: on loopback the broadcast reaches only the last
        ' listener bound to UDP 6601, and another run of these tests may have one.
        Dim udpPort As Integer
        Dim udpStub = StartStub("--udp", udpPort)
        Try
            Dim template As New DaldatorDevice()
            Dim progress As New DiscoverAsyncProgress()
            Dim mainPort As New DaldatorTcpPort("127.0.0.1", -1)
            Dim subPort = template.GetDiscoverSubPorts(progress, mainPort, New DeviceCollection From {template}).OfType(Of PORT).FirstOrDefault(Function(p) p.ToTCP.Portnumber = udpPort)
            Assert.IsNotNull(subPort)
            OpenPort(subPort)
            Try
                template.doDiscover(progress, subPort)
            Finally
                subPort.Close()
            End Try
            ' (Its header load is left to LoadDeviceHeader_…: discovery asks "ve" with a 52 ms
            ' budget over TCP, and on a busy machine a late answer is read by the next request.)
            Assert.AreEqual(1, progress.FoundDevices.Count)
            Assert.AreSame(subPort, progress.FoundDevices(0).PORT)
            Assert.IsTrue(subPort.ToTCP_DALDATOR.IsCLAdapter)
        Finally
            udpStub.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' Mono's SerialPort opens a pty only with stubs/upp/ptyshim.c preloaded (it asks the modem
    ''' lines, which a pty lacks): the serial tests run when the test run has LD_PRELOAD=ptyshim.so.
    ''' </summary>
    Private Shared Function StartPtyStub(ByVal args As String, ByRef link As String) As Process
        If Not If(Environment.GetEnvironmentVariable("LD_PRELOAD"), "").Contains("ptyshim") Then
            Assert.Ignore("serial pty test: needs LD_PRELOAD=bin/ptyshim.so (gcc -shared -fPIC -o bin/ptyshim.so stubs/upp/ptyshim.c -ldl)")
        End If
        link = IO.Path.Combine(IO.Path.GetTempPath(), "ttyUPP" & Guid.NewGuid().ToString("N"))
        Dim tcpPort As Integer
        Dim p = StartStub(String.Format("--pty ""{0}"" {1}", link, args), tcpPort)
        Dim until = Date.Now.AddSeconds(5)
        While Not IO.File.Exists(link) AndAlso Date.Now < until
            Threading.Thread.Sleep(20)
        End While
        Return p
    End Function

    Private Shared Sub StopPtyStub(ByVal stub As Process, ByVal link As String)
        stub.Kill()
        IO.File.Delete(link)
    End Sub

    <Test>
    Public Sub Discover_OnAComPort_FindsTheDeviceAtTheBroadcastAddress()
        Dim link As String = Nothing
        Dim stub = StartPtyStub("", link)
        Try
            Dim template As New DaldatorDevice()
            Dim progress As New DiscoverAsyncProgress()
            Dim port As New ComPort(link)
            For Each subPort As PORT In template.GetDiscoverSubPorts(progress, port, New DeviceCollection From {template})
                subPort.Open()
                Try
                    template.doDiscover(progress, subPort)
                Finally
                    subPort.Close()
                End Try
            Next
            Assert.AreEqual(1, progress.FoundDevices.Count)
            Dim found = CType(progress.FoundDevices(0), DaldatorDevice)
            Assert.AreSame(port, found.PORT)
            Assert.AreEqual(19200, CInt(port.Baudrate)) ' the first rate tried, from the top of the list
            Assert.AreEqual(25, found.ID) ' its header, loaded when it was found
        Finally
            StopPtyStub(stub, link)
        End Try
    End Sub

    <Test>
    Public Sub Pi6000_Connect_ReadsItsPyrometer_AndManualOperatingHeatsTowardsTheSetpoint()
        Dim link As String = Nothing
        Dim stub = StartPtyStub("--pi6000", link)
        Dim pi As New pi6000()
        Try
            pi.Connect(link)
            Assert.AreEqual("01", pi.PyroAddress)
            Assert.AreEqual(New Range(300, 3000), pi.PyroTotalRange)
            Assert.IsFalse(pi.Running)
            pi.TemperatureWanted = 700 : pi.Ymax = 80 : pi.Kp = 2.5 : pi.Ti = 1000
            pi.StartManualOperating()
            Assert.IsTrue(pi.Running)
            Assert.AreEqual(700, pi.TemperatureWanted) ' as the controller took it
            Assert.AreEqual(80.0, pi.Ymax, 0.01)
            Assert.AreEqual(2.5, pi.Kp, 0.01)
            pi.ReadCurStates()
            Dim first = pi.TemperatureActual
            Threading.Thread.Sleep(300)
            pi.ReadCurStates()
            Assert.Greater(pi.TemperatureActual, first)
            Assert.Greater(pi.Ycur, 0.0)
            pi.StopManualOperating()
            Assert.IsFalse(pi.Running)
            Assert.AreEqual(700, pi.TemperatureWanted) ' stopping keeps the setpoint
        Finally
            pi.Disconnect()
            ReleaseThisThreadsLogFile()
            StopPtyStub(stub, link)
        End Try
    End Sub

    ''' <summary>
    ''' pi6000 logs its traffic through DALDATOR.Core's My.Application.Log: one log per thread (and
    ''' per test, as NUnit gives each test its own call context), all writing one file. Mono's
    ''' FileLogTraceListener keeps that file open and, unlike .NET's, takes no other name when it
    ''' is in use: while one log holds it, another's pi6000 cannot log and its Connect fails. So
    ''' each PI6000 test closes the log it wrote (it opens again on its next entry).
    ''' </summary>
    Private Shared Sub ReleaseThisThreadsLogFile()
        Dim app = GetType(pi6000).Assembly.GetType("DALDATOR.Core.My.MyProject").GetProperty("Application", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        CType(app.GetType().GetProperty("Log").GetValue(app), Microsoft.VisualBasic.Logging.Log).DefaultFileLogWriter.Close()
    End Sub

    <Test>
    Public Sub Pi6000Control_Connects_TakesTheSetpointFromItsTrackBar_StartsAndStops()
        ' Nothing in the program creates pi6000Control or 025's other PI6000 panels: it is hosted
        ' here with the wanted-temperature track bar joined to it, as their own code joins them.
        Dim link As String = Nothing
        Dim stub = StartPtyStub("--pi6000", link)
        Dim messages As New List(Of String)
        Dim connected As New Threading.ManualResetEvent(False), started As New Threading.ManualResetEvent(False)
        Dim stopped As New Threading.ManualResetEvent(False), closed As New Threading.ManualResetEvent(False)
        Try
            Using host As New Form, control As New pi6000Control, trackBar As New pi6000WantedTempTrackBar With {.pi6000Control = control}, guard As New Timer With {.Interval = 100}
                ' a message box of its worker (an error) is noted (Mono's box keeps its text in
                ' msgbox_text) and closed: the test fails, not hangs
                AddHandler guard.Tick, Sub()
                                           For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot host AndAlso x.Visible).ToList()
                                               messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                               f.Close()
                                           Next
                                       End Sub
                AddHandler control._Connected, Sub(s, e) connected.Set()
                AddHandler control._ManualOperatingStarted, Sub(s, e) started.Set()
                AddHandler control._ManualOperatingStopped, Sub(s, e) stopped.Set()
                AddHandler control._Closed, Sub(s, e) closed.Set()
                AddHandler control._Disconnected, Sub(s, e) ReleaseThisThreadsLogFile() ' (raised on its worker)
                guard.Start()
                host.Controls.Add(control)
                host.Controls.Add(trackBar)
                host.Show() ' its Load starts the worker that does the controller's I/O
                Try
                    control.pi6000Parameters.Portname = link ' as its port and address boxes set them
                    control.pi6000Parameters.Address = "99"
                    Click(control._button_connection)
                    Assert.IsTrue(PumpUntil(connected, 10000), String.Join("; ", messages))
                    Assert.AreEqual(New Range(300, 3000), New Range(trackBar.Minimum, trackBar.Maximum)) ' its pyrometer's sub range
                    trackBar.Value = 700
                    Click(control._button_startStop)
                    Assert.IsTrue(PumpUntil(started, 10000), String.Join("; ", messages))
                    ' once started, the control sends the track bar's value as the controller's set point
                    Assert.IsTrue(PumpUntil(Function() control.pi6000.TemperatureWanted = 700, 5000), String.Join("; ", messages))
                    Assert.IsTrue(control.pi6000Running)
                    Dim first = control.pi6000.TemperatureActual
                    Assert.IsTrue(PumpUntil(Function() control.pi6000.TemperatureActual > first, 5000)) ' its worker reads the heating controller
                    Click(control._button_startStop)
                    Assert.IsTrue(PumpUntil(stopped, 10000), String.Join("; ", messages))
                    Assert.IsFalse(control.pi6000.Running)
                Finally
                    control.ClosePi6000Control()
                    Assert.IsTrue(PumpUntil(closed, 10000))
                End Try
                CollectionAssert.IsEmpty(messages)
                Assert.IsFalse(control.pi6000.Connected)
            End Using
        Finally
            StopPtyStub(stub, link)
        End Try
    End Sub

    <Test>
    Public Sub Pi6000_Connect_ToAPyrometerWithoutTheController_IsRefused()
        Dim link As String = Nothing
        Dim stub = StartPtyStub("", link) ' a UPP pyrometer answers "ve" with its own ID, not 81…
        Dim pi As New pi6000()
        Try
            Assert.Throws(Of pi6000NotFoundException)(Sub() pi.Connect(link))
            Assert.IsFalse(pi.Connected)
        Finally
            ReleaseThisThreadsLogFile()
            StopPtyStub(stub, link)
        End Try
    End Sub

    <Test>
    Public Sub DeviceFound_Cancelled_IsNotAdded()
        Dim template As New DaldatorDevice()
        Dim progress As New DiscoverAsyncProgress()
        AddHandler progress.DeviceFound, Sub(s, e) e.Cancel = True
        Dim port As New DaldatorTcpPort("127.0.0.1", _tcpPort)
        OpenPort(port)
        Try
            template.doDiscover(progress, port)
        Finally
            port.Close()
        End Try
        Assert.AreEqual(0, progress.FoundDevices.Count)
    End Sub

    <TestCase("9600", 9600), TestCase(Nothing, 19200)>
    Public Sub DeviceAddDialog_AddsAnUppDeviceByHand_AndLoadsItsHeader(ByVal baudrateAnswer As String, ByVal baudrate As Integer)
        Dim manager As New DeviceManager()
        Dim port As New DaldatorTcpPort("127.0.0.1", _tcpPort)
        manager.FoundPorts.Add(port)
        Dim added As DaldatorDevice = Nothing
        AddHandler manager.DiscoverAsyncProgress.DeviceAdded, Sub(s, e) added = TryCast(e.Device, DaldatorDevice)
        ' DaldatorDevice's port constructor asks address and baud rate through two InputBoxes
        ' (modal forms): a timer answers each one as a user would, and cancels one it has no answer for.
        Dim answers As New Dictionary(Of String, String) From {{"Address", "00"}}
        If baudrateAnswer IsNot Nothing Then answers.Add("Baudrate", baudrateAnswer)
        Dim asked As New List(Of String)
        Using dialog As New DeviceAddDialog With {.DeviceManager = manager}, answer As New Timer With {.Interval = 100}
            AddHandler answer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso f.Text <> "New Daldator Device").ToList()
                                            box.Close() ' the error box of a failed add
                                        Next
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Text = "New Daldator Device").ToList()
                                            Dim prompt = box.Controls.OfType(Of Label).First().Text
                                            If asked.Contains(prompt) Then Continue For ' answered, closing
                                            asked.Add(prompt)
                                            Dim text As String = Nothing
                                            If Not answers.TryGetValue(prompt, text) Then box.Close() : Continue For
                                            box.Controls.OfType(Of TextBox).First().Text = text
                                            box.Controls.OfType(Of Button).First(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
                                        Next
                                    End Sub
            answer.Start()
            dialog.Show()
            CType(dialog.Controls.Find("ComboBox_device", True)(0), ComboBox).SelectedIndex = manager.DevicesTemplates.FindIndex(Function(d) d.GetType Is GetType(DaldatorDevice))
            CType(dialog.Controls.Find("Button_add", True)(0), Button).PerformClick()
            Assert.AreEqual(DialogResult.OK, dialog.DialogResult)
        End Using
        CollectionAssert.AreEqual({"Address", "Baudrate"}, asked)
        Assert.IsNotNull(added)
        Assert.AreSame(port, added.PORT)
        Assert.AreEqual(baudrate, CInt(added.DeviceBaudrate))
        Assert.IsTrue(added.DeviceHeaderLoaded) ' loaded while the dialog held the port open
        Assert.AreEqual(25, added.ID)
        CollectionAssert.Contains(manager.FoundDevices, added)
        Assert.IsFalse(port.IsOpen) ' opened for the new device and closed again
    End Sub

    <Test>
    Public Sub LoadDeviceHeader_ReadsIdSerialNameAndFirmware()
        Dim dev = OpenDevice()
        Try
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.LoadDeviceHeader(2000).Result)
            Assert.AreEqual(25, dev.ID)
            Assert.AreEqual(New Version(1, 2, 3), dev.DeviceFirmwareVersion.FirmwareVersion)
            StringAssert.Contains("SNo 12345", dev.DisplayText)
        Finally
            dev.PORT.Close()
        End Try
    End Sub

    <Test>
    Public Sub LoadDeviceHeader_WithoutAnUppAnswer_Fails()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600) ' answers only bare Series 600 commands
        Dim dev As New DaldatorDevice(New DaldatorTcpPort("127.0.0.1", port600), "00", 19200)
        OpenPort(dev.PORT)
        Try
            Assert.AreEqual(PortRequestResult.FAILED, dev.LoadDeviceHeader(2000).Result)
            Assert.IsFalse(dev.DeviceHeaderLoaded)
        Finally
            dev.PORT.Close()
            stub600.Kill()
        End Try
    End Sub

    <Test>
    Public Sub ConnectDevice_LoadsTheSupportedParameters()
        Dim dev = OpenDevice()
        Try
            dev.LoadDeviceHeader(2000)
            dev.ConnectDevice()
            Assert.IsFalse(dev.TemperatureUnit.LoadRequired)
            Assert.AreEqual("°C", dev.TemperatureUnit.ParamValueToDisplayText)
            Assert.AreEqual(800.0, Val(dev.Temperature.ParamValueToDisplayText), 5.0)
        Finally
            dev.PORT.Close()
        End Try
    End Sub

    <Test>
    Public Sub ParamPanel_LoadParameters_LoadsTheSupportedParamsIntoTheirMasks()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        Try
            Dim panel = CType(dev.ParamPanel, ParamPanel)
            Dim completed As Boolean
            AddHandler panel.LoadParametersCompleted, Sub(s, e) completed = True
            Assert.AreEqual(PortRequestResult.SUCCESS, panel.LoadParameters(0).Result)
            Assert.IsTrue(completed)
            Assert.IsFalse(dev.PORT.IsOpen)
            Assert.IsFalse(dev.TemperatureUnit.LoadRequired)
            Assert.IsNotNull(dev.TemperatureUnit.ParamMask.Parent)
            Assert.IsNull(dev.Emisivity.ParamMask.Parent) ' not supported by this device: no mask shown
            Assert.AreEqual(New RangeF(300, 3000), dev.Temperature.ParamRangeF) ' its sub range: the scale a measurement's temperature channel opens on
        Finally
            dev.Dispose() ' the panel answers the uploads of every device until its device is gone
        End Try
    End Sub

    <Test>
    Public Sub UploadParam_ChangesTheNextRead_AndAValueOutOfRangeIsRefused()
        Dim dev = OpenDevice()
        Try
            dev.LoadDeviceHeader(2000)
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.TemperatureUnit.UploadParam("1").Result)
            dev.TemperatureUnit.LoadParam()
            Assert.AreEqual("°F", dev.TemperatureUnit.ParamValueToDisplayText)
            Assert.Throws(Of ParamUploadFailedWithNoException)(Sub() dev.TemperatureUnit.UploadParam("5"))
            dev.TemperatureUnit.UploadParam("0")
        Finally
            dev.PORT.Close()
        End Try
    End Sub

    <Test>
    Public Sub AddressRangeQuery_AndSubRangeUpload_AreAnswered_AndChangeTheNextRead()
        Dim dev = OpenDevice()
        Try
            dev.LoadDeviceHeader(2000) ' reads "ga?" (the choices of the address box) before "ga"
            Assert.AreEqual(New RangeF(0, 97), dev.DeviceAddress_ga.ParamRangeF)
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.DeviceAddress_ga.UploadParam("05").Result)
            dev.DeviceAddress_ga.LoadParam() ' asked at the new address
            Assert.AreEqual("05", dev.DeviceAddress_ga.DeviceAddress)
            dev.TemperatureSubRange.LoadParam() ' as the parameter panel does before its field is edited
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.TemperatureSubRange.UploadParam(New RangeF(500, 3000)).Result) ' sent as m1
            dev.TemperatureSubRange.LoadParam() ' read as me
            Assert.AreEqual(New RangeF(500, 3000), dev.TemperatureSubRange.TemperatureSubRangeF)
        Finally
            dev.TemperatureSubRange.UploadParam(New RangeF(300, 3000))
            dev.DeviceAddress_ga.UploadParam("00")
            dev.PORT.Close()
        End Try
    End Sub

    <Test>
    Public Sub TcpAdapter_ParamPanel_LoadsItsDollarParams()
        Dim port As New DaldatorTcpPort("127.0.0.1", _tcpPort) With {.IsCLAdapter = True}
        Dim adapter = CType(port.ParamDevice, DaldatorTcpPortParamDevice)
        Try
            Assert.AreEqual(PortRequestResult.SUCCESS, CType(adapter.ParamPanel, ParamPanel).LoadParameters(0).Result)
            Assert.AreEqual(100, adapter.Param_SampleTime.SampleTime)
            Assert.IsFalse(port.IsOpen)
        Finally
            adapter.Dispose() ' the panel answers the uploads of every device until its device is gone
        End Try
    End Sub

    <Test>
    Public Sub TcpAdapter_SampleTimeUpload_ChangesTheNextRead()
        Dim port As New DaldatorTcpPort("127.0.0.1", _tcpPort) With {.IsCLAdapter = True}
        Dim adapter = CType(port.ParamDevice, DaldatorTcpPortParamDevice)
        OpenPort(port)
        Try
            Assert.AreEqual(PortRequestResult.SUCCESS, adapter.Param_SampleTime.UploadParam(250).Result)
            adapter.Param_SampleTime.LoadParam()
            Assert.AreEqual(250, adapter.Param_SampleTime.SampleTime)
        Finally
            adapter.Param_SampleTime.UploadParam(100)
            port.Close()
        End Try
    End Sub

    <Test>
    Public Sub Measurement_OfSelectedParams_DeliversValuesPausesAndStops()
        Dim manager As New DeviceManager()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        manager.SelectedParams.Add(New ParamSelect(0, dev.Temperature))
        Dim values As New List(Of Single)
        Dim stopped As New Threading.ManualResetEvent(False)
        AddHandler manager.Measurement.MeasureAvailable, Sub(s, e)
                                                             SyncLock values
                                                                 values.Add(e.MeasureValue)
                                                             End SyncLock
                                                         End Sub
        AddHandler manager.Measurement.MeasurementStopped, Sub(s, e) stopped.Set()
        manager.Measurement.MeasuringStart()
        Threading.Thread.Sleep(500)
        manager.Measurement.MeasuringPause()
        Assert.IsTrue(manager.Measurement.MeasuringPaused)
        Threading.Thread.Sleep(100)
        Dim countPaused As Integer
        SyncLock values : countPaused = values.Count : End SyncLock
        Threading.Thread.Sleep(300)
        SyncLock values : Assert.AreEqual(countPaused, values.Count) : End SyncLock
        manager.Measurement.MeasuringStop()
        Assert.IsTrue(stopped.WaitOne(5000))
        Assert.IsFalse(manager.Measurement.MeasuringRunning)
        Assert.IsFalse(dev.PORT.IsOpen)
        Assert.Greater(countPaused, 0)
        Assert.AreEqual(800.0, values(0), 5.0)
    End Sub

    <Test>
    Public Sub MeasurementControl_RunsIntoItsOnlineViewer_SavesADataLog_AndShowsItsHistory()
        Dim manager As New DeviceManager()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        manager.SelectedParams.Add(New ParamSelect(0, dev.Temperature))
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "mc" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Using control As New MeasurementControl With {.OnlineDir = dir, .OfflineDir = dir, .DeviceManager = manager}
            Dim started As New Threading.ManualResetEvent(False), startCount As Integer
            AddHandler control._MeasurementStarted, Sub(s, e)
                                                        startCount += 1 : started.Set()
                                                    End Sub
            manager.Measurement.MeasuringStart()
            Assert.IsTrue(started.WaitOne(5000))
            Threading.Thread.Sleep(500)
            manager.Measurement.MeasuringPause()
            manager.Measurement.MeasuringStart() ' goes on after the pause, in the same recording
            Threading.Thread.Sleep(300)
            Assert.AreEqual(1, startCount)
            ClearAndStop(control, manager) ' its stop handler asks for a file name: saved below instead
            Dim saved = IO.Path.Combine(dir, "run.dl.txt")
            control.SaveOnlineFileAs(saved) ' as its stop handler does once a name is chosen, before it closes the online viewer
            control._online.Close()
            Using dl As New DataLogger
                dl.OpenStreamReader(Nothing, saved)
                Dim channelCount, samplesCount As Integer, start, [end] As Date
                Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
                Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
                dl.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
                Assert.AreEqual(1, channelCount)
                Assert.Greater(samplesCount, 0)
                Dim sampleDate As Date, value As Single
                dl.ReadStreamSample(Nothing, 1, 1, sampleDate, value, attached)
                Assert.AreEqual(800.0, value, 5.0)
            End Using
            Dim loaded As New Threading.ManualResetEvent(False)
            AddHandler control.ExplorerEx1.Explorer._ViewerLoadEnd, Sub(s, e) loaded.Set()
            control.ShowHisory() ' the history view: the recording copied to VIEW.dl.txt and opened offline
            Assert.IsTrue(loaded.WaitOne(10000))
            Assert.AreEqual(1, control._ofline.OsiChannelCount)
            Assert.Greater(control._ofline.OsiChannel(0).PointCount, 0)
            IO.File.Delete(control.OnlineFilename) : IO.File.Delete(control.OfflineStandardFilename) ' (Mono keeps the "\" of these names: they lie beside dir)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    <Test>
    Public Sub MeasurementControl_StartsTwoChannels_OnTheirSharedScale()
        Dim manager As New DeviceManager()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        manager.SelectedParams.Add(New ParamSelect(0, dev.Temperature))
        manager.SelectedParams.Add(New ParamSelect(0, dev.Tint))
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "mc" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Using control As New MeasurementControl With {.OnlineDir = dir, .OfflineDir = dir, .DeviceManager = manager}
            Dim started As New Threading.ManualResetEvent(False)
            AddHandler control._MeasurementStarted, Sub(s, e) started.Set()
            manager.Measurement.MeasuringStart()
            Dim wasStarted = started.WaitOne(5000)
            Threading.Thread.Sleep(500)
            ClearAndStop(control, manager)
            Assert.IsTrue(wasStarted) ' the start handler ran to its end: both channels on their shared scale
            Assert.AreEqual(2, control._online.OsiChannelCount)
            Assert.Greater(control._online.OsiChannel(1).PointCount, 0)
            control._online.Close()
            IO.File.Delete(control.OnlineFilename)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Clears the control's manager (and with it its stop handler) and stops the measurement at the end
    ''' of a round, on the measurement's own thread after the control's handler, so that no later sample
    ''' reaches the cleared control and no window is left open.
    ''' </summary>
    Private Shared Sub ClearAndStop(ByVal control As MeasurementControl, ByVal manager As DeviceManager)
        Dim done As New Threading.ManualResetEvent(False)
        AddHandler manager.Measurement.SampleCountChanged, Sub(s, e)
                                                               If done.WaitOne(0) Then Return
                                                               control.DeviceManager = Nothing
                                                               manager.Measurement.MeasuringStop()
                                                               done.Set()
                                                           End Sub
        Assert.IsTrue(done.WaitOne(5000))
    End Sub

    ''' <summary>
    ''' Shows the program's main form with no device templates, so the discovery its load starts
    ''' searches no port (nothing leaves the machine), and waits until that discovery is over.
    ''' </summary>
    Private Shared Function ShowHauptForm() As DALDATOR.HauptForm
        Dim form As New DALDATOR.HauptForm()
        Dim control = CType(form.Controls.Find("DeviceControl1", True)(0), DeviceControl)
        control.DeviceManager.DevicesTemplates.Clear()
        form.Show()
        Dim until = Date.Now.AddSeconds(10)
        Do
            Application.DoEvents()
        Loop While control.DiscoverRunning AndAlso Date.Now < until
        Return form
    End Function

    Private Shared Function UserRanges(ByVal form As DALDATOR.HauptForm) As RangeF()
        Return CType(form.Controls.Find("MeasurementControl1", True)(0), MeasurementControl).UserRangeArrayF
    End Function

    <Test>
    Public Sub HauptForm_SavesWindowAndUserRangesOnClose_AndRestoresThemOnStart()
        Dim settings = CType(GetType(DALDATOR.HauptForm).Assembly.GetType("DALDATOR.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Try
            Using form = ShowHauptForm()
                form.WindowState = FormWindowState.Normal
                form.Bounds = New Rectangle(40, 30, 700, 500)
                UserRanges(form)(1) = New RangeF(250, 1200.5)
                Assert.IsTrue(IO.Directory.Exists(CType(form.Controls.Find("MeasurementControl1", True)(0), MeasurementControl).FileOpenSaveDir))
                form.Close()
            End Using
            settings.Reload() ' what the next start reads: the saved store, not this run's values
            Using form = ShowHauptForm()
                Assert.AreEqual(FormWindowState.Normal, form.WindowState)
                Assert.AreEqual(New Size(700, 500), form.Size)
                Assert.AreEqual(New RangeF(250, 1200.5), UserRanges(form)(1))
                Assert.AreEqual(New RangeF(0, 0), UserRanges(form)(0)) ' an unused slot stays empty
                form.Close()
            End Using
        Finally
            settings.Reset() ' the next run starts from the defaults again
        End Try
    End Sub

    ''' <summary>Runs the test thread's messages until done is set or the time is up.</summary>
    Private Shared Function PumpUntil(ByVal done As Threading.WaitHandle, ByVal milliseconds As Integer) As Boolean
        Return PumpUntil(Function() done.WaitOne(20), milliseconds)
    End Function

    ''' <summary>Clicks the button once it is enabled (its panel follows the control's state).</summary>
    Private Shared Sub Click(ByVal button As Button)
        Assert.IsTrue(PumpUntil(Function() button.Enabled, 5000), button.Name & " stays disabled")
        button.PerformClick()
    End Sub

    Private Shared Function PumpUntil(ByVal done As Func(Of Boolean), ByVal milliseconds As Integer) As Boolean
        Dim until = Date.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(5)
        Loop While Date.Now < until
        Return False
    End Function

    <Test>
    Public Sub MeasurementControl_Stop_AsksForAFileNameAndSavesTheRecordingThere()
        Dim manager As New DeviceManager()
        Dim dev = OpenDevice() : dev.LoadDeviceHeader(2000) : dev.PORT.Close()
        manager.SelectedParams.Add(New ParamSelect(0, dev.Temperature))
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "mc" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim saved = IO.Path.Combine(dir, "run.dl.txt")
        ' A shown form, as in the program, brings the measurement events to this thread, where
        ' a timer answers the stop handler's save dialog. (The control itself stays off the form:
        ' disposing a shown explorer fails in 024's total clip, requests.md.)
        Using host As New Form, control As New MeasurementControl With {.OnlineDir = dir, .OfflineDir = dir, .FileOpenSaveDir = dir}
            host.Show()
            control.DeviceManager = manager
            Dim started As New Threading.ManualResetEvent(False), stopped As New Threading.ManualResetEvent(False)
            AddHandler control._MeasurementStarted, Sub(s, e) started.Set()
            AddHandler control._MeasurementStopped, Sub(s, e) stopped.Set()
            manager.Measurement.MeasuringStart()
            Assert.IsTrue(PumpUntil(started, 5000))
            PumpUntil(stopped, 500)
            Dim asked As String = Nothing
            Using answer As New Timer With {.Interval = 100}
                AddHandler answer.Tick, Sub()
                                            Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot host AndAlso f.Visible)
                                            If dialog Is Nothing Then Exit Sub
                                            answer.Stop()
                                            asked = dialog.Text
                                            Dim all = New List(Of Control)
                                            Dim walk As Action(Of Control) = Nothing
                                            walk = Sub(c)
                                                       all.Add(c)
                                                       For Each child As Control In c.Controls : walk(child) : Next
                                                   End Sub
                                            walk(dialog)
                                            Try
                                                ' the file name box: the one editable combo box (folder and type boxes are lists)
                                                all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType Is GetType(ComboBox)).Text = saved
                                                all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                            Catch ex As InvalidOperationException
                                                dialog.Close() ' not the expected dialog: cancelled, the asserts below tell
                                            End Try
                                        End Sub
                answer.Start()
                manager.Measurement.MeasuringStop()
                Assert.IsTrue(PumpUntil(stopped, 10000))
            End Using
            Assert.IsNotNull(asked)
            Assert.IsTrue(IO.File.Exists(saved))
            Assert.Greater(New IO.FileInfo(saved).Length, 0L)
            Assert.AreEqual(dir, control.FileOpenSaveDir)
            IO.File.Delete(control.OnlineFilename) ' (Mono keeps the "\" of this name: it lies beside dir)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    <Test>
    Public Sub Measurement_WithNothingSelected_DoesNotStart()
        Dim manager As New DeviceManager()
        manager.Measurement.MeasuringStart()
        Assert.IsFalse(manager.Measurement.MeasuringRunning)
    End Sub

    <Test>
    Public Sub Series600Sensor_AnswersR0_IsDiscovered()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600)
        Try
            Dim progress As New DiscoverAsyncProgress()
            Dim port As New DaldatorTcpPort("127.0.0.1", port600)
            OpenPort(port)
            Try
                Call New Series600SensorDevice().doDiscover(progress, port)
            Finally
                port.Close()
            End Try
            Assert.AreEqual(1, progress.FoundDevices.Count)
            Assert.IsInstanceOf(Of Series600SensorDevice)(progress.FoundDevices(0))
        Finally
            stub600.Kill()
        End Try
    End Sub

    <Test>
    Public Sub Series600Sensor_ParamPanel_LoadsItsParams_AndAnUploadChangesTheNextRead()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600)
        Dim dev As New Series600SensorDevice(New DaldatorTcpPort("127.0.0.1", port600))
        Using host As New Form ' the window the panel's upload handler invokes on, as in the program
            host.Show()
            Try
                Dim panel = CType(dev.ParamPanel, ParamPanel)
                Assert.AreEqual(PortRequestResult.SUCCESS, panel.LoadParameters(0).Result)
                Assert.IsTrue(panel.Button_load.Enabled) ' Reload
                Assert.IsFalse(dev.C0Param__ADC0PGA.LoadRequired)
                OpenPort(dev.PORT)
                Assert.AreEqual(PortRequestResult.SUCCESS, dev.C0Param__ADC0PGA.UploadParam("3").Result)
                dev.C0Param__ADC0PGA.LoadParam()
                Assert.AreEqual("8", dev.C0Param__ADC0PGA.ParamValueToDisplayText) ' code 3: gain 8
            Finally
                dev.Dispose()
                stub600.Kill()
            End Try
        End Using
    End Sub

    <Test>
    Public Sub Series600Sensor_MeasuredRawSignal_IsItsHexAnswerAsANumber()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600)
        Dim dev As New Series600SensorDevice(New DaldatorTcpPort("127.0.0.1", port600))
        OpenPort(dev.PORT)
        Try
            Dim e As New DALDATOR.Core.EventArgs.ParamMeasureEventArgs(0, 2000, 1) ' as the measurement asks each ticked parameter
            dev.RawValue0Param.Measure(e)
            Assert.AreEqual(107187.0F, e.MeasuredValue) ' R0 answers 0001A2B3
        Finally
            dev.Dispose()
            stub600.Kill()
        End Try
    End Sub

    <Test>
    Public Sub UppSpeaker_DoesNotAnswerR0_NoSeries600Found()
        Dim progress As New DiscoverAsyncProgress()
        Dim port As New DaldatorTcpPort("127.0.0.1", _tcpPort)
        OpenPort(port)
        Try
            Call New Series600SensorDevice().doDiscover(progress, port)
        Finally
            port.Close()
        End Try
        Assert.AreEqual(0, progress.FoundDevices.Count)
    End Sub

    <Test>
    Public Sub EtSearch_Broadcast_ToTheSubnetBroadcastAddress_FindsTheDevice()
        Dim udpPort As Integer
        Dim udpStub = StartStub("--udp", udpPort)
        Try
            ' 127.255.255.1 is searched on 127.255.255.255, the broadcast address of 127.0.0.0/8
            Dim results = EtSearch.Broadcast("127.255.255.1", 6600, 6601, 500)
            Assert.IsTrue(results.Any(Function(r) r.Portnumber = udpPort))
        Finally
            udpStub.Kill()
        End Try
    End Sub

    ''' <summary>Sends one bare Series 600 request to the stand-in and returns its reply.</summary>
    Private Shared Function AskSeries600(ByVal tcpPort As Integer, ByVal request As String) As String
        Using client As New Net.Sockets.TcpClient("127.0.0.1", tcpPort)
            Dim bytes = Text.Encoding.ASCII.GetBytes(request & vbCr)
            client.GetStream().Write(bytes, 0, bytes.Length)
            Dim reply As New Text.StringBuilder
            Dim c = client.GetStream().ReadByte()
            While c >= 0 AndAlso c <> 13
                reply.Append(ChrW(c)) : c = client.GetStream().ReadByte()
            End While
            Return reply.ToString()
        End Using
    End Function

    <Test>
    Public Sub Series600Sensor_ChannelUpload_KeepsTheUpperBitsOfC0()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600)
        Dim dev As New Series600SensorDevice(New DaldatorTcpPort("127.0.0.1", port600))
        Try
            AskSeries600(port600, "C000010000") ' a C0 word with bit 16 set
            OpenPort(dev.PORT)
            dev.C0Param__ADC0CH.LoadParam()
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.C0Param__ADC0CH.UploadParam("5").Result)
            Assert.AreEqual("00010140", AskSeries600(port600, "C0"))
        Finally
            dev.Dispose()
            stub600.Kill()
        End Try
    End Sub

    <Test>
    Public Sub Series600Sensor_CurrentUpload_WithAnIxWordAboveBit15_IsWritten()
        Dim port600 As Integer
        Dim stub600 = StartStub("--series600", port600)
        Dim dev As New Series600SensorDevice(New DaldatorTcpPort("127.0.0.1", port600))
        Try
            AskSeries600(port600, "IX00018000")
            OpenPort(dev.PORT)
            dev.IXParam__IEX_IOUT.LoadParam()
            Assert.AreEqual(PortRequestResult.SUCCESS, dev.IXParam__IEX_IOUT.UploadParam("5").Result)
            Assert.AreEqual("0001800A", AskSeries600(port600, "IX"))
        Finally
            dev.Dispose()
            stub600.Kill()
        End Try
    End Sub

    <Test>
    Public Sub ComPort_Open_KeepsItsBaudrate()
        Dim link As String = Nothing
        Dim stub = StartPtyStub("", link)
        Dim port As New ComPort(link)
        Try
            port.Open()
            Assert.AreEqual(19200, CInt(port.Baudrate))
        Finally
            port.Close()
            StopPtyStub(stub, link)
        End Try
    End Sub

    <Test>
    Public Sub TcpPort_FromAStreamingDevice_EachReadGetsNewData()
        Dim listener = StartTcpDevice(Sub(client)
                                          Dim n = 0
                                          Do ' 150 numbered readings every 50 ms
                                              Dim burst As New Text.StringBuilder
                                              For k = 1 To 150
                                                  n += 1 : burst.Append(n.ToString("000000") & vbCr)
                                              Next
                                              client.Send(Text.Encoding.ASCII.GetBytes(burst.ToString()))
                                              Threading.Thread.Sleep(50)
                                          Loop
                                      End Sub)
        Dim port As New TcpPort("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Try
            OpenPort(port)
            Dim last As String = Nothing
            For i = 1 To 300
                Dim read = port.ReadExisting(1000)
                Assert.AreNotEqual(last, read, "read {0} returned the one before again", i)
                last = read
            Next
        Finally
            port.Close()
            listener.Stop()
        End Try
    End Sub

    <Test>
    Public Sub DaldatorDevice_SettingsChangedHandler_ReadsTheNewSetting()
        Dim dev As New DaldatorDevice()
        Dim seen As String = Nothing
        AddHandler dev.SettingsChanged, Sub(s, e) seen = dev.DeviceAddress
        dev.DeviceAddress = "05"
        Assert.AreEqual("05", seen)
    End Sub

    <Test>
    Public Sub TcpPort_ReadTo_FindsATerminatorAtAnOddOffset()
        Dim listener = StartTcpDevice(Sub(client)
                                          Do While client.Receive(New Byte(63) {}) > 0 ' each request is answered "abc" CR LF
                                              client.Send(Text.Encoding.ASCII.GetBytes("abc" & vbCrLf))
                                          Loop
                                      End Sub)
        Dim port As New TcpPort("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Try
            OpenPort(port)
            Dim response = port.SendRequest("x" & vbCr, vbCrLf, 1000) ' the two-character terminator starts at offset 3
            Assert.AreEqual(PortRequestResult.SUCCESS, response.Result, response.Answer)
            Assert.AreEqual("abc", response.Answer)
        Finally
            port.Close()
            listener.Stop()
        End Try
    End Sub

    <Test>
    Public Sub TcpPort_ReadExistingAfterABurst_GetsNewData()
        Dim listener = StartTcpDevice(Sub(client)
                                          Dim n = 0
                                          Do ' a numbered reading every 50 ms
                                              n += 1 : client.Send(Text.Encoding.ASCII.GetBytes(n.ToString("000000") & vbCr))
                                              Threading.Thread.Sleep(50)
                                          Loop
                                      End Sub)
        Dim port As New TcpPort("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Try
            OpenPort(port)
            Dim burst = port.ReadBurst(512, Nothing, 1000)
            Assert.AreNotEqual(burst, port.ReadExisting(1000), "the read after the burst returned the burst again")
        Finally
            port.Close()
            listener.Stop()
        End Try
    End Sub

    <Test>
    Public Sub TcpPort_ReadBurstWhileTheReceiveFromOpenIsPending_TakesTheWholeBufferSize()
        Dim listener = StartTcpDevice(Sub(client)
                                          Threading.Thread.Sleep(500) ' one 2000-byte burst, once the read waits
                                          client.Send(Text.Encoding.ASCII.GetBytes(New String("x"c, 2000)))
                                          client.Receive(New Byte(0) {})
                                      End Sub)
        Dim port As New TcpPort("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Try
            OpenPort(port)
            Assert.AreEqual(2000, port.ReadBurst(2000, Nothing, 2000).Length)
        Finally
            port.Close()
            listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The PI6000 stand-in on a pty, as a PI6000 that refuses ("no") a start with Ymax above 100 %
    ''' and from then on leaves its settings unanswered.
    ''' </summary>
    Private Shared Function StartRefusingPi6000Stub(ByRef link As String) As Process
        If Not If(Environment.GetEnvironmentVariable("LD_PRELOAD"), "").Contains("ptyshim") Then
            Assert.Ignore("serial pty test: needs LD_PRELOAD=bin/ptyshim.so (gcc -shared -fPIC -o bin/ptyshim.so stubs/upp/ptyshim.c -ldl)")
        End If
        Dim wrapper = IO.Path.Combine(IO.Path.GetTempPath(), "upp_refusing_pi6000.py")
        IO.File.WriteAllText(wrapper, String.Join(vbLf, {
            "import sys; sys.path.insert(0, sys.argv.pop(1)); import upp_stub",
            "answer = upp_stub.Device._pi6000",
            "def refusing(self, req):",
            "    if req[:3] == 'Xe1' and int(req[7:11], 16) > 1000:",
            "        self.refused = True",
            "        return 'no'",
            "    return None if req == 'Xe' and getattr(self, 'refused', False) else answer(self, req)",
            "upp_stub.Device._pi6000 = refusing",
            "upp_stub.main()"}))
        link = IO.Path.Combine(IO.Path.GetTempPath(), "ttyUPP" & Guid.NewGuid().ToString("N"))
        Dim stubs = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "stubs", "upp")
        Dim p = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" ""{1}"" --pty ""{2}"" --pi6000", wrapper, stubs, link)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine() ' "UPP stand-in ready"
        Dim until = Date.Now.AddSeconds(5)
        While Not IO.File.Exists(link) AndAlso Date.Now < until
            Threading.Thread.Sleep(20)
        End While
        Return p
    End Function

    Private Shared Function ThisThreadsLog() As Microsoft.VisualBasic.Logging.Log
        Dim app = GetType(pi6000).Assembly.GetType("DALDATOR.Core.My.MyProject").GetProperty("Application", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Return CType(app.GetType().GetProperty("Log").GetValue(app), Microsoft.VisualBasic.Logging.Log)
    End Function

    <Test>
    Public Sub Pi6000ManualOperating_StartsWithTheTypedSettings_AndARefusedStartKeepsItsWorker()
        ' Nothing in the program creates pi6000ManualOperating: it is hosted here as a caller would.
        Dim link As String = Nothing
        Dim stub = StartRefusingPi6000Stub(link)
        Dim messages As New List(Of String), logs As New HashSet(Of Microsoft.VisualBasic.Logging.Log)
        Dim started As New Threading.ManualResetEvent(False), stopped As New Threading.ManualResetEvent(False), closed As New Threading.ManualResetEvent(False)
        Try
            Using host As New Form, control As New pi6000ManualOperating, guard As New Timer With {.Interval = 100}
                Dim find = Function(name As String) control.Controls.Find(name, True)(0)
                AddHandler guard.Tick, Sub() ' notes and closes its message boxes, as in Pi6000Control_…
                                           For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot host AndAlso x.Visible).ToList()
                                               messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                               f.Close()
                                           Next
                                       End Sub
                ' asked on its Load and, on its worker, after connecting (that worker's log is closed at the end)
                AddHandler control._LoadMySettingsRequired, Sub(s, e)
                                                                 control.LoadMySettings(Nothing, "99", 19200, link, 2, 1000, 80)
                                                                 SyncLock logs : logs.Add(ThisThreadsLog()) : End SyncLock
                                                             End Sub
                AddHandler control._ManualOperatingStarted, Sub(s, e) started.Set()
                AddHandler control._ManualOperatingStopped, Sub(s, e) stopped.Set()
                AddHandler control._Closed, Sub(s, e) closed.Set()
                guard.Start()
                host.Controls.Add(control)
                host.Show()
                Try
                    Dim ports = CType(find("_comboBox_comport"), ComboBox)
                    ports.SelectedIndex = ports.Items.Add(link) ' Mono lists no pty
                    Dim connection = CType(find("_button_connection"), Button), startStop = CType(find("_button_startStop"), Button)
                    Click(connection)
                    Assert.IsTrue(PumpUntil(Function() control.pi6000.Connected AndAlso connection.Enabled, 10000), String.Join("; ", messages))
                    ' values typed while stopped are kept over the refresh that the aiming light brings
                    find("_textBox_Kp").Text = "4" : find("_textBox_Ti").Text = "2000" : find("_textBox_Ymax").Text = "60"
                    Dim aimingLight = CType(find("_button_pilotLicht"), Button)
                    Click(aimingLight)
                    Assert.IsTrue(PumpUntil(Function() aimingLight.Enabled, 10000))
                    Click(startStop)
                    Assert.IsTrue(PumpUntil(started, 10000), String.Join("; ", messages))
                    Assert.AreEqual({4.0, 2000, 60.0}, {control.pi6000.Kp, control.pi6000.Ti, control.pi6000.Ymax}) ' as the controller took them
                    Click(startStop)
                    Assert.IsTrue(PumpUntil(stopped, 10000), String.Join("; ", messages))
                    ' refused, and then the read-back of its settings fails: both are shown, and its worker goes on
                    find("_textBox_Ymax").Text = "150"
                    Click(startStop)
                    PumpUntil(Function() messages.Count >= 2 OrElse closed.WaitOne(0), 20000)
                    Assert.IsFalse(closed.WaitOne(0), "its worker ended: " & String.Join("; ", messages))
                    Assert.AreEqual(2, messages.Count, String.Join("; ", messages))
                    StringAssert.Contains("Ymax = 150", messages(0))
                Finally
                    control.ClosePi6000Operating()
                    Assert.IsTrue(PumpUntil(closed, 15000))
                End Try
            End Using
        Finally
            For Each log In logs
                log.DefaultFileLogWriter.Close()
            Next
            StopPtyStub(stub, link)
        End Try
    End Sub

End Class
