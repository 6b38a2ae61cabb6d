' Drives the device collection, its devices and sensors, parameter reads and writes, parameter and
' configuration files and the Windows Forms presentations against the driver's fixed set of
' devices. Before each test, Open builds a fresh collection and sends its Exception events and
' Py's shared UnhandledException events into one error list instead of message boxes; Close
' disposes the collection and unhooks the shared handler. The fixture-wide setup writes the
' registry value that lets the RedLab plug-in load its boards, and removes it after the last test.
' No form here runs a message loop of its own, so UI tests pump Application.DoEvents in polling
' loops with deadlines until work done on other threads reaches the controls. Form3 tests create
' the form through its program's application class, wait for its engine's discovery, close it so
' it writes STANDARD.CFG to the working directory, and delete that file.
Imports DALDATOR.Devices
Imports NUnit.Framework

''' <summary>019's device collection on the stand-in driver (stubs/pyapi): COM1 holds PYRO 10 (00)
''' and PYRO 20M (01) with two sensors, COM2 holds PYRO 11 (05).</summary>
<TestFixture>
Public Class DevicesTests

    ''' <summary>
    ''' Subkey of HKEY_LOCAL_MACHINE that receives the gate value; the value's name is the whole
    ''' string below and its data a one-entry multi-string.
    ''' </summary>
    Private Const RedLabKey As String = "SOFTWARE\Classes\Installer\Assemblies\Global"
    Private Const RedLabValue As String = "MccDaq,Version=""2.9.0.0"",PublicKeyToken=""A37EEFCF5C6CA10A"",Culture=""neutral"",FileVersion=""2.9.0.0"",ProcessorArchitecture=""MSIL"""
    ''' <summary>
    ''' The collection a test works on: created in Open and disposed in Close, so no device, port or
    ''' loop carries over to the next test. Tests that build another collection dispose it
    ''' themselves.
    ''' </summary>
    Private _devs As DeviceCollection
    ''' <summary>
    ''' Exceptions reported during the current test. Tests assert it is empty, or join it into the
    ''' failure message so a failing assertion shows what went wrong on the other threads.
    ''' </summary>
    Private _errors As List(Of Exception)

    ''' <summary>The RedLab plug-in's registry gate (the installer entry of the MccDaq assembly) is
    ''' set for the whole fixture: the plug-in reads it once per process.</summary>
    <OneTimeSetUp>
    Public Sub SetRedLabGate()
        ' CreateSubKey opens the key when it already exists, so a second run overwrites the same
        ' value instead of failing.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RedLabKey).SetValue(RedLabValue, New String() {"MccDaq"}, Microsoft.Win32.RegistryValueKind.MultiString)
    End Sub

    <OneTimeTearDown>
    Public Sub ClearRedLabGate()
        ' False makes DeleteValue skip a missing value without throwing, so teardown also passes
        ' when setup failed before writing it. The key itself is left in place.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RedLabKey).DeleteValue(RedLabValue, False)
    End Sub

    <SetUp>
    Public Sub Open()
        ' Renewed before any handler is attached, so nothing reported during an earlier test can
        ' count against this one.
        _errors = New List(Of Exception)
        ' UnhandledException is a shared event: the handler is removed again in Close, or each
        ' test would add one more and later errors would be counted more than once.
        AddHandler Py.UnhandledException, AddressOf OnError
        _devs = New DeviceCollection(True)
        ' Only this collection's Exception handler is attached here; it goes away with the
        ' collection, which Close disposes.
        AddHandler _devs.Exception, AddressOf OnError
    End Sub

    ''' <summary>Errors are collected instead of shown in a message box.</summary>
    Private Sub OnError(sender As Object, e As ExceptionEventArgs)
        ' Collected on whatever thread raises the event; tests read the list only after their
        ' waits have ended.
        _errors.Add(e.Exception)
        ' Marking the error handled suppresses the default report, which would block an unattended
        ' run.
        e.Handled = True
    End Sub

    ''' <summary>The stand-in's pyrometers; RedLab boards join when the MccDaq gate is set.
    ''' A device still being discovered has no port yet.</summary>
    Private Shared Function OnComPorts(devs As Device()) As Device()
        ' The null-conditional chain yields Nothing for a missing device, settings or port name,
        ' and If turns that into "", which does not start with "COM". Order is kept, so index 1 is
        ' still the second COM device in discovery order, which the tests take as the device with
        ' two sensors.
        Return devs.Where(Function(d) If(d?.Settings?.PortName, "").StartsWith("COM")).ToArray()
    End Function

    <TearDown>
    Public Sub Close()
        ' Disposed before the shared handler is removed, so errors raised while disposing still
        ' land in this test's list.
        _devs.Dispose()
        RemoveHandler Py.UnhandledException, AddressOf OnError
    End Sub

    <Test>
    Public Sub Discover_FindsTheDevicesWithTheirSensorsAndConnectsThem()
        ' Discover returns the devices it found; the filter drops devices not on a COM port, such
        ' as RedLab boards, leaving the three pyrometers.
        Dim found As Device() = OnComPorts(_devs.Discover())
        Assert.AreEqual(3, found.Length)
        ' Index 1 relies on discovery order: the second COM device is the one that carries the two
        ' sensors.
        Assert.AreEqual(2, found(1).Sensors.Count)
        ' AllConnected covers the whole collection, boards included, not only the filtered array.
        Assert.IsTrue(_devs.AllConnected)
        Assert.IsTrue(found(1).Sensors(0).IsConnected)
        Assert.AreEqual(0, _errors.Count)
    End Sub

    ''' <summary>The devices' loop asks AnyConnecting of the collection while a discovery or a
    ''' removal empties it on another thread.</summary>
    <Test>
    Public Sub AnyConnecting_WhileAnotherThreadRemovesAndAddsADevice_ReadsEveryDeviceThatIsThere()
        Dim found As Device() = OnComPorts(_devs.Discover())
        Dim failed As Integer = 0
        ' One shared deadline: the reader stops after about a second, and the writer loop below
        ' ends when the reader does, so the test takes about one second.
        Dim until As DateTime = DateTime.Now.AddSeconds(1)
        Dim reader As New Threading.Thread(
            Sub()
                Do While DateTime.Now < until
                    Try
                        ' The value is discarded; only whether reading it throws while the
                        ' collection changes matters.
                        Dim connecting As Boolean = _devs.AnyConnecting
                    Catch ex As Exception
                        ' Only the reader thread writes this counter, and the main thread reads it
                        ' after the reader has finished.
                        failed += 1
                    End Try
                Loop
            End Sub)
        reader.Start()
        ' Removes and re-adds the same device object as fast as possible while the reader runs, so
        ' the collection keeps shrinking and growing under it.
        Do While reader.IsAlive
            _devs.Remove(found(0))
            _devs.Add(found(0), False)
        Loop
        Assert.AreEqual(0, failed)
    End Sub

    <Test>
    Public Sub RemoveAll_TakesOutTheMatchingDevicesWithoutDisposingThemAndKeepsTheOthers()
        Dim found As Device() = OnComPorts(_devs.Discover())
        ' Single also checks the layout: exactly one device must sit on COM2, or the test fails
        ' here.
        Dim kept As Device = found.Single(Function(d) d.Settings.PortName = "COM2")
        ' Snapshot taken before removing: every other device, RedLab boards included, so its
        ' length is the count RemoveAll should report.
        Dim removed As Device() = _devs.Where(Function(d) d IsNot kept).ToArray()
        Try
            ' Run on a pool thread and awaited for at most 30 s, so a RemoveAll that never returns
            ' fails the assertion instead of hanging the run.
            Dim removing = Threading.Tasks.Task.Run(Function() _devs.RemoveAll(Function(d) d IsNot kept))
            Assert.IsTrue(removing.Wait(30000))
            Assert.AreEqual(removed.Length, removing.Result)
            ' CollectionAssert.AreEqual compares content and order: the collection must hold
            ' exactly the kept device and nothing else.
            CollectionAssert.AreEqual({kept}, _devs.ToArray())
            Assert.IsFalse(kept.IsDisposed)
            Assert.IsFalse(removed.Any(Function(d) d.IsDisposed))
        Finally
            ' The removed devices are no longer in the collection, which Close disposes, and
            ' RemoveAll left them undisposed, so the test disposes them itself.
            For Each dev As Device In removed
                dev.Dispose()
            Next
        End Try
    End Sub

    <Test>
    Public Sub Discover_AddsTheRedLabBoardsAsDevicesWithTheirInputsAndLinesAsSensors()
        Dim port As String = DALDATOR.AP3.RedLab.MySettings.LNG_REDLAB_PORT_NAME
        ' Boards are told apart from the pyrometers by the RedLab plug-in's fixed port name rather
        ' than by a COM port.
        Dim boards As Device() = _devs.Discover().Where(Function(d) d.Settings.PortName = port).ToArray()
        ' The MccDaq stand-in holds two boards with 8 analog inputs and 8 digital lines each.
        Assert.AreEqual(2, boards.Length, String.Join(vbLf, _errors))
        ' 16 is the two kinds of sensors of one board added up, 8 inputs plus 8 lines.
        Assert.AreEqual(16, boards(0).Sensors.Count)
        ' Index 3 holding A_CH3 means the analog inputs come first, numbered from 0.
        Assert.AreEqual("A_CH3", boards(0).Sensors(3).Settings.SensorAddress)
        Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
    End Sub

    <Test>
    Public Sub WriteParameter_TakesTheValueAndReadsItBackMaskedAndUnmasked()
        _devs.Discover()
        ' Index 0 is the first device the discovery added to the collection.
        Dim dev As Device = _devs(0)
        Dim changed As ParameterValueChangedEventArgs = Nothing
        ' Keeps the last event's arguments; if the write raised no event before returning, changed
        ' stays Nothing and the next assertions fail with a NullReferenceException.
        AddHandler _devs.ParameterValueChanged, Sub(s, e) changed = e
        dev.WriteParameterValue("t90", "3")
        ' An empty message means the last write was accepted.
        Assert.AreEqual("", dev.WriteParameterLastErrorMessage)
        Assert.IsFalse(changed.WriteParameterFailed)
        Assert.AreEqual("3", dev.ReadParameterPropertyUnmasked("t90"))
        ' The unmasked read gives the raw stored value; the masked read of ItemValu with True
        ' gives its display text, here "0.25 s" for the raw "3".
        Assert.AreEqual("0.25 s", dev.ReadParameterProperty("t90", API.Parameter.Parameter.ParameterProperty.ItemValu, True))
    End Sub

    <Test>
    Public Sub WriteParameter_ARefusedWriteKeepsTheOldValueAndTellsWhy()
        _devs.Discover()
        Dim dev As Device = _devs(0)
        Dim changed As ParameterValueChangedEventArgs = Nothing
        AddHandler _devs.ParameterValueChanged, Sub(s, e) changed = e
        ' Read before writing, so the assertion below can compare against whatever value the
        ' device held.
        Dim before As String = dev.ReadParameterPropertyUnmasked("emi")
        dev.WriteParameterValue("emi", "5")
        ' The refusal reason is kept on the device and the event reports the failure as well.
        Assert.AreEqual("value out of range", dev.WriteParameterLastErrorMessage)
        Assert.IsTrue(changed.WriteParameterFailed)
        ' The refused write must leave the stored value untouched.
        Assert.AreEqual(before, dev.ReadParameterPropertyUnmasked("emi"))
    End Sub

    <Test>
    Public Sub QueuedReads_AreWorkedOffByTheLoopOfTheCollection()
        _devs.Discover()
        Dim done As New Threading.ManualResetEvent(False)
        Dim read As ReadParameterCompletedEventArgs = Nothing
        AddHandler _devs.ReadParameterCompleted, Sub(s, e)
                                                     ' The loop may complete other reads too; only the
                                                     ' completion for "tint" ends the wait.
                                                     If e.ParameterName = "tint" Then read = e : done.Set()
                                                 End Sub
        ' Only queued here; the collection's own loop takes the entry and raises
        ' ReadParameterCompleted from its thread.
        _devs(0).QueueReadParameterProperty("tint", API.Parameter.Parameter.ParameterProperty.ItemValu)
        Assert.IsTrue(done.WaitOne(5000), String.Join(vbLf, _errors))
        ' Commas become dots so a value formatted with a comma decimal separator still parses
        ' under the invariant culture.
        Assert.IsTrue(Single.Parse(read.ParameterReadValue.Replace(",", "."), Globalization.CultureInfo.InvariantCulture) > 0)
    End Sub

    <Test>
    Public Sub DoEventThread_TakesItsThreadOffTheRunningThreadsWhenItEnds()
        ' A bare device on COM8, outside any collection, so no collection loop takes part.
        Dim dev As New Device("COM8")
        Dim gen As New DoEventsGenerator(dev)
        ' Starts as True, so a Stopped handler that never ran can't pass the check below by
        ' default.
        Dim listed As Boolean = True
        Dim stopped As New Threading.ManualResetEvent(False)
        ' Stops the thread as soon as it reports starting, so the test only exercises the shutdown
        ' path.
        AddHandler gen.Started, Sub(s, e) gen.StopDoEventThread()
        AddHandler gen.Stopped, Sub(s, e)
                                    ' Runs on the generator's own thread: the thread must already
                                    ' be off the shared list when Stopped is raised.
                                    listed = DoEventsGenerator.RunningThreads.Contains(Threading.Thread.CurrentThread)
                                    stopped.Set()
                                End Sub
        ' Starts the thread; Started and Stopped are raised from it, and the test thread only
        ' waits on the event.
        gen.TryRunDoEventThread()
        Assert.IsTrue(stopped.WaitOne(5000))
        Assert.IsFalse(listed)
        dev.Dispose()
    End Sub

    ''' <summary>Function entries are queued as RunFunction queues them: by name, with empty parameter fields.</summary>
    <Test>
    Public Sub DoEventQueueCollection_RemoveByFunctionName_TakesOnlyThatFunction()
        Dim queue As New DoEventQueueCollection
        ' Nothing and None leave the parameter fields empty; only the function name tells the two
        ' entries apart.
        queue.Add(DoEventQueueType.RunFunction, Nothing, API.Parameter.Parameter.ParameterProperty.None, Nothing, "A")
        queue.Add(DoEventQueueType.RunFunction, Nothing, API.Parameter.Parameter.ParameterProperty.None, Nothing, "B")
        ' Remove matches on the function name given last, so only "B" should go.
        Assert.IsTrue(queue.Remove(Nothing, API.Parameter.Parameter.ParameterProperty.None, False, Nothing, "B"))
        ' Only valid entries are compared, whatever Remove does with the entry it takes.
        Assert.AreEqual({"A"}, queue.Where(Function(q) q.Valid).Select(Function(q) q.RunFunctionName).ToArray())
    End Sub

    <Test>
    Public Sub SelectParameters_NumbersEverySupportedParameterOfTheDevicesAndTheirSensorsOnce()
        _devs.Discover()
        ' SelectParameters numbers the supported parameters of every device and sensor of the
        ' collection.
        _devs.SelectParameters()
        Dim numbers As Integer() = _devs.AllSupportedParameters.Select(Function(p) CInt(p.SelectedNumber)).ToArray()
        ' AreEquivalent against 1..n forbids gaps, duplicates and zero: with 20 parameters the
        ' numbers must be exactly 1 to 20 in any order.
        CollectionAssert.AreEquivalent(Enumerable.Range(1, numbers.Length), numbers)
    End Sub

    ''' <summary>Holds its pool worker until Go is set, so a synchronous add runs while an
    ''' asynchronous one is still queued.</summary>
    Private Class HeldAsyncAdds : Inherits DeviceCollection
        ''' <summary>
        ''' Blocks the overridden add until the test sets it.
        ''' </summary>
        Public ReadOnly Go As New Threading.ManualResetEvent(False)
        ''' <summary>
        ''' Set in Finally, so the test's wait ends whether the held add succeeded or threw.
        ''' </summary>
        Public ReadOnly Done As New Threading.ManualResetEvent(False)
        ''' <summary>
        ''' Whatever the base add threw, kept so the test can check that nothing escaped from it.
        ''' </summary>
        Public Thrown As Exception
        Public Sub New()
            ' False is passed on as the base constructor's argument; this collection, unlike
            ' _devs, is built by the test and disposed by it.
            MyBase.New(False)
        End Sub
        Protected Overrides Function AddBySettings(obj As Object) As Device
            ' The synchronous adds don't pass through here, or the first one would wait on Go
            ' forever and the test could not go on.
            Go.WaitOne()
            Try
                Return MyBase.AddBySettings(obj)
            Catch ex As Exception
                Thrown = ex
                ' Returns Nothing instead of throwing, so a failure inside the pool worker shows
                ' up in Thrown rather than being lost on that thread.
                Return Nothing
            Finally
                Done.Set()
            End Try
        End Function
    End Class

    <Test>
    Public Sub Add_SynchronousWhileAnAsynchronousOneIsQueued_ThrowsToItsCallerAndTheQueuedOneReportsItsError()
        Dim devs As New HeldAsyncAdds
        AddHandler devs.Exception, AddressOf OnError
        Try
            ' First synchronous add claims COM8.
            devs.Add("COM8", andTryToConnectIt:=False)
            ' Queued asynchronously: its worker blocks in AddBySettings until Go is set.
            devs.Add("COM8", [async]:=True, andTryToConnectIt:=False)
            ' The second synchronous add for the same port throws straight to its caller.
            Assert.Throws(Of Exception)(Sub() devs.Add("COM8", andTryToConnectIt:=False))
            devs.Go.Set()
            Assert.IsTrue(devs.Done.WaitOne(5000))
            ' The queued add must not throw out of AddBySettings; its duplicate is reported
            ' through the Exception event instead.
            Assert.IsNull(devs.Thrown)
            ' Single requires exactly one reported error, the queued add's duplicate.
            Assert.AreEqual("Device already exists", _errors.Single().Message)
        Finally
            ' Set again here so a worker still held after a failed assertion is released before
            ' Dispose; setting it twice does no harm.
            devs.Go.Set()
            devs.Dispose()
        End Try
    End Sub

    ''' <summary>Disposes itself when its pass asks IsDisposed, as a discovery or a close on another
    ''' thread can dispose it right after the pass has found its queue set. Its port is one no other
    ''' test uses, so no other collection blocks it, and nothing is queued, so no loop of its own starts.</summary>
    Private Class DisposedDuringItsPass : Inherits Device
        ''' <summary>
        ''' Armed by Pass for exactly one read of IsDisposed.
        ''' </summary>
        Private _disposeAtCheck As Boolean
        Public Sub New()
            MyBase.New("COM9")
        End Sub
        Public Overrides ReadOnly Property IsDisposed As Boolean
            Get
                If Not _disposeAtCheck Then Return MyBase.IsDisposed
                ' Cleared before Dispose, so any IsDisposed read made while disposing goes to the
                ' base property instead of disposing again.
                _disposeAtCheck = False
                Dispose()
                ' Reports not disposed although it just disposed itself: the pass goes on as if
                ' the check had passed just before the disposal.
                Return False
            End Get
        End Property
        Public Sub Pass()
            _disposeAtCheck = True
            ' DoEvents reads IsDisposed during the pass, which triggers the disposal above.
            DoEvents()
        End Sub
    End Class

    <Test>
    Public Sub DoEvents_OfADeviceDisposedDuringItsPass_EndsThePassWithoutError()
        Dim dev As New DisposedDuringItsPass()
        ' The pass must end quietly although the device was disposed under it.
        Assert.DoesNotThrow(AddressOf dev.Pass)
        ' This read comes after the armed one, so it reaches the base property and sees the
        ' disposal.
        Assert.IsTrue(dev.IsDisposed)
    End Sub

    <Test>
    Public Sub SavePyrAndLoadPyr_RestoreTheParametersOfOneDevice()
        _devs.Discover()
        Dim dev As Device = _devs(0)
        ' A fixed name in the temp folder; DeletePyr at the end removes it again.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests.pyr")
        dev.WriteParameterValue("t90", "2")
        ' The parameter file is written with t90 = 2, the value to come back after the change
        ' below.
        dev.SavePyr(file, False, False)
        Assert.IsTrue(IO.File.Exists(file))
        ' Changed after saving, so reading 2 afterwards proves the load restored it.
        dev.WriteParameterValue("t90", "4")
        dev.LoadPyr(file, False, False)
        Assert.AreEqual("2", dev.ReadParameterPropertyUnmasked("t90"))
        ' DeletePyr removes the file it saved, which the last assertion checks.
        dev.DeletePyr(file, False, False)
        Assert.IsFalse(IO.File.Exists(file))
    End Sub

    <Test>
    Public Sub DiscoverButton_OfTheFormsStartsTheDiscoveryOfItsCollection()
        Dim done As New Threading.ManualResetEvent(False)
        ' Hooked before the click, so a discovery that completes quickly is still seen.
        AddHandler _devs.DiscoverCompleted, Sub(sender, e) done.Set()
        Using form As New Windows.Forms.Form()
            Dim btn As New DALDATOR.Devices.Forms.DeviceButtonRunDiscover()
            form.Controls.Add(btn)
            form.Show()
            ' Bound after Show, so the button's handle exists before it presents the collection.
            btn.PresentedObject = _devs
            btn.PerformClick()
            ' The presentation updates its controls through Invoke: the test thread pumps meanwhile.
            Dim until As DateTime = DateTime.Now.AddSeconds(10)
            ' Waits 10 ms per pass and pumps between them, for up to 10 s.
            Do Until done.WaitOne(10) OrElse DateTime.Now > until
                Windows.Forms.Application.DoEvents()
            Loop
            ' WaitOne(0) only tests the event: failing here means the deadline passed first.
            Assert.IsTrue(done.WaitOne(0), String.Join(vbLf, _errors))
        End Using
        ' Checked after the form is gone: the devices belong to the collection, not to the button.
        Assert.AreEqual(3, OnComPorts(_devs.ToArray()).Length)
    End Sub

    <Test>
    Public Sub GeneralPyrTasks_RunAsTheSenTasksOfASensor()
        _devs.Discover()
        ' The first sensor of the second COM device, the device with two sensors.
        Dim sen As Sensor = OnComPorts(_devs.ToArray())(1).Sensors(0)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests.sen")
        ' The same task names that serve devices serve the sensor: Backup writes the file, Delete
        ' removes it.
        sen.RunPyrTask(Py.PyrTask.Backup, file, False, False)
        Assert.IsTrue(IO.File.Exists(file))
        sen.RunPyrTask(Py.PyrTask.Delete, file, False, False)
        Assert.IsFalse(IO.File.Exists(file))
    End Sub

    <Test>
    Public Sub PrintPyr_PrintsTheSavedParameters()
        ' Assume makes the test inconclusive rather than failed when no printer is installed.
        Assume.That(Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0, "Mono prints only to an installed printer (.ci/run adds one)")
        _devs.Discover()
        Dim dev As Device = _devs(0)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_print.pyr")
        ' Saved before subscribing, so the handler only sees events of the print run.
        dev.SavePyr(file, False, False)
        Dim done As API.Pyr.Pyr.PyrSaveLoadEventArgs = Nothing
        AddHandler dev.PyrSaveLoad, Sub(sender, e)
                                        ' Keeps only the event that is both a print and completed;
                                        ' other progress events pass by.
                                        If e.epyr.bprint AndAlso e.epyr.bcompleted Then done = e.epyr
                                    End Sub
        dev.PrintPyr(file, False, False)
        ' If no such event came, done is Nothing and this line fails with a
        ' NullReferenceException.
        Assert.AreEqual(API.Err.Err.ERR.ERR_SUCCESS, done.hresult)
        ' Printing reads the file and leaves it in place; the test deletes it itself.
        Assert.IsTrue(IO.File.Exists(file))
        Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
        IO.File.Delete(file)
    End Sub

    <Test>
    Public Sub BackupPyrsAndRestorePyrs_RestoreTheParametersOfAllDevices()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_pyrs")
        IO.Directory.CreateDirectory(folder)
        ' FolderPyr is a shared setting: the old value is kept and restored in Finally so later
        ' tests use their own folder.
        Dim before As String = DALDATOR.MySettings.DllApiSettings.FolderPyr
        DALDATOR.MySettings.DllApiSettings.FolderPyr = folder
        Try
            _devs.Discover()
            Dim dev As Device = _devs(0)
            ' 1 is the value the backup must keep, and 5 the change it must undo.
            dev.WriteParameterValue("t90", "1")
            ' Writes the backup files of every device of the collection into the redirected
            ' folder.
            _devs.BackupPyrs(False)
            Assert.IsTrue(IO.Directory.GetFiles(folder).Length > 0)
            dev.WriteParameterValue("t90", "5")
            ' Brings every device back to its backed-up values.
            _devs.RestorePyrs(False)
            Assert.AreEqual("1", dev.ReadParameterPropertyUnmasked("t90"))
            ' Removes the backup files, leaving the folder empty.
            _devs.DeletePyrs(False)
            Assert.AreEqual(0, IO.Directory.GetFiles(folder).Length)
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
        Finally
            DALDATOR.MySettings.DllApiSettings.FolderPyr = before
        End Try
    End Sub

    <Test>
    Public Sub SaveToFileAndLoadFromFile_KeepTheDevicesOfTheConfiguration()
        _devs.Discover()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests.cfg")
        ' The collection is written with SaveToFile as its save reason.
        _devs.SaveToFile(file, FileSaveReason.SaveToFile)
        ' LoadFromFile builds a separate collection with its own devices, disposed in Finally.
        Dim loaded As DeviceCollection = DeviceCollection.LoadFromFile(file)
        Try
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
            Dim devs As Device() = OnComPorts(loaded.ToArray())
            Assert.AreEqual(3, devs.Length)
            ' The second COM device keeps its address "01" through the save and load.
            Assert.AreEqual("01", devs(1).Settings.DeviceAddress)
            Assert.AreEqual(2, devs(1).Sensors.Count)
        Finally
            loaded.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub LoadFromFile_RefusesAFileHoldingAnotherType()
        ' GetTempFileName creates an empty file; the stream below overwrites it.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Using fs As New IO.FileStream(file, IO.FileMode.Create)
                ' A Hashtable is a serializable object of another type, so the file is valid
                ' serialized data but not a collection.
                Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New Hashtable)
            End Using
            ' Loading such a file gives Nothing instead of throwing.
            Assert.IsNull(DeviceCollection.LoadFromFile(file))
            ' The SerializationException is reported, and Single requires it to be the only
            ' reported error.
            Assert.IsInstanceOf(Of Runtime.Serialization.SerializationException)(_errors.Single())
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Test>
    Public Sub ToolBoxDeviceListCombobox_ListsTheDevicesAndSensorsTheCollectionFinds()
        Dim done As New Threading.ManualResetEvent(False)
        AddHandler _devs.DiscoverCompleted, Sub(sender, e) done.Set()
        Using form As New Windows.Forms.Form()
            Dim cb As New DALDATOR.Devices.Forms.ToolBox.DeviceListCombobox()
            form.Controls.Add(cb)
            form.Show()
            ' Bound before the asynchronous discovery, so the combo box must follow the
            ' collection's changes while it is being filled.
            cb.PresentedObject = _devs
            _devs.DiscoverAsync()
            Dim until As DateTime = DateTime.Now.AddSeconds(10)
            Do Until done.WaitOne(10) OrElse DateTime.Now > until
                Windows.Forms.Application.DoEvents()
            Loop
            ' One more pump after completion lets updates posted along with it reach the combo box
            ' before its items are checked.
            Windows.Forms.Application.DoEvents()
            Assert.IsTrue(done.WaitOne(0), String.Join(vbLf, _errors))
            Dim dev As Device = OnComPorts(_devs.ToArray())(1)
            ' Items hold device objects themselves, not their text, so Contains compares
            ' references.
            Assert.IsTrue(cb.Items.Contains(dev))
            ' Sensors are listed next to their devices, here the second sensor of the second COM
            ' device.
            Assert.IsTrue(cb.Items.Contains(dev.Sensors(1)))
        End Using
    End Sub

    <Test>
    Public Sub ToolBoxDeviceListCombobox_BoundAfterTheDiscoveryListsTheDevicesFound()
        ' Discovered first, so the combo box meets a collection that is already full.
        Dim devs As Device() = OnComPorts(_devs.Discover())
        Using form As New Windows.Forms.Form()
            Dim cb As New DALDATOR.Devices.Forms.ToolBox.DeviceListCombobox()
            form.Controls.Add(cb)
            form.Show()
            cb.PresentedObject = _devs
            ' One pump is all the combo box gets to fill itself from the bound collection.
            Windows.Forms.Application.DoEvents()
            ' IsSubsetOf allows more items than these, such as the RedLab boards and other
            ' sensors.
            CollectionAssert.IsSubsetOf({devs(0), devs(1), devs(1).Sensors(1), devs(2)}, cb.Items, String.Join(vbLf, _errors))
        End Using
    End Sub

    <Test>
    Public Sub DeviceParameterListTreeView_ListsTheSupportedParametersOfItsDevice()
        _devs.Discover()
        Dim dev As Device = _devs(0)
        ' Not placed on a form: UpdatePresentation is called directly instead of waiting for
        ' events.
        Using tv As New DALDATOR.Devices.Forms.DeviceParameterListTreeView()
            tv.PresentedObject = dev
            tv.UpdatePresentation()
            Dim names = dev.SupportedParameterHeaders.Select(Function(h) h.FullName).ToArray()
            Assert.IsTrue(names.Length > 0)
            ' Compares only the top-level nodes, in order, with the full names of the device's
            ' supported parameters.
            CollectionAssert.AreEqual(names, tv.Nodes.Cast(Of Windows.Forms.TreeNode)().Select(Function(n) n.Text).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub ToolBoxDeviceListTreeView_ShowsTheDevicesAndSensorsTheCollectionFinds()
        Using form As New Windows.Forms.Form()
            Dim tv As New DALDATOR.Devices.Forms.ToolBox.DeviceListTreeView()
            form.Controls.Add(tv)
            form.Show()
            Dim done As New Threading.ManualResetEvent(False)
            AddHandler _devs.DiscoverCompleted, Sub(sender, e) done.Set()
            tv.PresentedObject = _devs
            _devs.DiscoverAsync()
            Dim shown As New List(Of Py)
            ' The lambda refers to walk itself; that works because walk is assigned before it is
            ' first called.
            Dim walk As Action(Of Windows.Forms.TreeNodeCollection) =
                Sub(nodes)
                    For Each n As Windows.Forms.TreeNode In nodes
                        ' Records the presented object of each TreeNodeEx; other nodes are only
                        ' descended into.
                        If TypeOf n Is DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx Then shown.Add(CType(n, DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx).SourceObject)
                        walk(n.Nodes)
                    Next
                End Sub
            ' The tree is rebuilt on the UI thread when the discovery's completion reaches it.
            Dim until As DateTime = DateTime.Now.AddSeconds(10)
            Dim sensor As Py = Nothing
            Do
                Windows.Forms.Application.DoEvents()
                ' The sensor is looked up only once the discovery has completed, so the collection
                ' is not read while it is filled, and only once.
                If done.WaitOne(0) AndAlso sensor Is Nothing Then sensor = OnComPorts(_devs.ToArray())(1).Sensors(1)
                ' The tree may be rebuilt between passes, so the list of shown objects is
                ' collected afresh each time.
                shown.Clear()
                walk(tv.Nodes)
            Loop Until (sensor IsNot Nothing AndAlso shown.Contains(sensor)) OrElse DateTime.Now > until
            Assert.IsTrue(done.WaitOne(0), String.Join(vbLf, _errors))
            ' The sensor's own device must appear along with the sensor itself.
            CollectionAssert.IsSubsetOf({sensor.ToSensor.Device, sensor}, shown, String.Join(vbLf, _errors))
        End Using
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_OpensAsTheMainFormOfItsProgramAndItsEngineHandsTheDevicesTheDriverFindsToTheDeviceList()
        Using form = StartForm3()
            ' Its own program starts it, not DALDATOR.exe.
            Assert.IsInstanceOf(Of DALDATOR.Form3)(form)
            ' The form's assembly must be the entry assembly of its own program; an assembly
            ' without an entry point makes the right side Nothing and fails the check.
            Assert.AreSame(form.GetType().Assembly, form.GetType().Assembly.EntryPoint?.DeclaringType?.Assembly)
            Assert.AreNotSame(GetType(DALDATOR.HauptForm).Assembly, form.GetType().Assembly)
            form.Show()
            ' Controls are looked up by their designer names; a renamed control makes the cast
            ' fail with a NullReferenceException.
            Dim list = CType(form.Controls("DeviceList1"), DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
            Dim engine = CType(form.Controls("Engine1"), DALDATOR.Devices.Forms.DeviceControl)
            WaitForTheDevicesOfForm3(list)
            ' The engine and the list present the same collection object.
            Assert.AreSame(engine.PresentedObject, list.PresentedObject)
            ' The list's pages are its three views of the collection; checking a parameter on the
            ' selection page selects it for the displays.
            Dim pages = CType(list, Windows.Forms.TabControl).TabPages.Cast(Of Windows.Forms.TabPage)().ToArray()
            CollectionAssert.AreEqual({"Devices", "Parameters", "Selection"}, pages.Select(Function(p) p.Text).ToArray())
            Dim views = pages.Select(Function(p) p.Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()).ToArray()
            ' All three pages show the one collection the list presents.
            Assert.IsTrue(views.All(Function(v) v.PresentedObject Is list.PresentedObject))
            ' The devices page sorts by port: COM1's two devices share one port node.
            Dim ports = CType(views(0), Windows.Forms.TreeView).Nodes.Cast(Of Windows.Forms.TreeNode)().Select(Function(n) n.Text).ToArray()
            Assert.AreEqual(1, ports.Count(Function(p) p = "COM1"), String.Join(", ", ports))
            ' The selection page's first top node holds parameter nodes; the first "temp" among
            ' them is checked.
            Dim temp = CType(views(2).Nodes(0), Windows.Forms.TreeNode).Nodes.Cast(Of DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx)().First(Function(n) n.ParameterHeader?.ShortName = "temp")
            temp.Checked = True
            ' As the first parameter selected, it gets number 1.
            Assert.AreEqual(1, temp.ParameterHeader.SelectedNumber)
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
            CloseForm3(form)
        End Using
        ' Closing the form wrote STANDARD.CFG to the working directory; deleted so the next Form3
        ' test starts without a saved configuration.
        IO.File.Delete("STANDARD.CFG")
    End Sub

    ''' <summary>Form3's engine loads the empty configuration, finds no device in it and discovers
    ''' on the driver; returns once the list shows the stand-in's three devices.</summary>
    Private Sub WaitForTheDevicesOfForm3(list As DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
        ' Empty until a reading is taken, so the loop can't end early before the collection
        ' exists.
        Dim devs As Device() = {}
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do
            Windows.Forms.Application.DoEvents()
            ' Read the devices only between discoveries: the discovery adds them on its own thread.
            Dim coll = TryCast(list.PresentedObject, DeviceCollection)
            If coll IsNot Nothing AndAlso Not coll.DiscoverRunning Then devs = OnComPorts(coll.ToArray())
        Loop Until devs.Length = 3 OrElse DateTime.Now > until
        Assert.AreEqual(3, devs.Length, String.Join(vbLf, _errors))
    End Sub

    ''' <summary>Form3 as its program's start creates it: the main form that My.MyApplication of
    ''' its own assembly (DALDATOR.DeviceKit.exe) makes.</summary>
    Private Shared Function StartForm3() As Windows.Forms.Form
        ' Instance members that aren't public, because OnCreateMainForm and MainForm aren't
        ' reachable from outside.
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' True lets Activator use a constructor that isn't public.
        Dim app = Activator.CreateInstance(GetType(DALDATOR.Form3).Assembly.GetType("DALDATOR.My.MyApplication"), True)
        ' Only the main form is created; Run is never called, so no message loop starts and the
        ' tests pump for the form.
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Return CType(app.GetType().GetProperty("MainForm", flags).GetValue(app), Windows.Forms.Form)
    End Function

    ''' <summary>The nodes of devices, sensors and parameters a page of Form3's device list shows.</summary>
    Private Shared Function ShownNodes(tv As Windows.Forms.TreeView) As List(Of DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx)
        ' TreeNodeEx nodes at every depth, in tree order; other nodes are descended into but not
        ' collected.
        Dim shown As New List(Of DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx)
        Dim walk As Action(Of Windows.Forms.TreeNodeCollection) =
            Sub(nodes)
                For Each n As Windows.Forms.TreeNode In nodes
                    If TypeOf n Is DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx Then shown.Add(CType(n, DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx))
                    walk(n.Nodes)
                Next
            End Sub
        walk(tv.Nodes)
        Return shown
    End Function

    ''' <summary>Clicks an entry of the Options menu of a page of Form3's device list.</summary>
    Private Shared Sub ClickOption(Of T As Windows.Forms.ToolStripItem)(list As Windows.Forms.TabControl, page As Integer)
        ' The first menu item of the page's only MenuStrip; Single throws when the page has none
        ' or more than one.
        Dim options = list.TabPages(page).Controls.OfType(Of Windows.Forms.MenuStrip)().Single().Items.OfType(Of Windows.Forms.ToolStripMenuItem)().First()
        ' Opening the menu brings its entries up to date, as it does for the user.
        options.ShowDropDown()
        ' The entry of type T must be unique in the drop-down.
        options.DropDownItems.OfType(Of T)().Single().PerformClick()
        options.HideDropDown()
    End Sub

    ''' <summary>Discovers again as the user does, through the Options menu of the devices page, and
    ''' returns once the collection holds the new discovery's devices.</summary>
    Private Sub DiscoverAgain(list As Windows.Forms.TabControl)
        Dim devs = CType(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool).PresentedObject, DeviceCollection)
        ' Snapshot of the first discovery's devices, RedLab boards included.
        Dim before As Device() = devs.ToArray()
        ' The user clicks once the pages show the first discovery's devices.
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do
            Windows.Forms.Application.DoEvents()
        Loop Until list.TabPages.Cast(Of Windows.Forms.TabPage)().All(Function(p) ShownNodes(p.Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()).Where(Function(n) TypeOf n.Object Is Device).Count() = before.Length) OrElse DateTime.Now > until
        ClickOption(Of DALDATOR.Devices.Forms.MenuStrip.DeviceDiscoverMenuStripItemDiscoverRun)(list, 0)
        ' The discovery empties the collection and fills it with new devices.
        Do
            Windows.Forms.Application.DoEvents()
        Loop Until (Not devs.DiscoverRunning AndAlso OnComPorts(devs.ToArray()).Length = 3 AndAlso Not devs.ToArray().Intersect(before).Any()) OrElse DateTime.Now > until
        ' Except(before) counts only new objects: all three COM devices must come from the new
        ' discovery.
        Assert.AreEqual(3, OnComPorts(devs.ToArray()).Except(before).Count(), String.Join(vbLf, _errors))
        ' Pumps about half a second more, so the pages can rebuild after the collection settles.
        For i As Integer = 1 To 50
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Closes Form3 as its user does: the engine saves its configuration and disposes the
    ''' collection (which stops its reads), then closes the form.</summary>
    Private Shared Sub CloseForm3(form As Windows.Forms.Form)
        ' The save and disposal run through the message queue, so the form is only gone once it
        ' has been pumped.
        form.Close()
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        ' Ends when the form is disposed or after 20 s; the caller's Using then disposes whatever
        ' is left.
        Do Until form.IsDisposed OrElse DateTime.Now > until
            Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_DiscoveringAgainShowsEachDeviceOnce()
        Using form = StartForm3()
            form.Show()
            Dim list = CType(form.Controls("DeviceList1"), Windows.Forms.TabControl)
            WaitForTheDevicesOfForm3(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            DiscoverAgain(list)
            ' Every page shows the devices of the new discovery, each once.
            Dim devs = CType(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool).PresentedObject, DeviceCollection)
            For Each page As Windows.Forms.TabPage In list.TabPages
                Dim devices = ShownNodes(page.Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()).Select(Function(n) n.Object).OfType(Of Device)().ToArray()
                ' AreEquivalent counts duplicates, so a device shown twice on a page fails with
                ' the page's name and its devices in the message.
                CollectionAssert.AreEquivalent(devs.ToArray(), devices, page.Text & ": " & String.Join(", ", devices.Select(Function(d) d.ToString())))
            Next
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
            CloseForm3(form)
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_DoubleClickingAParameterOpensItsValuesAndWritesTheChosenOne()
        Using form = StartForm3()
            form.Show()
            Dim list = CType(form.Controls("DeviceList1"), Windows.Forms.TabControl)
            WaitForTheDevicesOfForm3(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            ' A second discovery first: the page then shows the new devices' parameters.
            DiscoverAgain(list)
            ' The parameters page is selected so the tree on it is shown and built.
            list.SelectedIndex = 1
            Dim params = list.TabPages(1).Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()
            Dim emi As DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx = Nothing
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                emi = ShownNodes(params).FirstOrDefault(Function(n) n.ParameterHeader?.ShortName = "emi")
            Loop Until emi IsNot Nothing OrElse DateTime.Now > until
            ' The header's source object is the device whose value is read back below.
            Dim dev = CType(emi.ParameterHeader.SourceObject, Device)
            ' The user double-clicks the node: its combo box opens over it with the values.
            GetType(Windows.Forms.TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(params, {New Windows.Forms.TreeNodeMouseClickEventArgs(emi, Windows.Forms.MouseButtons.Left, 2, 0, 0)})
            Dim cb = emi.ComboBox
            Try
                Do
                    Windows.Forms.Application.DoEvents()
                Loop Until cb.Items.Count > 1 OrElse DateTime.Now > until
                Assert.IsTrue(cb.Items.Count > 1, cb.Text & vbLf & String.Join(vbLf, _errors))
                ' The chosen value is written to the device and read back.
                cb.SelectedIndex = cb.Items.IndexOf("0.850")
                Do
                    Windows.Forms.Application.DoEvents()
                Loop Until dev.ReadParameterPropertyUnmasked("emi") = "0.850" OrElse DateTime.Now > until
                Assert.AreEqual("0.850", dev.ReadParameterPropertyUnmasked("emi"), String.Join(vbLf, _errors))
                Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
            Finally
                ' The closed combo box left the tree: it goes with the test, not with the form.
                cb.Dispose()
            End Try
            CloseForm3(form)
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_CheckingAParameterPutsALiveDisplayOfItIntoItsDisplays()
        Using form = StartForm3()
            form.Show()
            Dim list = CType(form.Controls("DeviceList1"), Windows.Forms.TabControl)
            WaitForTheDevicesOfForm3(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            ' Page 2 is the selection page.
            Dim selection = list.TabPages(2).Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()
            ' The selection page builds its nodes on its own thread once the devices are there.
            Dim temp As DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx = Nothing
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                temp = ShownNodes(selection).FirstOrDefault(Function(n) n.ParameterHeader?.ShortName = "temp")
            Loop Until temp IsNot Nothing OrElse DateTime.Now > until
            ' Checking selects the parameter for the displays, which then read it repeatedly.
            temp.Checked = True
            ' The displays read the checked parameter over and over: the stand-in's temperature drifts.
            Dim seen As New HashSet(Of Single)
            until = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                ' The first display is found by name anywhere under Displays1; SingleOrDefault
                ' gives Nothing until it is created.
                Dim disp = form.Controls("Displays1").Controls.Find("Displays1__DeviceParameterDisplayWithThresholds01", True).OfType(Of DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholds)().SingleOrDefault()
                ' 0 is taken as not read yet; a set keeps only distinct values, so two entries
                ' mean the value changed.
                If disp IsNot Nothing AndAlso disp.ThresholdReadValue <> 0 Then seen.Add(disp.ThresholdReadValue)
            Loop Until seen.Count >= 2 OrElse DateTime.Now > until
            Assert.GreaterOrEqual(seen.Count, 2, String.Join(vbLf, _errors))
            ' Every read temperature must lie above 700.
            Assert.IsTrue(seen.All(Function(x) x > 700), String.Join(" ", seen))
            CloseForm3(form)
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_CheckingASecondParameterPutsASecondLiveDisplay()
        Using form = StartForm3()
            form.Show()
            Dim list = CType(form.Controls("DeviceList1"), Windows.Forms.TabControl)
            WaitForTheDevicesOfForm3(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            Dim selection = list.TabPages(2).Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()
            ' Waits for at least four temperature nodes, so that both index 0 and index 3 exist.
            Dim temps As DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx() = {}
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                temps = ShownNodes(selection).Where(Function(n) n.ParameterHeader?.ShortName = "temp").ToArray()
            Loop Until temps.Length >= 4 OrElse DateTime.Now > until
            ' Two temperatures checked one after the other: each gets its live display.
            temps(0).Checked = True
            ' About a second of pumping lets the first display be created before the second check.
            For i As Integer = 1 To 100
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
            temps(3).Checked = True
            ' The displays have their own time to read, as the tree had.
            until = DateTime.Now.AddSeconds(20)
            ' One set of distinct values per display name suffix, 01 for the first checked
            ' parameter and 02 for the second.
            Dim seen As New Dictionary(Of String, HashSet(Of Single)) From {{"01", New HashSet(Of Single)}, {"02", New HashSet(Of Single)}}
            Do
                Windows.Forms.Application.DoEvents()
                For Each n In seen.Keys
                    Dim disp = form.Controls("Displays1").Controls.Find("Displays1__DeviceParameterDisplayWithThresholds" & n, True).OfType(Of DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholds)().SingleOrDefault()
                    If disp IsNot Nothing AndAlso disp.ThresholdReadValue <> 0 Then seen(n).Add(disp.ThresholdReadValue)
                Next
            Loop Until seen.Values.All(Function(v) v.Count >= 2) OrElse DateTime.Now > until
            Assert.IsTrue(seen.Values.All(Function(v) v.Count >= 2), String.Join(", ", seen.Select(Function(kv) kv.Key & ": " & kv.Value.Count)) & vbLf & String.Join(vbLf, _errors))
            CloseForm3(form)
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_CheckingARedLabInputPutsALiveDisplayOfIt()
        Using form = StartForm3()
            form.Show()
            Dim list = CType(form.Controls("DeviceList1"), Windows.Forms.TabControl)
            WaitForTheDevicesOfForm3(CType(list, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            Dim selection = list.TabPages(2).Controls.OfType(Of DALDATOR.Devices.Forms.DeviceListTreeView)().Single()
            Dim reading As DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx = Nothing
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                ' The reading parameter of a board's analog input, found once the selection page
                ' has built its nodes.
                reading = ShownNodes(selection).FirstOrDefault(Function(n) n.ParameterHeader?.ShortName = "ai_reading")
            Loop Until reading IsNot Nothing OrElse DateTime.Now > until
            ' The inputs and lines of a board are its sensors: A_CH0's reading, then DIO0's state.
            reading.Checked = True
            ' About a second of pumping lets the reading's display appear before the line's state
            ' is checked.
            For i As Integer = 1 To 100
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
            ' The line's state is checked as a second parameter; its display is not looked at
            ' below.
            ShownNodes(selection).First(Function(n) n.ParameterHeader?.ShortName = "io_state").Checked = True
            ' The input is read over and over into its display, as a pyrometer's temperature.
            Dim disp As DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholds = Nothing
            ' Uses the deadline set before the node search, so both waits share its 20 s.
            Do
                Windows.Forms.Application.DoEvents()
                disp = form.Controls("Displays1").Controls.Find("Displays1__DeviceParameterDisplayWithThresholds01", True).OfType(Of DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholds)().SingleOrDefault()
            Loop Until (disp IsNot Nothing AndAlso disp.ThresholdReadValue <> 0) OrElse DateTime.Now > until
            Assert.IsNotNull(disp, String.Join(vbLf, _errors))
            ' Display 01 must present the very header whose node was checked first.
            Assert.AreSame(reading.ParameterHeader, disp.PresentedParameterHeader)
            Assert.AreNotEqual(0, disp.ThresholdReadValue, String.Join(vbLf, _errors))
            CloseForm3(form)
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub Form3_SavesItsDevicesInItsConfigurationFileOnClosingAndCloses()
        Using form = StartForm3()
            form.Show()
            WaitForTheDevicesOfForm3(CType(form.Controls("DeviceList1"), DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool))
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
            ' Closing makes the engine save its configuration, which is read back below.
            CloseForm3(form)
            ' The window is gone: the program, whose main form it is, ends.
            Assert.IsTrue(form.IsDisposed)
        End Using
        ' The file the form saved is loaded into a new collection, disposed in Finally.
        Dim loaded As DeviceCollection = DeviceCollection.LoadFromFile("STANDARD.CFG")
        Try
            Dim devs As Device() = OnComPorts(loaded.ToArray())
            Assert.AreEqual(3, devs.Length, String.Join(vbLf, _errors))
            ' The sensors of the second COM device are saved with it.
            Assert.AreEqual(2, devs(1).Sensors.Count)
        Finally
            loaded.Dispose()
            IO.File.Delete("STANDARD.CFG")
        End Try
    End Sub

    ''' <summary>Loading on its own thread while the form opens, the file's events reach progress
    ''' bars whose handles Mono has not created yet: their Invoke fails (errors collected here; .NET
    ''' runs them on the loading thread instead), so only the loaded devices are checked.</summary>
    <Test, Timeout(60000)>
    Public Sub Form3_LoadsTheDevicesOfItsConfigurationFileAtItsStart()
        _devs.Discover()
        ' Saved under the working directory's full path, the name the form's engine loads at its
        ' start.
        _devs.SaveToFile(IO.Path.GetFullPath("STANDARD.CFG"), FileSaveReason.SaveToFile)
        ' A new start finds the driver's ports closed, as the closing of the last one left them.
        _devs.ClosePorts()
        Dim created As New List(Of Integer)
        ' Kept in a variable so RemoveHandler gets the same delegate; an inline lambda couldn't be
        ' removed. Records the COM device count of each collection created while the form starts.
        Dim onCreated As DeviceCollection.DeviceCollectionCreatedEventHandler = Sub(s, e) created.Add(OnComPorts(e.DeviceCollection.ToArray()).Length)
        ' DeviceCollectionCreated is shared, and _devs was created before this, so only
        ' collections made by the form are recorded.
        AddHandler DeviceCollection.DeviceCollectionCreated, onCreated
        Try
            Using form = StartForm3()
                form.Show()
                Dim list = CType(form.Controls("DeviceList1"), DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
                WaitForTheDevicesOfForm3(list)
                ' The engine's collection is the file's: it held the three devices when it was created.
                CollectionAssert.AreEqual({3}, created)
                ' The loaded devices connect: their parameters are read.
                Dim devs = CType(list.PresentedObject, DeviceCollection)
                Dim until As DateTime = DateTime.Now.AddSeconds(20)
                Do
                    Windows.Forms.Application.DoEvents()
                Loop Until OnComPorts(devs.ToArray()).All(Function(d) d.IsConnected) OrElse DateTime.Now > until
                ' Connected and with parameters read: an empty SupportedParameters fails just as
                ' an unconnected device does.
                Assert.IsTrue(OnComPorts(devs.ToArray()).All(Function(d) d.IsConnected AndAlso d.SupportedParameters.Length > 0), String.Join(", ", devs))
                CloseForm3(form)
            End Using
        Finally
            RemoveHandler DeviceCollection.DeviceCollectionCreated, onCreated
            IO.File.Delete("STANDARD.CFG")
        End Try
    End Sub

    <Test, Timeout(60000)>
    Public Sub InfraPyr_OpensWithItsDevicePyrAppListingTheDevicesAndLabellingItsBackupTasks()
        Using form As New DALDATOR.Devices.Tools.InfraPyr()
            form.Show()
            Dim app = form.Controls("DevicePyrApp1")
            ' Find searches nested controls; Single requires exactly one control with that name.
            Dim list = CType(app.Controls.Find("DeviceListComboBox1", True).Single(), Windows.Forms.ComboBox)
            Dim backup = CType(app.Controls.Find("DevicePyrBackupAutoButton1", True).Single(), Windows.Forms.Button)
            ' The form's engine discovers on the driver and hands its collection to the app's tools.
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until list.Items.OfType(Of Device)().Count() >= 3 OrElse DateTime.Now > until
            Assert.AreEqual(3, list.Items.OfType(Of Device)().Count(), String.Join(vbLf, _errors))
            ' Choosing a device in the list selects it in the collection and enables the backup buttons.
            list.SelectedItem = list.Items.OfType(Of Device)().First()
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until backup.Enabled OrElse DateTime.Now > until
            Assert.IsTrue(backup.Enabled, String.Join(vbLf, _errors))
            ' Each label is the text before its first carriage return, so any further lines of a
            ' button's text are left out.
            Dim labels = app.Controls.Find("TableLayoutPanel1", True).Single().Controls.Cast(Of Windows.Forms.Control)().Select(Function(b) b.Text.Split(ChrW(13))(0)).ToArray()
            CollectionAssert.AreEquivalent({"Backup", "Restore", "Print", "Delete"}, labels)
            ' Backup saves the selected device's parameters and reports in a dialog, closed here
            ' once the file is written.
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_infrapyr")
            ' Deleted first, so only files written by this backup are counted.
            If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            Dim before As String = DALDATOR.MySettings.DllApiSettings.FolderPyr
            DALDATOR.MySettings.DllApiSettings.FolderPyr = folder
            Dim closer As EventHandler = Sub(sender, e)
                                             Dim dlg = Windows.Forms.Application.OpenForms.OfType(Of DALDATOR.Devices.Forms.DevicePyrForm)().FirstOrDefault()
                                             ' AndAlso binds tighter than OrElse: the dialog
                                             ' closes once a file exists or once the deadline has
                                             ' passed.
                                             If dlg IsNot Nothing AndAlso (IO.Directory.Exists(folder) AndAlso IO.Directory.GetFiles(folder).Length > 0 OrElse DateTime.Now > until) Then dlg.Close()
                                         End Sub
            Try
                until = DateTime.Now.AddSeconds(20)
                ' Idle is raised by whichever message loop is running, including the report
                ' dialog's, so the handler can close the dialog while PerformClick has not yet
                ' returned.
                AddHandler Windows.Forms.Application.Idle, closer
                backup.PerformClick()
                ' Exactly one file is expected, named after the device.
                Assert.AreEqual({"PYRO 10_10234.pyr"}, IO.Directory.GetFiles(folder).Select(Function(f) IO.Path.GetFileName(f)).ToArray(), String.Join(vbLf, _errors))
            Finally
                ' Unhooked and the folder setting restored even when the assertion fails, so later
                ' tests are unaffected.
                RemoveHandler Windows.Forms.Application.Idle, closer
                DALDATOR.MySettings.DllApiSettings.FolderPyr = before
                If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            End Try
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub InfraPyr_DeletingABackupReportsEachDeletedParameter()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_infrapyr_delete")
        Dim before As String = DALDATOR.MySettings.DllApiSettings.FolderPyr
        ' Redirected before the form is created, so the backup and delete below use this folder.
        DALDATOR.MySettings.DllApiSettings.FolderPyr = folder
        Using form As New DALDATOR.Devices.Tools.InfraPyr()
            form.Show()
            Dim app = form.Controls("DevicePyrApp1")
            Dim list = CType(app.Controls.Find("DeviceListComboBox1", True).Single(), Windows.Forms.ComboBox)
            Dim delete = CType(app.Controls.Find("DevicePyrDeleteBackupAutoButton1", True).Single(), Windows.Forms.Button)
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until list.Items.OfType(Of Device)().Count() >= 3 OrElse DateTime.Now > until
            Dim dev = list.Items.OfType(Of Device)().First()
            list.SelectedItem = dev
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until delete.Enabled OrElse DateTime.Now > until
            ' The device's backup, then its Delete: the report dialog counts the deleted parameters.
            dev.RunPyrTask(Py.PyrTask.BackupAuto, Nothing, False, False)
            Dim report As String = Nothing
            Dim closer As EventHandler = Sub(sender, e)
                                             Dim dlg = Windows.Forms.Application.OpenForms.OfType(Of DALDATOR.Devices.Forms.DevicePyrForm)().FirstOrDefault()
                                             If dlg Is Nothing Then Return
                                             Dim tv = dlg.Controls.Find("DevicePyrTreeView1", True).OfType(Of Windows.Forms.TreeView)().Single()
                                             ' The report is the first node's text once it carries
                                             ' the deleted count; earlier texts are skipped.
                                             If tv.Nodes.Count > 0 AndAlso tv.Nodes(0).Text.Contains(" deleted,") Then report = tv.Nodes(0).Text
                                             If report IsNot Nothing OrElse DateTime.Now > until Then dlg.Close()
                                         End Sub
            Try
                ' The backup must have written exactly one file before Delete is clicked.
                Assert.AreEqual(1, IO.Directory.GetFiles(folder).Length, String.Join(vbLf, _errors))
                until = DateTime.Now.AddSeconds(20)
                AddHandler Windows.Forms.Application.Idle, closer
                delete.PerformClick()
                Assert.AreEqual(0, IO.Directory.GetFiles(folder).Length, String.Join(vbLf, _errors))
                ' PYRO 10 has seven parameters that a backup holds (emi, trans, t90, start, end, unit, name).
                StringAssert.EndsWith("(7 deleted, 0 error)", report)
            Finally
                RemoveHandler Windows.Forms.Application.Idle, closer
                DALDATOR.MySettings.DllApiSettings.FolderPyr = before
                If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            End Try
        End Using
        IO.File.Delete("STANDARD.CFG")
    End Sub

    <Test, Timeout(60000)>
    Public Sub ToolBoxParameterizeElement_ListsTheValuesOfItsParameterAndWritesTheChosenOne()
        _devs.Discover()
        Dim dev As Device = _devs(0)
        Using form As New Windows.Forms.Form()
            Dim cb As New DALDATOR.Devices.Forms.ToolBox.ParameterizeElement()
            form.Controls.Add(cb)
            form.Show()
            cb.PresentedObject = dev
            ' The element lists the values of this parameter of the presented device.
            cb.PresentedParameter = "emi"
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until cb.Items.Count > 0 OrElse DateTime.Now > until
            Assert.IsTrue(cb.Items.Count > 1, cb.Text & vbLf & String.Join(vbLf, _errors))
            ' Picking "0.850" writes it to the device; a missing entry gives -1 and the wait below
            ' times out.
            cb.SelectedIndex = cb.Items.IndexOf("0.850")
            until = DateTime.Now.AddSeconds(10)
            Do
                Windows.Forms.Application.DoEvents()
            Loop Until dev.ReadParameterPropertyUnmasked("emi") = "0.850" OrElse DateTime.Now > until
            Assert.AreEqual("0.850", dev.ReadParameterPropertyUnmasked("emi"), cb.Text & vbLf & String.Join(vbLf, _errors))
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
        End Using
    End Sub

    <Test, Timeout(60000)>
    Public Sub DeviceParameterDisplay_KeepsShowingTheLiveValueOfItsParameter()
        _devs.Discover()
        Using form As New Windows.Forms.Form()
            Dim disp As New DALDATOR.Devices.Forms.DeviceParameterDisplay()
            form.Controls.Add(disp)
            form.Show()
            ' DAQ is set before binding, so the display reads the parameter continuously.
            disp.Settings.DAQ = True
            disp.PresentedObject = _devs(0)
            disp.PresentedParameter = "temp"
            ' The label that shows the value, found by its name among the display's own controls.
            Dim val As Windows.Forms.Control = disp.Controls("lbl_presentedparameter_val")
            ' The stand-in's temperature drifts, so a live display shows more than one value.
            Dim seen As New HashSet(Of Single)
            Dim v As Single
            Dim until As DateTime = DateTime.Now.AddSeconds(10)
            Do
                Windows.Forms.Application.DoEvents()
                ' The first word is the number before any unit; commas become dots and the float
                ' style with the invariant culture parses it.
                If Single.TryParse(val.Text.Split(" "c)(0).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then seen.Add(v)
            Loop Until seen.Count >= 2 OrElse DateTime.Now > until
            ' The loop stops at two values, so exactly two are expected.
            Assert.AreEqual(2, seen.Count, val.Text & vbLf & String.Join(vbLf, _errors))
            Assert.IsTrue(seen.All(Function(x) x > 700), String.Join(" ", seen))
        End Using
    End Sub

    <Test, Timeout(60000)>
    Public Sub DeviceParameterDisplayWithThresholdsDAQ_ShowsLiveValuesAndTurnsHotAboveItsThreshold()
        _devs.Discover()
        Using form As New Windows.Forms.Form()
            ' The first device's temperature header, turned below into the data the display is
            ' built from.
            Dim temp = _devs(0).SupportedParameterHeaders.First(Function(h) h.ShortName = "temp")
            ' Built from the parameter's data alone, with no collection or device bound as its
            ' presented object.
            Dim disp As New DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholdsDAQ(temp.ToParameterData)
            form.Controls.Add(disp)
            form.Show()
            ' Reading starts with the display's own first request; each completed read queues the next.
            Dim seen As New HashSet(Of Single)
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                If disp.ThresholdReadValue <> 0 Then seen.Add(disp.ThresholdReadValue)
            Loop Until (seen.Count >= 2 AndAlso disp.ThresholdColor <> Color.Empty) OrElse DateTime.Now > until
            Assert.GreaterOrEqual(seen.Count, 2, String.Join(vbLf, _errors))
            Assert.IsTrue(seen.All(Function(x) x > 700), String.Join(" ", seen))
            ' The stand-in reads 700..900: a hot threshold below that turns the display hot, one above cold.
            disp.ThresholdUserCldValue = 100
            ' With readings above 700, a hot threshold of 500 puts the display into its hot state.
            disp.ThresholdUserHotValue = 500
            Assert.IsTrue(disp.ThresholdUserHotState)
            ' Hot is raised to 1000 before cold to 950, so cold stays below hot after each
            ' assignment; readings up to 900 then sit below cold.
            disp.ThresholdUserHotValue = 1000
            disp.ThresholdUserCldValue = 950
            Assert.IsTrue(disp.ThresholdUserCldState)
        End Using
    End Sub

    <Test, Timeout(60000)>
    Public Sub ToolBoxParameterizing_GetsAPageWithTheParametersOfTheDeviceChosenInTheList()
        Dim done As New Threading.ManualResetEvent(False)
        AddHandler _devs.DiscoverCompleted, Sub(sender, e) done.Set()
        Using form As New Windows.Forms.Form()
            Dim list As New DALDATOR.Devices.Forms.ToolBox.DeviceListCombobox()
            ' Placed 30 pixels down, below the combo box at the top of the form.
            Dim tabs As New DALDATOR.Devices.Forms.ToolBox.Parameterizing() With {.Top = 30}
            form.Controls.AddRange({list, tabs})
            form.Show()
            list.PresentedObject = _devs
            ' Both tools present the same collection, so selecting in the list reaches the tab
            ' control.
            tabs.PresentedObject = _devs
            _devs.DiscoverAsync()
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do Until done.WaitOne(10) OrElse DateTime.Now > until
                Windows.Forms.Application.DoEvents()
            Loop
            Windows.Forms.Application.DoEvents()
            Dim dev As Device = OnComPorts(_devs.ToArray())(1)
            ' The device is read from the collection only after the discovery, then awaited in the
            ' list.
            Do Until list.Items.Contains(dev) OrElse DateTime.Now > until
                Windows.Forms.Application.DoEvents()
            Loop
            ' Choosing a device in the list selects it in the collection; the tab control gives it
            ' a page whose container holds one element per parameter of the device.
            list.SelectedItem = dev
            Dim shown As ParameterHeader() = {}
            Do
                Windows.Forms.Application.DoEvents()
                ' Reads the header each element presents, from the first page's container, once a
                ' page exists.
                If tabs.TabPages.Count > 0 Then shown = CType(tabs.TabPages(0), DALDATOR.Devices.Forms.DeviceParameterTabControl.TabPageEx).ParameterContainer.ControlsEx.OfType(Of DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)().Select(Function(c) CType(c.Presentation, DALDATOR.Devices.Forms.DeviceParameterPresentation).PresentedParameterHeader).ToArray()
            Loop Until shown.Length > 0 OrElse DateTime.Now > until
            ' Exactly one page: the one for the chosen device.
            Assert.AreEqual(1, tabs.TabPages.Count, String.Join(vbLf, _errors))
            Assert.AreSame(dev, CType(tabs.TabPages(0), DALDATOR.Devices.Forms.DeviceParameterTabControl.TabPageEx).SourceObject)
            ' One element per supported parameter of the device, in any order.
            CollectionAssert.AreEquivalent(dev.SupportedParameters, shown, String.Join(vbLf, _errors))
            Assert.AreEqual(0, _errors.Count, String.Join(vbLf, _errors))
        End Using
    End Sub

    <Test, Timeout(30000)>
    Public Sub SaveToFileAsync_IntoAFolderThatIsNotThere_ReportsTheErrorToTheCollection()
        ' The folder part of the path does not exist, so writing the file must fail.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_nofolder", "devicestests.cfg")
        Dim reported As Exception = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        ' Runs after OnError, which was hooked first in Open, so the error is already marked
        ' handled and collected.
        AddHandler _devs.Exception, Sub(s, e)
                                        reported = e.Exception
                                        done.Set()
                                    End Sub
        ' Returns at once; the failure arrives later through the Exception event.
        _devs.SaveToFileAsync(file)
        Assert.IsTrue(done.WaitOne(20000))
        Assert.IsInstanceOf(Of IO.DirectoryNotFoundException)(reported)
    End Sub

    <Test>
    Public Sub SetPresentedData_WithoutItems_GivesTheRangeOfItsBounds()
        Dim dev As New Device("COM8")
        Try
            ' Data for a parameter of a bare device, with Nothing as its first argument.
            Dim data As New ParameterData(Nothing, dev)
            ' No item list is given, so the range comes from the two bounds "0.100" and "1.000".
            data.SetPresentedData(Nothing, "emi", "Emissivity", "", "True", "True", "True", "False", "False", "0.100", "1.000", "0.950", "", Nothing, "0.950", "3", "1", "False", "FLT", "950", "100", "1000", "")
            ' The range text is the two bounds in parentheses with a leading space.
            Assert.AreEqual(" (0.100 .. 1.000)", data.RangeText)
            Assert.IsFalse(data.EditRequired)
        Finally
            dev.Dispose()
        End Try
    End Sub

    ''' <summary>A change of the tree's selection while the tree still hands its last one to the
    ''' collection (here made by a handler of the collection, twice) is left out: the collection
    ''' keeps the selection the tree handed on.</summary>
    <Test, Timeout(60000)>
    Public Sub DeviceListTreeView_SelectionsChangedWhileItHandsOnItsSelection_AreLeftOut()
        _devs.Discover()
        Using form As New Windows.Forms.Form()
            Dim tv As New DALDATOR.Devices.Forms.DeviceListTreeView()
            form.Controls.Add(tv)
            form.Show()
            tv.PresentedObject = _devs
            Dim nodes As DALDATOR.Devices.Forms.DeviceListTreeView.TreeNodeEx() = {}
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            Do
                Windows.Forms.Application.DoEvents()
                ' Only device nodes are kept; at least three are needed for the three selections
                ' below.
                nodes = ShownNodes(tv).Where(Function(n) TypeOf n.Object Is Device).ToArray()
            Loop Until nodes.Length >= 3 OrElse DateTime.Now > until
            Dim moved As Boolean = False
            AddHandler _devs.SelectedSourceObjectChanged, Sub(s, e)
                                                              ' The guard makes the handler act once, also when
                                                              ' the selections it makes raise the event again.
                                                              If moved Then Return
                                                              moved = True
                                                              ' Two more selections made while the tree is still
                                                              ' handing on the first one.
                                                              tv.SelectedNode = nodes(1)
                                                              tv.SelectedNode = nodes(2)
                                                          End Sub
            tv.SelectedNode = nodes(0)
            Assert.IsTrue(moved)
            ' The collection must keep the selection the tree handed on, the first device's node.
            Assert.AreSame(nodes(0).Object, _devs.SelectedSourceObject, String.Join(vbLf, _errors))
        End Using
    End Sub

    <Test, Timeout(60000)>
    Public Sub DeviceListTreeView_OfOneDevice_TakesTheEndOfAConfigurationLoad()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "devicestests_one.cfg")
        ' Saved without a discovery, so the file holds the fresh collection as it is.
        _devs.SaveToFile(file, FileSaveReason.SaveToFile)
        Dim dev As New Device("COM8")
        Try
            Using form As New Windows.Forms.Form()
                ' The tree view is built on one device instead of a collection.
                form.Controls.Add(New DALDATOR.Devices.Forms.DeviceListTreeView(dev))
                form.Show()
                ' The loaded collection is disposed at once; only the file's events matter here.
                DeviceCollection.LoadFromFile(file).Dispose()
                ' One pump lets events posted during the load reach the tree view.
                Windows.Forms.Application.DoEvents()
                ' Every presentation takes the shared file events, also those that earlier tests left:
                ' only an error of this list counts.
                Assert.IsEmpty(_errors.OfType(Of NullReferenceException)(), String.Join(vbLf, _errors))
            End Using
        Finally
            dev.Dispose()
            IO.File.Delete(file)
        End Try
    End Sub

End Class
