Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports Microsoft.Win32
Imports NUnit.Framework

''' <summary>
''' The USB device manager (018) on this machine: Mono's registry holds the USB keys a test writes,
''' devcon and DPInst are absent or their stand-ins (stubs/), the Windows folder is a temporary one
''' named by %windir%.
''' No test reaches DeviceManager.Reboot (only a "reboot required" answer leads there).
''' </summary>
<TestFixture>
Public Class DeviceManagerTests

    Private Const UsbKey As String = "SYSTEM\CurrentControlSet\Enum\USB\VID_0403&PID_6001"
    Private Const FtdiPortKey As String = "SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_0403+PID_6001+FT123456A"
    Private Const PortsClassKey As String = "SYSTEM\CurrentControlSet\Control\Class\{4D36E978-E325-11CE-BFC1-08002BE10318}"
    Private folder As String
    Private previousDir As String
    Private previousWindir As String
    Private window As DeviceManagerTabControl

    <OneTimeSetUp>
    Public Sub OneTimeSetUp()
        ' Mono's inotify file watchers (the manager watches its folders) can break the test
        ' agent when its domain unloads; Mono reads this before it makes its first watcher.
        Environment.SetEnvironmentVariable("MONO_MANAGED_WATCHER", "disabled")
    End Sub

    <SetUp>
    Public Sub SetUp()
        ' The current folder one level down: 018 names its tools CurDir & "\usb drivers\...", on
        ' Linux a file beside the current folder, so that file stays inside the test's folder too.
        folder = IO.Path.Combine(IO.Path.GetTempPath(), "devmgr-tests-" & Guid.NewGuid.ToString("N"), "run")
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "win\INF"))
        previousWindir = Environment.GetEnvironmentVariable("windir")
        Environment.SetEnvironmentVariable("windir", IO.Path.Combine(folder, "win"))
        previousDir = IO.Directory.GetCurrentDirectory()
        IO.Directory.SetCurrentDirectory(folder)
    End Sub

    ''' <summary>
    ''' The USB manager window's tab control builds the manager, once the test's files and keys
    ''' are in place; its folder and registry watchers are switched off, so the test drives every
    ''' refresh itself.
    ''' </summary>
    Private Function startManager() As DeviceManagerTabControl
        window = New DeviceManagerTabControl
        window.CreateControl()
        window.DeviceManager.Monitored = False
        Return window
    End Function

    <TearDown>
    Public Sub TearDown()
        If window IsNot Nothing Then window.Dispose()
        window = Nothing
        IO.Directory.SetCurrentDirectory(previousDir)
        Environment.SetEnvironmentVariable("windir", previousWindir)
        For Each key In {UsbKey, FtdiPortKey, PortsClassKey, "SOFTWARE\DALDATOR stand-in"}
            Registry.LocalMachine.DeleteSubKeyTree(key, False)
        Next
        IO.Directory.Delete(IO.Path.GetDirectoryName(folder), True)
    End Sub

    Private Function writeInf(ByVal path As String, ByVal provider As String, ByVal pid As String, Optional ByVal enumerator As String = "USB\") As String
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllLines(path, {
            "[Version]",
            "Class=Ports",
            "ClassGuid={4D36E978-E325-11CE-BFC1-08002BE10318}",
            "Provider=%" & provider & "%",
            "DriverVer=01/20/2017,2.12.26.0",
            "[Strings]",
            provider & "=""" & provider & """",
            "[FtdiHw]",
            "%VID_0403&PID_" & pid & ".DeviceDesc%=FtdiPort, " & enumerator & "VID_0403&PID_" & pid})
        Return path
    End Function

    Private Sub writeUsbKey(ByVal serialNo As String, ByVal deviceDesc As String)
        Using key = Registry.LocalMachine.CreateSubKey(UsbKey & "\" & serialNo)
            key.SetValue("DeviceDesc", deviceDesc)
        End Using
    End Sub

    ''' <summary>The FTDI setup package: bus and port .inf files named in its list.</summary>
    Private Sub writeFtdiPackage()
        Dim package = IO.Path.Combine(folder, "usb drivers", "FTDI")
        Dim bus = writeInf(IO.Path.Combine(package, "ftdibus.inf"), "FTDI", "6001")
        Dim port = writeInf(IO.Path.Combine(package, "ftdiport.inf"), "FTDI", "6001", "FTDIBUS\COMPORT&")
        IO.File.WriteAllLines(IO.Path.Combine(package, "driverPackage.txt"), {"x86=" & bus, "x86=" & port, "x64=" & bus, "x64=" & port})
    End Sub

    ''' <summary>An FTDI adapter plugged in: its USB key and the port key its bus enumerates.</summary>
    Private Sub plugInFtdiAdapter()
        writeUsbKey("FT123456", "USB Serial Converter")
        Using key = Registry.LocalMachine.CreateSubKey(FtdiPortKey & "\0000")
            key.SetValue("HardwareID", {"FTDIBUS\COMPORT&VID_0403&PID_6001"})
        End Using
    End Sub

    ''' <summary>
    ''' The devcon and DPInst stand-ins where the manager's wrappers look for them: the
    ''' backslash-named file they check exists, and the path Mono starts (backslashes turned to /).
    ''' </summary>
    Private Sub installStandIns(Optional ByVal manager As IDeviceManager = Nothing)
        If manager Is Nothing Then manager = window.DeviceManager
        For Each tool In {Tuple.Create("devcon.exe", CType(manager.Devcon, Process)), Tuple.Create("DPInst.exe", CType(manager.DPInst, Process))}
            Dim exe = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, tool.Item1)
            Dim path = tool.Item2.StartInfo.FileName
            IO.File.Copy(exe, path)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path.Replace("\", "/")))
            IO.File.Copy(exe, path.Replace("\", "/"))
        Next
    End Sub

    <Test>
    Public Sub RegistryReads_FromTwoThreadsAtOnce_GetTheValueThatIsThere()
        ' as the wizard's refresh thread and its window read the same device keys at the same moment
        writeUsbKey("FT123456", "USB Serial Converter")
        Dim misses As Integer
        Dim read As Threading.ThreadStart = Sub()
                                                For i = 1 To 5000
                                                    If RegistryEx.GetValue("HKEY_LOCAL_MACHINE\" & UsbKey & "\FT123456", "DeviceDesc") <> "USB Serial Converter" Then Threading.Interlocked.Increment(misses)
                                                Next
                                            End Sub
        Dim other As New Threading.Thread(read)
        other.Start() : read() : other.Join()
        Assert.AreEqual(0, misses)
    End Sub

    <Test>
    Public Sub SetupDriverPackages_AreListedFromTheDriverPackageListsOfTheUsbDriversFolder()
        Dim inf = writeInf(IO.Path.Combine(folder, "usb drivers", "FTDI", "ftdiport.inf"), "FTDI", "6001")
        IO.File.WriteAllLines(IO.Path.Combine(folder, "usb drivers", "FTDI", "driverPackage.txt"), {"// FTDI serial converter", "x86=" & inf, "x64=" & inf})

        startManager().DeviceManager.DriverPackages__setup.Refresh()

        Assert.AreEqual(1, window.DeviceManager.DriverPackages__setup.Count)
        Dim package = CType(window.DeviceManager.DriverPackages__setup, IList(Of IDriverPackage))(0)
        Assert.IsInstanceOf(Of FtdiDriverPackage)(package)
        Assert.AreEqual("FTDI", package.Provider)
        Assert.AreEqual(New Version(2, 12, 26, 0), package.DriverVersion)
        Assert.IsTrue(package.PIDsupported("6001"))
        Assert.IsFalse(package.PIDsupported("2303"))
    End Sub

    <Test>
    Public Sub SetupDriverPackage_WhoseInfWritesItsVersionKeyInLowerCase_IsReadWithItsVersion()
        Dim inf = writeInf(IO.Path.Combine(folder, "usb drivers", "FTDI", "ftdiport.inf"), "FTDI", "6001")
        IO.File.WriteAllText(inf, IO.File.ReadAllText(inf).Replace("DriverVer=", "driverver="))
        IO.File.WriteAllLines(IO.Path.Combine(folder, "usb drivers", "FTDI", "driverPackage.txt"), {"x86=" & inf, "x64=" & inf})

        startManager().DeviceManager.DriverPackages__setup.Refresh()

        Assert.AreEqual(1, window.DeviceManager.DriverPackages__setup.Count)
        Dim package = CType(window.DeviceManager.DriverPackages__setup, IList(Of IDriverPackage))(0)
        Assert.AreEqual(New Version(2, 12, 26, 0), package.DriverVersion)
        Assert.AreEqual(New Date(2017, 1, 20), package.DriverDate)
    End Sub

    <Test>
    Public Sub SetupDriverPackageCache_EqualsItsPackage_WhenThePackagesInfFilesHaveDifferentVersions()
        ' The FTDI bus and port drivers of one package carry versions of their own.
        writeFtdiPackage()
        Dim port = IO.Path.Combine(folder, "usb drivers", "FTDI", "ftdiport.inf")
        IO.File.WriteAllText(port, IO.File.ReadAllText(port).Replace("2.12.26.0", "2.12.28.0"))
        startManager().DeviceManager.DriverPackages__setup.Refresh()
        Dim package = CType(window.DeviceManager.DriverPackages__setup, IList(Of IDriverPackage))(0)

        Assert.IsTrue(New DriverPackageCache(package).EqualsT(package))
    End Sub

    <Test>
    Public Sub SetupPackageScan_EndsTheProgressItBegins()
        ' The scanning panel shows from the progress's begin to its completion.
        Dim inf = writeInf(IO.Path.Combine(folder, "usb drivers", "FTDI", "ftdiport.inf"), "FTDI", "6001")
        IO.File.WriteAllLines(IO.Path.Combine(folder, "usb drivers", "FTDI", "driverPackage.txt"), {"x86=" & inf, "x64=" & inf})
        Dim progress = startManager().DeviceManager.DriverPackages__setup.Progress
        Dim begun, completed As Integer
        AddHandler progress._ProgressBegin, Sub() begun += 1
        AddHandler progress._ProgressCompleted, Sub() completed += 1

        window.DeviceManager.DriverPackages__setup.ForceItemsRefreshByNextDeviceManagerRefresh()
        window.DeviceManager.DriverPackages__setup.Refresh()

        Assert.AreEqual(1, begun)
        Assert.AreEqual(1, completed)
    End Sub

    <Test>
    Public Sub ProblemNotices_AreRankedErrorsWarningsInfos_WithTheirSolutions()
        ' The FTDI package needs two .inf files (bus and port); its list names only one.
        Dim inf = writeInf(IO.Path.Combine(folder, "usb drivers", "FTDI", "ftdiport.inf"), "FTDI", "6001")
        IO.File.WriteAllLines(IO.Path.Combine(folder, "usb drivers", "FTDI", "driverPackage.txt"), {"x86=" & inf})
        startManager().DeviceManager.DriverPackages__setup.Refresh()

        Assert.IsTrue(CType(window.DeviceManager, IT).RefreshNotifies())

        Dim notifies = window.DeviceManager.Notifies.Copy
        Assert.AreEqual({"DriverPackageMissingInfFilePart", "AdminRightsRequired", "DriverPackages_ReadyToInstall"}, notifies.Select(Function(n) n.GetType.Name).ToArray)
        Assert.AreEqual({DALDATOR.Core.Enums.TNotifyType.Error, DALDATOR.Core.Enums.TNotifyType.Warning, DALDATOR.Core.Enums.TNotifyType.Info}, notifies.Select(Function(n) n.Type).ToArray)
        Assert.IsFalse(notifies.Item(0).CanFindSolution)
        Assert.IsTrue(notifies.Item(2).CanFindSolution)
    End Sub

    <Test>
    Public Sub FtdiAdapter_IsReadFromItsRegistryKeyAsTheUsbListCreatesIt()
        writeUsbKey("FT123456", "USB Serial Converter")

        Using usb As New FtdiUsb(startManager().DeviceManager, "FTDI", "HKEY_LOCAL_MACHINE\" & UsbKey & "\FT123456")
            Assert.AreEqual("0403", usb.VID)
            Assert.AreEqual("6001", usb.PID)
            Assert.AreEqual("FT123456", usb.SNo)
            Assert.IsTrue(usb.Exists)
            Assert.AreEqual("USB Serial Converter", CType(usb, USB).Registries.RegUSB.DeviceDesc)
            Assert.IsFalse(usb.Installed)
        End Using
    End Sub

    <Test>
    Public Sub VendorTestProgram_IsReportedMissing()
        writeUsbKey("FT123456", "USB Serial Converter")

        Using usb As New FtdiUsb(startManager().DeviceManager, "FTDI", "HKEY_LOCAL_MACHINE\" & UsbKey & "\FT123456")
            Dim program As IUsbTestProgram = usb.TestProgram
            Assert.IsInstanceOf(Of SerialPortTest)(program)
            Assert.AreEqual("HTerm", program.AppName)
            Assert.Catch(Of Exception)(Sub() program.ShowDialog())
            Assert.IsFalse(program.AppShown)
        End Using
    End Sub

    <Test>
    Public Sub LanguageMenu_ListsTheLanguagesFolder_AndChecksTheChosenLanguage()
        Dim languages = IO.Path.Combine(folder, "Languages")
        IO.Directory.CreateDirectory(languages)
        IO.File.WriteAllLines(IO.Path.Combine(languages, "Language_DE.txt"), {"LanguageName" & vbTab & "Deutsch", "LanguageCulture" & vbTab & "de-DE"})
        IO.File.WriteAllLines(IO.Path.Combine(languages, "Language_EN.txt"), {"LanguageName" & vbTab & "English", "LanguageCulture" & vbTab & "en-US"})
        Dim languageManager As New LanguageManager(languages)

        Using menu As New ToolMenuItemDeviceManager__lng(startManager().DeviceManager, languageManager)
            Dim items = menu.DropDownItems.OfType(Of ToolStripMenuItem).ToList
            Assert.AreEqual({"Deutsch", "English"}, items.Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray)
            items.First(Function(i) i.Text = "English").PerformClick()
            Assert.AreEqual("English", languageManager.SelectedLanguage.Name)
            Assert.AreEqual({"English"}, items.Where(Function(i) i.Checked).Select(Function(i) i.Text).ToArray)
        End Using
    End Sub

    <Test>
    Public Sub UsbList_StaysEmptyWithoutDevcon_EvenWithAdaptersInTheRegistry()
        writeUsbKey("FT123456", "USB Serial Converter")

        startManager().DeviceManager.USBs.Refresh()

        Assert.IsFalse(window.DeviceManager.Devcon.CanLaunch)
        Assert.AreEqual(0, window.DeviceManager.USBs.Count)
    End Sub

    <Test>
    Public Sub InstalledDriverPackages_NeedDPInst()
        writeInf(IO.Path.Combine(folder, "win\INF", "oem1.inf"), "FTDI", "6001")

        startManager().DeviceManager.DriverPackages__installed.Refresh()

        Assert.IsFalse(window.DeviceManager.DPInst.CanLaunch)
        Assert.AreEqual(0, window.DeviceManager.DriverPackages__installed.Count)
    End Sub

    <Test>
    Public Sub UsbList_ShowsTheAdaptersFromTheRegistry_WithTheirDriverState()
        writeFtdiPackage()
        plugInFtdiAdapter()
        Dim manager = startManager().DeviceManager
        installStandIns()
        manager.DriverPackages__setup.Refresh()

        manager.USBs.Refresh()

        Assert.AreEqual(1, manager.USBs.Count)
        Dim usb = CType(manager.USBs, IList(Of IUSB))(0)
        StringAssert.AreEqualIgnoringCase("FT123456", usb.SNo) ' Mono's registry lists key names in lower case
        Assert.IsTrue(usb.Presented)
        Assert.IsFalse(usb.Installed)

        Assert.IsTrue(usb.DevconUpdateByBestDriverPackage.IsSuccess)
        usb.Refresh()
        Assert.IsTrue(usb.Installed)
        Assert.IsTrue(usb.Activated)

        usb.DevconDisable()
        usb.Refresh()
        Assert.IsFalse(usb.Activated)
    End Sub

    <Test>
    Public Sub InstalledDriverPackages_AreListedOnceDPInstInstalledASetupPackage()
        writeFtdiPackage()
        Dim manager = startManager().DeviceManager
        installStandIns()
        manager.DriverPackages__setup.Refresh()
        Dim setup = CType(manager.DriverPackages__setup, IList(Of IDriverPackage))(0)

        Assert.IsTrue(setup.DPInstInstallDriverPackage.IsSuccess)
        manager.DriverPackages__installed.Refresh()

        Assert.AreEqual(1, manager.DriverPackages__installed.Count)
        Dim installed = CType(manager.DriverPackages__installed, IList(Of IDriverPackage))(0)
        Assert.AreEqual("FTDI", installed.Provider)
        Assert.AreEqual(2, installed.DriverFiles.Count)
        Assert.IsTrue(setup.Installed)
    End Sub

    ''' <summary>
    ''' An adapter plugged in after its package was installed: listed without its driver, so
    ''' without an installed package of its own, and its info screen built (its labels read the
    ''' adapter's notifies by owner).
    ''' </summary>
    <Test>
    Public Sub UsbAdapterWithoutItsDriver_HasNoInstalledDriverPackage_AndShowsItsInfoScreen()
        writeFtdiPackage()
        Dim manager = startManager().DeviceManager
        installStandIns()
        manager.DriverPackages__setup.Refresh()
        Assert.IsTrue(CType(manager.DriverPackages__setup, IList(Of IDriverPackage))(0).DPInstInstallDriverPackage.IsSuccess)
        manager.DriverPackages__installed.Refresh()
        plugInFtdiAdapter()

        manager.USBs.Refresh()

        Dim usb = CType(manager.USBs, IList(Of IUSB))(0)
        Assert.AreEqual(1, manager.DriverPackages__installed.Count)
        Assert.IsFalse(usb.Installed)
        Assert.IsNull(usb.InstalledDriverPackage)
        Assert.IsInstanceOf(Of FtdiInfoScreen)(usb.InfoScreen)
    End Sub

    ''' <summary>
    ''' devcon's update line, as the wrapper reads it from each kind of adapter (usb(command, inf,
    ''' hwid)): the .inf, then the hardware id, for FTDI, Prolific and TIS alike.
    ''' </summary>
    <Test>
    Public Sub DevconUpdateArgument_NamesTheInfThenTheHardwareId_ForEveryAdapterKind()
        For Each usb As IUSB In {New FtdiUsb(), New ProlificUsb(), New TisUsb()}
            Assert.AreEqual("Update ""C:\d\port.inf"" ""USB\VID_067B&PID_2303""", usb(DALDATOR.Core.Enums.ExeDevconCommand.Update, "C:\d\port.inf", "USB\VID_067B&PID_2303"), usb.GetType.Name)
        Next
    End Sub

    <Test>
    Public Sub DevconStatus_IsReadFromDevconsOutput()
        Dim running As New ExeDevconStatusCommand("USB\VID_0403&PID_6001\FT123456" & vbCrLf & "    Driver is running.")
        Assert.IsTrue(running.Presented)
        Assert.IsTrue(running.Enabled)

        Dim disabled As New ExeDevconStatusCommand("USB\VID_0403&PID_6001\FT123456" & vbCrLf & "    Device is disabled." & vbCrLf & "    The device has the following problem: 22")
        Assert.IsTrue(disabled.Presented)
        Assert.IsFalse(disabled.Enabled)
        Assert.AreEqual(22, disabled.ErrorCode)

        Dim absent As New ExeDevconStatusCommand("No matching devices found.")
        Assert.IsFalse(absent.Presented)
    End Sub

    ''' <summary>
    ''' DrvInstaller's wizard, started as DrvInstaller's main form starts it (OpMode drvInstaller on
    ''' the USB manager's tab control): it asks past the admin check, rescans (devcon stand-in), asks
    ''' to connect the adapters, finds none and offers to retry; Close asks the program to exit. The
    ''' test answers the control's own message panel with its buttons. (The wizard's AsyncProgress
    ''' aborts its own pool thread when its window disposes it, which Mono's NUnit agent does not
    ''' survive at unload now and then: build-and-test.sh runs this assembly in-process. With an
    ''' adapter plugged in, devcon's installs rewrite Mono's registry files from another process while
    ''' the control's trees read them: not steady here; the USB list test covers the install.)
    ''' </summary>
    <Test>
    Public Sub DrvInstallerWizard_RescansAndOffersToRetry_WhenNoAdapterIsConnected()
        IO.Directory.CreateDirectory(folder & "\usb drivers") ' the wizard checks CurDir & "\usb drivers"
        startManager()
        installStandIns()
        Dim box = allControls(window).First(Function(c) c.GetType.Name = "DeviceManagerNotifyWindow__MessageBox")
        Dim exitRequired As Boolean
        AddHandler window.DeviceManager._ExitRequired, Sub() exitRequired = True

        window.DeviceManager.OpMode = DALDATOR.Core.Enums.DeviceManagerOpMode.drvInstaller

        Dim messages As New List(Of String)
        Dim deadline = Date.Now.AddSeconds(60)
        Do Until exitRequired OrElse Date.Now > deadline
            Application.DoEvents()
            If box.Visible Then
                Dim shown = box.Controls.Cast(Of Control).Where(Function(c) c.Visible).ToList
                messages.Add(String.Concat(shown.Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is RichTextBox).Select(Function(c) c.Text)))
                ' Continue, Install, then Close; a button that is not there is answered No.
                Dim answer = shown.FirstOrDefault(Function(c) c.Name = If(messages.Count < 3, "_button_yes", "_button_no"))
                If answer Is Nothing Then answer = shown.OfType(Of Button).Last
                CType(answer, Button).PerformClick()
                Do While box.Visible AndAlso Date.Now < deadline
                    Application.DoEvents()
                Loop
            End If
            Threading.Thread.Sleep(10)
        Loop

        Assert.IsTrue(exitRequired, "the wizard ends the program; messages: " & String.Join(vbLf, messages))
        Assert.AreEqual(3, messages.Count, String.Join(vbLf, messages))
        Assert.AreEqual("Administrative rights required", messages(0))
        StringAssert.StartsWith("Before proceeding with the installation", messages(1))
        StringAssert.StartsWith("The installer has not found any connected USB device", messages(2))
        StringAssert.EndsWith("Retry?", messages(2))
    End Sub

    ''' <summary>
    ''' An OK-only message after a Yes/No one (the wizard's final report): its OK button stands where
    ''' Yes stood, below the text, and is the control a click there reaches.
    ''' </summary>
    <Test>
    Public Sub OkOnlyMessage_ShowsItsOkButtonWhereYesSits()
        startManager()
        Dim box = allControls(window).First(Function(c) c.GetType.Name = "DeviceManagerNotifyWindow__MessageBox")

        Dim yes = answerMessage(box, MessageBoxButtons.YesNo, "_button_yes")
        Dim ok = answerMessage(box, MessageBoxButtons.OK, "_button_ok")

        Assert.AreEqual(yes, ok)
    End Sub

    <Test>
    Public Sub UsbAdapterListingItsHardwareIdsAsWindows_IsInstalledByItsPackage()
        writeFtdiPackage()
        plugInFtdiAdapter()
        Using key = Registry.LocalMachine.OpenSubKey(UsbKey & "\FT123456", True)
            key.SetValue("HardwareID", {"USB\VID_0403&PID_6001&REV_0600", "USB\VID_0403&PID_6001"})
        End Using
        Dim manager = startManager().DeviceManager
        installStandIns()
        manager.DriverPackages__setup.Refresh()
        manager.USBs.Refresh()
        Dim usb = CType(manager.USBs, IList(Of IUSB))(0)

        Assert.IsTrue(usb.DevconUpdateByBestDriverPackage.IsSuccess)
        usb.Refresh()
        Assert.IsTrue(usb.Installed)
    End Sub

    ''' <summary>
    ''' Two workers ask at the same time: the panel shows one message after the other and both
    ''' callers get their answer.
    ''' </summary>
    <Test>
    Public Sub TwoMessagesAskedAtOnce_AreBothShownAndAnswered()
        startManager()
        Dim box = allControls(window).First(Function(c) c.GetType.Name = "DeviceManagerNotifyWindow__MessageBox")
        Dim answers(1) As DialogResult
        Dim askers = {0, 1}.Select(Function(i) New Threading.Thread(Sub() answers(i) = window.DeviceManager.ShowMessage("Message " & i, MsgBoxStyle.Information)) With {.IsBackground = True}).ToList
        askers.ForEach(Sub(t) t.Start())

        Dim shown As New List(Of String)
        pumpUntil(Function()
                      If box.Visible Then
                          shown.Add(box.Controls("_label").Text)
                          CType(box.Controls("_button_ok"), Button).PerformClick()
                          pumpUntil(Function() Not box.Visible, 10)
                      End If
                      Return askers.All(Function(t) Not t.IsAlive)
                  End Function, 30)

        Assert.AreEqual({"Message 0", "Message 1"}, shown.OrderBy(Function(m) m).ToArray)
        Assert.AreEqual({DialogResult.OK, DialogResult.OK}, answers)
    End Sub

    ''' <summary>
    ''' The USB manager in its normal mode, as a caller shows it: once it has listed what it
    ''' finds, its Manager menu holds Advanced and Close enabled, and Close closes the window; its
    ''' command ends cleanly, so a manager opened afterwards offers its commands again.
    ''' </summary>
    <Test>
    Public Sub ManagerDialog_ClosesThroughItsManagerMenu()
        For Each opening In {"first", "second"}
            Using dialog As New DeviceManagerDialog
                If opening = "first" Then installStandIns(dialog.DeviceManager)
                dialog.Show()
                Assert.IsTrue(pumpUntil(Function() Not dialog.DeviceManager.IsBusy, 30), "the manager's first refresh ends")
                Dim manager = CType(allControls(dialog).OfType(Of MenuStrip).First.Items(0), ToolStripDropDownItem)
                manager.ShowDropDown()
                Dim item = Function(name As String) manager.DropDownItems.OfType(Of ToolStripItem).First(Function(i) i.GetType.Name = name)
                Dim close = item("ToolMenuItemDeviceManager__Exit")

                Assert.IsTrue(item("ToolMenuItemDeviceManager__Advanced").Enabled, opening)
                Assert.IsTrue(close.Enabled, opening)
                close.PerformClick()
                Assert.IsTrue(pumpUntil(Function() dialog.IsDisposed, 30), opening)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Packages listed by one refresh thread, the next refresh on another (as the manager's pool
    ''' threads take turns): that refresh closes the packages' context menus and ends.
    ''' </summary>
    <Test>
    Public Sub RefreshAfterPackagesWereListedOnAnotherThread_Ends()
        writeFtdiPackage()
        Dim manager = startManager().DeviceManager
        installStandIns()
        Dim lister As New Threading.Thread(Sub() manager.DriverPackages__setup.Refresh()) With {.IsBackground = True}
        lister.Start()
        Assert.IsTrue(pumpUntil(Function() Not lister.IsAlive, 30))

        Dim refresher As New Threading.Thread(Sub() manager.Refresh()) With {.IsBackground = True}
        refresher.Start()

        Assert.IsTrue(pumpUntil(Function() Not refresher.IsAlive, 30))
        Assert.AreEqual(1, manager.DriverPackages__setup.Count)
    End Sub

    ''' <summary>
    ''' An installed package removed through its context menu (answered Yes): DPInst uninstalls its
    ''' .inf files from the INF folder and the list loses it; the command's refresh runs with
    ''' refreshes blocked, so none starts beside it.
    ''' </summary>
    <Test>
    Public Sub InstalledPackage_IsRemovedThroughItsContextMenu()
        writeFtdiPackage()
        Dim manager = startManager().DeviceManager
        installStandIns()
        manager.DriverPackages__setup.Refresh()
        Assert.IsTrue(CType(manager.DriverPackages__setup, IList(Of IDriverPackage))(0).DPInstInstallDriverPackage.IsSuccess)
        manager.DriverPackages__installed.Refresh()
        Dim infFolder = IO.Path.Combine(folder, "win\INF")
        Assert.AreEqual(2, IO.Directory.GetFiles(infFolder, "oem*.inf").Length)
        Dim blockedWhileRefreshed As New List(Of Boolean)
        AddHandler manager._Refreshed, Sub() blockedWhileRefreshed.Add(manager.RefreshBlocked)
        Dim menu = CType(CType(manager.DriverPackages__installed, IList(Of IDriverPackage))(0), IT).ContextMenu
        menu.Show(window, Point.Empty)
        Dim remove = menu.Items.OfType(Of ToolStripItem).First(Function(i) i.GetType.Name = "ToolMenuItemDeviceManager__DriverPackage__installed__Remove")
        remove.PerformClick()
        menu.Close()
        Dim box = allControls(window).First(Function(c) c.GetType.Name = "DeviceManagerNotifyWindow__MessageBox")
        Assert.IsTrue(pumpUntil(Function() box.Visible, 30))
        CType(box.Controls("_button_yes"), Button).PerformClick()

        Assert.IsTrue(pumpUntil(Function() blockedWhileRefreshed.Count > 0 AndAlso Not manager.IsBusy, 30))
        Assert.AreEqual(0, IO.Directory.GetFiles(infFolder, "oem*.inf").Length)
        Assert.AreEqual(0, manager.DriverPackages__installed.Count)
        Assert.IsTrue(blockedWhileRefreshed.All(Function(b) b))
    End Sub

    ''' <summary>
    ''' The USB list shows an adapter found while refreshes are blocked (a command runs) only once
    ''' the block ends: it reads the items after the refresh that rebuilds them.
    ''' </summary>
    <Test>
    Public Sub UsbList_ShowsARefreshsAdapters_OnceTheManagerIsNoLongerBusy()
        writeFtdiPackage()
        plugInFtdiAdapter()
        Dim manager = startManager().DeviceManager
        installStandIns()
        Dim tree = allControls(window).First(Function(c) c.GetType.Name = "DeviceManagerSplittedWindow__USBs").Controls.Cast(Of Control).SelectMany(Function(c) allControls(c)).OfType(Of TreeView).First
        manager.RefreshBlocked = True

        manager.Refresh()
        pumpUntil(Function() tree.Nodes.Count > 0, 2)
        Assert.AreEqual(0, tree.Nodes.Count)
        manager.RefreshBlocked = False

        Assert.IsTrue(pumpUntil(Function() tree.Nodes.Count = 1, 10))
    End Sub

    ''' <summary>
    ''' The manager's troubleshooting run holds the runs of its lists: it stays busy while theirs
    ''' end, and is idle once its own has ended.
    ''' </summary>
    <Test>
    Public Sub FindSolution_KeepsTheManagerBusyUntilItsOwnRunEnds()
        ' A manager on a plain control: no window of the tab control asks before the run.
        Using host As New Control
            host.CreateControl()
            Dim manager As New DeviceManager(host) With {.Monitored = False}
            Try
                installStandIns(manager)
                Dim busyAtEachEnd As New List(Of Boolean)
                AddHandler manager._FindSolutionEnd, Sub() busyAtEachEnd.Add(manager.IsBusyFindSolution)

                manager.FindSolution()

                Assert.Greater(busyAtEachEnd.Count, 1)
                CollectionAssert.DoesNotContain(busyAtEachEnd.Take(busyAtEachEnd.Count - 1).ToList, False, "a list's run ended the manager's")
                Assert.IsFalse(manager.IsBusyFindSolution)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

    <Test>
    Public Sub PartNotInstalledWarning_ShowsItsHeadlineThenTheHint()
        Dim notify As New DALDATOR.Core.Common.DeviceManager.Notify.USB.USB.UsbPartNotInstalled.Warning()

        StringAssert.StartsWith("USB device part not installed: ", notify.Message)
        StringAssert.EndsWith(vbNewLine & vbNewLine & "Start troubleshooting to uninstall this USB device", notify.Message)
    End Sub

    <Test>
    Public Sub DPInstExitCodeWithItsRestartFlag_AsksForAReboot()
        ' DPInst's exit code: bit 30 asks for a restart, the low byte counts the installed packages.
        Dim response As New ExeDPInstResponse("/PATH ""usb drivers\FTDI"" /SW", &H40000001)

        Assert.IsTrue(response.IsRebootRequired)
        Assert.IsFalse(response.IsSuccess)
        Assert.AreEqual(1, response.InstalledDriverCount_AndCopiedToDIFxDriverStore)
    End Sub

    ''' <summary>
    ''' Shows a message from a worker thread and answers it with the named button once the panel
    ''' shows it, after checking that a click on the button reaches it; returns the button's place.
    ''' </summary>
    Private Function answerMessage(ByVal box As Control, ByVal buttons As MessageBoxButtons, ByVal buttonName As String) As Rectangle
        Dim asker As New Threading.Thread(Sub() window.DeviceManager.ShowMessage("Done", MsgBoxStyle.Information, buttons, MessageBoxDefaultButton.Button1)) With {.IsBackground = True}
        asker.Start()
        Assert.IsTrue(pumpUntil(Function() box.Visible, 30))
        Dim button = box.Controls(buttonName)
        Dim place = button.Bounds
        Assert.AreSame(button, box.GetChildAtPoint(New Point(place.X + place.Width \ 2, place.Y + place.Height \ 2), GetChildAtPointSkip.Invisible), buttonName)
        CType(button, Button).PerformClick()
        Assert.IsTrue(pumpUntil(Function() Not asker.IsAlive AndAlso Not box.Visible, 30))
        Return place
    End Function

    Private Function pumpUntil(ByVal done As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return done()
    End Function

    Private Function allControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return {parent}.Concat(parent.Controls.Cast(Of Control).SelectMany(Function(c) allControls(c)))
    End Function

    ''' <summary>devcon's wrapper with its message boxes recorded instead of shown.</summary>
    Private Class RecordingDevconWrapper : Inherits ExeDevconWrapper
        Public ReadOnly Shown As New List(Of MsgBoxStyle)
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Protected Overrides Function ShowMessage(sender As IT, message As String, style As MsgBoxStyle) As DialogResult
            Shown.Add(style)
            Return DialogResult.OK
        End Function
    End Class

    <Test>
    Public Sub DevconFailure_ShowsNoErrorBox_WhenTheCallerSuppressesIt()
        Using devcon As New RecordingDevconWrapper
            ' devcon's exit code 2: the command failed
            Dim failed As New ExeResponse("rescan", Nothing, Nothing, 2, DALDATOR.Core.Enums.ExeWrapperType.Devcon)

            Assert.IsFalse(devcon.TryShowMessage(failed, True))
            CollectionAssert.IsEmpty(devcon.Shown)
        End Using
    End Sub

    ''' <summary>
    ''' A tool that writes more than a pipe holds (seq as the wrapper's tool) ends within the
    ''' wrapper's time limit, and its whole output comes back.
    ''' </summary>
    <Test>
    Public Sub ToolWritingMoreThanAPipeHolds_EndsAndHandsOnAllItsOutput()
        Using devcon As New ExeDevconWrapper(Nothing)
            devcon.StartInfo.FileName = "/usr/bin/seq"

            Dim response = CType(devcon, IExeWrapper).RunCommand("100000", 10000)

            Assert.IsTrue(response.IsSuccess, response.ToString)
            StringAssert.EndsWith(vbLf & "100000" & vbLf, response.StandardOutputReadToEnd)
        End Using
    End Sub

    ''' <summary>A manager whose troubleshooting run is going on while Searching is set: it answers unforced messages itself.</summary>
    Private Class SearchingDeviceManager : Inherits DeviceManager
        Public Searching As Boolean
        Public Sub New(ByVal host As Control)
            MyBase.New(host)
        End Sub
        Public Overrides ReadOnly Property IsBusyFindSolution As Boolean
            Get
                Return Searching
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A message asked from a foreground thread (as the window's own thread asks) returns the answer
    ''' given, and a forced one reaches the answer during a troubleshooting run too.
    ''' </summary>
    <Test>
    Public Sub MessagesAskedFromAForegroundThread_ReturnTheAnswerGiven()
        Using host As New Control
            host.CreateControl()
            Dim manager As New SearchingDeviceManager(host) With {.Monitored = False}
            Try
                AddHandler manager._ShowMessageRequired, Sub(s, e) e.DialogResult = DialogResult.No
                Dim answers As New List(Of DialogResult)
                Dim asker As New Threading.Thread(Sub()
                                                      answers.Add(manager.ShowMessage("Continue?", MsgBoxStyle.Question))
                                                      manager.Searching = True
                                                      answers.Add(manager.ForceShowMessage("Reboot PC now?", MsgBoxStyle.Question))
                                                  End Sub)
                asker.Start()

                Assert.IsTrue(asker.Join(30000))
                Assert.AreEqual({DialogResult.No, DialogResult.No}, answers)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

End Class
