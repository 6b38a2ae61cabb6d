' Models one USB device, identified by vendor id, product id and serial number, and uses the
' manager's devcon wrapper to disable, enable, restart, remove and update its driver. The
' constructors parse or take the ids and build the registry view and the registered-driver record
' once. Refresh then re-runs devcon status queries for the whole device and for each entry of
' PartArray. Activated, Presented and DevconErrorCode read those cached results, so they reflect
' the last Refresh. Multi-part operations run one devcon command per part and fold the responses
' into a single ExeResponse through DeviceManger.getResponseFromResponses. Template instances
' carry only a provider and ids, and they build wildcard devcon arguments instead of an exact
' instance path.
Imports System.Windows.Forms
Imports DALDATOR.Core.Common.DeviceManager.Notify.USB.USB
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports System.Threading
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Common.DeviceManager.Functions
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Common.DeviceManager

Namespace Classes
    <DebuggerDisplay("{ToString}")>
    Partial Public Class USB
        Inherits T
        Implements DALDATOR.Core.INTERFACEs.IUSB

        Private _hwPovider As String
        Private _vID As String
        Private _pID As String
        Private _sNo As String
        ''' <summary>
        ''' Set to True only by the three-argument constructor, after createInstance has run; it
        ''' switches ToString and Argument to their template forms.
        ''' </summary>
        Private _isTemplate As Boolean
        Private _registries As UsbRegistries
        ''' <summary>
        ''' Single registered-driver record built in createInstance from the registry driver info;
        ''' InstalledDriverRegistryArray wraps it in a one-element array.
        ''' </summary>
        Private _driverRegistryArray As DriverRegistry
        ''' <summary>
        ''' Handed to DeviceManger.TryCreateInfDriverInfo on each read of InstalledDriverFileArray,
        ''' and disposed in Dispose when set.
        ''' </summary>
        Private _driverFile As DriverFile
        Private _supportedDriverPackages As List(Of IDriverPackage)
        Private _bestSupportedDriverPackage As IDriverPackage
        Private _installedDriverPackage As IDriverPackage
        Private _testProgram As IUsbTestProgram
        ''' <summary>
        ''' Whole-device status from the last Refresh; it is Nothing until Refresh first runs, so
        ''' Presented and DevconErrorCode need a prior Refresh.
        ''' </summary>
        Private _devconStatusCommand As ExeDevconStatusCommand
        ''' <summary>
        ''' One status per entry of PartArray, in the same order; Activated pairs them by index and
        ''' treats any count mismatch as not activated.
        ''' </summary>
        Private _devconStatusCommand_parts As New List(Of ExeDevconStatusCommand)

        ''' <summary>
        ''' Base returns Nothing, so TestProgram stays Nothing and TestProgramShown is False unless
        ''' a subclass overrides this. It is called from createInstance during construction, before
        ''' a subclass constructor body runs, so an override must not rely on fields that such a
        ''' body sets.
        ''' </summary>
        Public Overridable Function createTestProgram() As IUsbTestProgram
            Return Nothing
        End Function

        Public ReadOnly Overridable Property TestProgram As IUsbTestProgram Implements IUSB.TestProgram
            Get
                Return _testProgram
            End Get
        End Property

        Public ReadOnly Overridable Property TestProgramShown As Boolean Implements IUSB.TestProgramShown
            Get
                ' With no test program there is nothing that can be shown, so False is returned
                ' without asking for AppShown.
                If TestProgram Is Nothing Then Return False
                Return TestProgram.AppShown
            End Get
        End Property

        ''' <summary>
        ''' Builds the set of notifications this device can raise: a fixed list of USB-specific
        ''' error and warning notices, followed by copies of the manager's USB list.
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
            Dim list = New List(Of IUserNotify)

            list.Add(New UsbNotFoundOnSystem())
            list.Add(New UsbPartsNotInstalled.Error())
            list.Add(New UsbPartsNotInstalled.Warning())
            list.Add(New UsbPartNotInstalled.Error())
            list.Add(New UsbPartNotInstalled.Warning())
            list.Add(New DevconErrorCode())
            list.Add(New UsbDeactivated.Error())

            list.Add(New UsbUsingDifferentInfDrivers.Error())
            list.Add(New UsbUsingDifferentInfDrivers.Warning())
            list.Add(New UsbDriverRegAndOemFileXHasDiffContent.Error())
            list.Add(New UsbDriverRegAndOemFileXHasDiffContent.Warning())

            list.Add(New UsbDriverInfxNotFound.Error())
            list.Add(New UsbDriverInfxNotFound.Warning())
            list.Add(New UsbDriverUpdateAvailable.Warning())
            list.Add(New UsbConnectionProblem())


            ' Each device gets copies of the manager's USB notifications, so state in one device's
            ' list is not shared. The cast throws if the manager is not a DeviceManager.
            For Each item In DirectCast(DeviceManager, Classes.DeviceManager)._userNotifyList_USB
                list.Add(item.Copy())
            Next

            Return list.ToArray
        End Function

        ''' <summary>
        ''' The three overrides that follow, and the FindSolutionRequired property, delegate
        ''' unchanged to the base implementation.
        ''' </summary>
        Protected Friend Overrides Sub RefreshProperties()
            MyBase.RefreshProperties()
        End Sub

        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
        End Sub

        Public Overrides Function FindSolution() As FindSolutionResult
            Return MyBase.FindSolution()
        End Function

        Public Overrides ReadOnly Property FindSolutionRequired As Boolean
            Get
                Return MyBase.FindSolutionRequired
            End Get
        End Property
#Region "Devcon"
        ''' <summary>
        ''' Disables parts from last to first, since the list is reversed, and stops at the first
        ''' part that fails. Not Activated is evaluated only after all commands have run. Activated
        ''' itself reads the statuses cached by the last Refresh.
        ''' </summary>
        Public Overridable Function DevconDisable() As ExeResponse Implements IUSB.DevconDisable
            Return DeviceManger.getResponseFromResponses(devconRunCommandForAlleParts(ExeDevconCommand.Disable, True, True), Not Activated, ExeWrapperType.Devcon)
        End Function

        ''' <summary>
        ''' Enables parts in PartArray order and keeps going after a failed part, so every part gets
        ''' a response.
        ''' </summary>
        Public Overridable Function DevconEnable() As ExeResponse Implements IUSB.DevconEnable
            Return DeviceManger.getResponseFromResponses(devconRunCommandForAlleParts(ExeDevconCommand.Enable, False, False), Activated, ExeWrapperType.Devcon)
        End Function

        ''' <summary>
        ''' Restarts every part in PartArray order without stopping on errors, and passes a constant
        ''' False to the combining call.
        ''' </summary>
        Public Overridable Function DevconRestart() As ExeResponse Implements IUSB.DevconRestart
            Return DeviceManger.getResponseFromResponses(devconRunCommandForAlleParts(ExeDevconCommand.Restart, False, False), False, ExeWrapperType.Devcon)
        End Function

        ''' <summary>
        ''' Removes parts from last to first without stopping on errors; Not Exists is passed along
        ''' with the responses.
        ''' </summary>
        Public Overridable Function DevconRemove() As ExeResponse Implements IUSB.DevconRemove
            Return DeviceManger.getResponseFromResponses(devconRunCommandForAlleParts(ExeDevconCommand.Remove, False, True), Not Exists, ExeWrapperType.Devcon)
        End Function


        ''' <summary>
        ''' Single devcon call for this device with arbitrary parameters; the wrapper's response is
        ''' returned typed as Object.
        ''' </summary>
        Private Function devconRunCommand(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam() As String) As Object
            Return DeviceManager.Devcon.RunCommand(Me, devconCommand, commandParam)
        End Function

        ''' <summary>
        ''' Runs one devcon command per part, with the part name as the only parameter. Example:
        ''' parts {A, B, C}, fromTopToLowLevel and exitOnError both True, and B fails: commands run
        ''' for C, then B, and both responses are returned, the failed one last.
        ''' </summary>
        Private Function devconRunCommandForAlleParts(ByVal devconCommand As ExeDevconCommand, ByVal exitOnError As Boolean, ByVal fromTopToLowLevel As Boolean) As List(Of ExeResponse)
            Dim resp = New ExeResponse
            Dim respList = New List(Of ExeResponse)
            ' Copied so that Reverse does not reorder an array that an overriding PartArray might
            ' return by reference.
            Dim partList As New List(Of String)(PartArray)
            If fromTopToLowLevel Then
                partList.Reverse()
            End If
            For Each item In partList
                resp = DeviceManager.Devcon.RunCommand(Me, devconCommand, {item})
                respList.Add(resp)
                If exitOnError AndAlso Not resp.IsSuccess Then Exit For
            Next
            Return respList
        End Function

        ''' <summary>
        ''' Removes the device, then removes its driver package with DPInst. The .inf paths are
        ''' gathered before DevconRemove runs. Only non-Nothing entries whose file exists on disk
        ''' are kept.
        ''' </summary>
        Public Overridable Function DevconRemoveWithDriverPackage() As ExeResponse Implements IUSB.DevconRemoveWithDriverPackage
            Dim infFileList As New List(Of String)
            For Each item As IDriverFile In InstalledDriverFileArray
                If (Not (item Is Nothing)) AndAlso IO.File.Exists(item.infFilefullname) Then
                    infFileList.Add(item.infFilefullname)
                End If
            Next
            Dim resp = DevconRemove()
            ' The package step runs only when removal succeeded and at least one .inf was found;
            ' otherwise the remove response is returned as is.
            If resp.IsSuccess AndAlso infFileList.Count > 0 Then
                Dim driverFileList As New List(Of IDriverFile)
                For Each infFilefullname In infFileList
                    driverFileList.Add(New DriverFile(infFilefullname, Me.DeviceManager))
                Next

                ' A package is built from fresh DriverFile objects for the collected paths and
                ' disposed right after the DPInst call; its response replaces the remove response.
                Using package As New DriverPackage(Me.DeviceManager, driverFileList.ToArray, True)
                    resp = package.DPInstRemoveDriverPackage()
                End Using
            End If

            Return resp
        End Function

#Region "update"

        ''' <summary>
        ''' Lets the user pick one or more .inf files, starting in a "usb drivers" folder under the
        ''' current directory, and updates with them; cancelling returns a default ExeResponse.
        ''' </summary>
        Public Overridable Function DevconUpdateByOpenFileDialog() As ExeResponse Implements IUSB.DevconUpdateByOpenFileDialog
            Using dlg = New OpenFileDialog
                dlg.InitialDirectory = DirectoryEx.CcDir(CurDir()) & "usb drivers"
                dlg.Filter = New Structures.FileExtention(".inf").Filter
                dlg.Multiselect = True

                Dim result As DialogResult = DialogResult.None
                ' With no invokable control, the dialog is shown directly with a Nothing owner.
                ' Otherwise it is marshalled through Invoke onto that control's thread, as
                ' WinForms UI calls require.
                If DeviceManager.InvokableControl Is Nothing Then
                    result = dlg.ShowDialog(DeviceManager.InvokableControl)
                Else
                    result = DeviceManager.InvokableControl.Invoke(Function() dlg.ShowDialog(DeviceManager.InvokableControl))
                End If
                If Not result = DialogResult.OK Then Return New ExeResponse
                Return DevconUpdate(dlg.FileNames)
            End Using
        End Function

        Public Overridable Function DevconUpdateByFolderBrowserDialog() As ExeResponse Implements IUSB.DevconUpdateByFolderBrowserDialog
            Using dlg = New FolderBrowserDialog
                dlg.Description = "Select driver package"
                dlg.SelectedPath = DirectoryEx.CcDir(CurDir()) & "usb drivers"
                dlg.ShowNewFolderButton = False

                Dim result As DialogResult = DialogResult.None
                ' RefreshBlocked is lifted while the modal dialog is open and set back to True
                ' after it closes, but only if it was True before; an unblocked manager is left
                ' untouched.
                Dim DeviceManagerRefreshBlocked As Boolean = DeviceManager.RefreshBlocked

                If DeviceManagerRefreshBlocked Then DeviceManager.RefreshBlocked = False

                If DeviceManager.InvokableControl Is Nothing Then
                    result = dlg.ShowDialog(DeviceManager.InvokableControl)
                Else
                    result = DeviceManager.InvokableControl.Invoke(Function() dlg.ShowDialog(DeviceManager.InvokableControl))
                End If

                If DeviceManagerRefreshBlocked Then DeviceManager.RefreshBlocked = True

                If Not result = DialogResult.OK Then Return New ExeResponse
                Return DevconUpdate(dlg.SelectedPath)
            End Using
        End Function

        ''' <summary>
        ''' Tries the .inf files directly in the folder, matching the extension without regard to
        ''' case. If there are none, or the update fails, it recurses depth-first into subfolders in
        ''' the order GetDirectories returns, and returns the first successful response. Example:
        ''' the root holds no .inf, and subfolders a and b follow; a fails and b succeeds, so b's
        ''' response is returned. If nothing succeeds, the last response produced is returned.
        ''' </summary>
        Public Overridable Function DevconUpdate(ByVal driverPackageFolder As String) As ExeResponse Implements IUSB.DevconUpdate
            Dim infFiles As New List(Of String)
            For Each f In IO.Directory.GetFiles(driverPackageFolder)
                If f.ToUpper.EndsWith(".INF") Then
                    infFiles.Add(f)
                End If
            Next

            Dim resp = New ExeResponse
            If infFiles.Count > 0 Then
                resp = DevconUpdate(infFiles.ToArray)
            Else
                ' Error response used when the folder holds no .inf; it is still followed by the
                ' subfolder search below.
                resp = New ExeResponse(String.Format("no driver found in {0}{1}", vbNewLine, driverPackageFolder), ExeResponse.messageBoxStyle.ERR, ExeWrapperType.Devcon)
            End If
            If Not resp.IsSuccess Then
                For Each folder In IO.Directory.GetDirectories(driverPackageFolder)
                    resp = DevconUpdate(folder)
                    If resp.IsSuccess Then Return resp
                Next
            End If

            Return resp
        End Function

        ''' <summary>
        ''' devcon update via 'BestSupportedDriverPackage'
        ''' </summary>
        Public Overridable Function DevconUpdate(ByVal infFileArray() As String) As ExeResponse Implements IUSB.DevconUpdate
            ' Each part is updated with the .inf files in turn, under the part's hardware id, until
            ' one file succeeds for that part.
            Dim respList As New List(Of ExeResponse)
            For Each part In PartArray
                Dim hwid As String = Nothing
                ' The part's hardware id is read through devcon hwids and passed with each .inf,
                ' so the update targets this part's id.
                DevconHwids(part, hwid)
                For Each inf In infFileArray
                    Dim resp As ExeResponse = DeviceManager.Devcon.RunCommand(Me, ExeDevconCommand.Update, inf, hwid)
                    respList.Add(resp)
                    If resp.IsSuccess Then Exit For
                Next
            Next
            ' Failed attempts are combined together with successes, and Installed is read after
            ' the loop. Example: one part and three files, where the first fails and the second
            ' succeeds, gives two responses and skips the third file.
            Return DeviceManger.getResponseFromResponses(respList, Installed, ExeWrapperType.Devcon)
        End Function

        ''' <summary>
        ''' The device is removed and found again by a rescan, so Windows installs it with the
        ''' driver it chooses itself.
        ''' </summary>
        Public Overridable Function DevconUndoUpdate() As ExeResponse Implements IUSB.DevconUndoUpdate
            Dim resp As ExeResponse = DevconRemove()
            If Not resp.IsSuccess Then Return resp
            ' Runs only after a successful removal, and the rescan's response becomes the result.
            Return DeviceManager.Rescan
        End Function

        ''' <summary>
        ''' BestSupportedDriverPackage is recomputed on each read; when it yields Nothing,
        ''' DevconUpdateByDriverPackage throws.
        ''' </summary>
        Public Overridable Function DevconUpdateByBestDriverPackage() As ExeResponse Implements IUSB.DevconUpdateByBestDriverPackage
            Return DevconUpdateByDriverPackage(BestSupportedDriverPackage)
        End Function

        ''' <summary>
        ''' devcon update via specified 'driverPackage'
        ''' </summary>
        Public Overridable Function DevconUpdateByDriverPackage(ByVal package As IDriverPackage) As ExeResponse Implements IUSB.DevconUpdateByDriverPackage
            ' The exception message names the runtime type and this method, for example
            ' "USB.DevconUpdateByDriverPackage(driverPackage)".
            If package Is Nothing Then
                Throw New ExNullParamException(String.Format("{0}.{1}(driverPackage)", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name))
            End If
            Return DevconUpdateByDriverFileArray(package.DriverFiles.ToArray)
        End Function

        ''' <summary>
        ''' Removes the device, rescans, waits for the registry key, then makes up to two attempts
        ''' to update with the best package. A failed remove or rescan returns its response at once.
        ''' </summary>
        Public Overridable Function DevconReUpdateByBestDriverPackage() As ExeResponse Implements IUSB.DevconReUpdateByBestDriverPackage
            ' Presented reads the status captured by Refresh, so Refresh must have run before this
            ' call.
            If Not Me.Presented Then Throw New Exception("USB device must be presented")

            Dim resp As ExeResponse
            resp = DevconRemove()
            If Not resp.IsSuccess Then Return resp

            resp = DeviceManager.Rescan
            If Not resp.IsSuccess Then Return resp

            Dim time_stop As Date = Date.Now.AddSeconds(5000)
            Do
                If Exists Then Exit Do
                If time_stop < Date.Now Then Exit Do
            Loop

            Dim cnt As Integer
            ' Returns on the first success. After two failures the second response is returned,
            ' and the two-second sleep also follows the last attempt.
            For cnt = 1 To 2
                resp = Me.DevconUpdateByBestDriverPackage
                If resp.IsSuccess Then Return resp
                Thread.Sleep(2000)
            Next

            Return resp
        End Function

#End Region
        ''' <summary>
        ''' devcon update via specified 'driverFileArray'
        ''' </summary>
        Public Overridable Function DevconUpdateByDriverFileArray(ByVal driverFileArray As IDriverFile()) As ExeResponse Implements IUSB.DevconUpdateByDriverFileArray
            ' Only each file's infFilefullname is used, and array order is kept, which sets the
            ' order in which DevconUpdate tries the files.
            Dim infFiles As New List(Of String)
            For Each item In driverFileArray
                infFiles.Add(item.infFilefullname)
            Next

            Return DevconUpdate(infFiles.ToArray)
        End Function

        ''' <summary>
        ''' The hwids command runs in ExeDevconHwidsCommand's constructor for one part; the ids come
        ''' back through outHwids, next to the command's response.
        ''' </summary>
        Protected Overridable Function DevconHwids(ByVal sPART As String, ByRef outHwids As String) As ExeResponse Implements IUSB.DevconHwids
            Dim cmd = New ExeDevconHwidsCommand(Me, sPART)
            outHwids = cmd.hwids
            Return cmd.Response
        End Function
#End Region

#Region "Driver Issue"

        ''' <summary>
        ''' Recomputed on every read from the manager's drivers by PID; the last argument is True
        ''' only when the manager's OpMode is DeviceManager.
        ''' </summary>
        Public Overridable ReadOnly Property SupportedDriverPackages As List(Of IDriverPackage) Implements IUSB.SupportedDriverPackages
            Get
                Return DeviceManger.GetSupportedDriverPackagesFromDriversByPID(PID, Me.DeviceManager, True, DeviceManager.OpMode = DeviceManagerOpMode.DeviceManager)
            End Get
        End Property

        ''' <summary>
        ''' Chooses from a freshly computed SupportedDriverPackages list, so each read repeats the
        ''' whole lookup.
        ''' </summary>
        Public Overridable ReadOnly Property BestSupportedDriverPackage As IDriverPackage Implements IUSB.BestSupportedDriverPackage
            Get
                Return DeviceManger.GetBestSupportedDriverPackageFromDrivers(SupportedDriverPackages)
            End Get
        End Property

        ''' <summary>
        ''' Recomputed by the manager from this device on every read.
        ''' </summary>
        Public Overridable ReadOnly Property InstalledDriverPackage As IDriverPackage Implements IUSB.InstalledDriverPackage
            Get
                Return DeviceManger.GetUsbInstalledDriverPackageFromDrivers(Me)
            End Get
        End Property
#End Region

#Region "Overrides"
        ''' <summary>
        ''' Picks a label by precedence: the template description, the registry device description,
        ''' ids when the registry key exists, provider and ids when no key path is set, the key
        ''' path, and finally the base string. Example: not a template, no description, key exists,
        ''' SNo "SN01" gives "vID=1234, pID=ABCD, sNo=SN01".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim proposal As String = MyBase.ToString()
            Try
                ' DeviceDesc is Nothing unless the registry key exists, so the description only
                ' wins for devices present in the registry.
                Dim name = DeviceDesc
                If IsTemplate Then
                    proposal = String.Format("Tempate: hwProvider={0}, vID={1}, pID={2}", hwPovider, VID, IIf(String.IsNullOrEmpty(PID), "<null>", PID))
                    Exit Try
                End If
                If Not String.IsNullOrEmpty(name) Then
                    proposal = name
                    Exit Try
                End If
                If Not (Registries Is Nothing) Then
                    If Not (Registries.RegUSB Is Nothing) Then
                        If Registries.RegUSB.HKeyExists Then
                            If Not String.IsNullOrEmpty(SNo) Then
                                proposal = String.Format("vID={0}, pID={1}, sNo={2}", VID, PID, SNo)
                                Exit Try
                            End If
                            If String.IsNullOrEmpty(PID) Then
                                proposal = String.Format("vID={0}, pID=null", VID)
                                Exit Try
                            End If
                            proposal = String.Format("vID={0}, pID={1}", VID, PID)
                            Exit Try
                        End If
                    End If
                    If String.IsNullOrEmpty(Registries.RegUSB.HKey) Then
                        If String.IsNullOrEmpty(hwPovider) Then
                            proposal = MyBase.ToString
                            Exit Try
                        Else
                            proposal = String.Format("vID={0}, pID={1}, {2} @ Public Class {3}", VID, IIf(String.IsNullOrEmpty(PID), "<null>", PID), hwPovider, Me.GetType.Name)
                            Exit Try
                        End If
                    End If
                    proposal = String.Format("@ {0}", Registries.RegUSB.HKey)
                    Exit Try
                End If
                proposal = MyBase.ToString
            Finally
                ' Runs after every Exit Try as well, so any chosen label gets the "<Disposed>"
                ' prefix once the device is disposed.
                If Me.IsDisposed Then proposal = String.Format("<Disposed> {0}", proposal)
            End Try
            Return proposal
        End Function

#End Region

#Region "Constructors"
        Public Sub New()
            ' Builds a device with no manager and with empty key, provider and ids.
            Me.New(Nothing)
        End Sub
        Public Sub New(ByVal manager As IDeviceManager)
            MyBase.New(manager)
            ' The empty key marks the device as empty, so createInstance creates no test program.
            createInstance("", "", "", "", "")
        End Sub
        ''' <summary>
        ''' Parses a registry key path whose last segment is the serial and whose second-to-last
        ''' segment is "VID_x&amp;PID_y". Example: "...\VID_1234&amp;PID_abcd\SN01" gives VID
        ''' "1234", PID "ABCD" and serial "SN01". A null path, fewer than two segments or a missing
        ''' "&amp;" fail, and the failure is rethrown as "Bad input usb hkey" with the original as
        ''' inner exception.
        ''' </summary>
        Public Sub New(ByVal devcieManager As IDeviceManager, ByVal hwPovider As String, ByVal hkey_usb As String)
            MyBase.New(devcieManager)
            Try
                Dim keyParts() As String = hkey_usb.Split("\"c)
                Dim serialNo As String = keyParts(keyParts.Length - 1)
                Dim idParts() As String = keyParts(keyParts.Length - 2).Split("&"c)
                Dim vendorId As String = idParts(0).ToLower.Replace("vid_", String.Empty).ToUpper
                Dim productId As String = idParts(1).ToLower.Replace("pid_", String.Empty).ToUpper
                createInstance(hkey_usb, hwPovider, vendorId, productId, serialNo)
                vendorId = Nothing
                productId = Nothing
                serialNo = Nothing
            Catch ex As Exception
                Throw New Exception("Bad input usb hkey", ex)
            End Try
        End Sub
        Public Sub New(ByVal hwPovider As String, ByVal vendorId As String, ByVal productId As String)
            Me.New(Nothing, hwPovider, vendorId, productId, "")
            ' Set after the chained constructor returns, so createInstance still sees IsTemplate
            ' as False; the empty serial path passes an empty key, which already prevents
            ' test-program creation.
            _isTemplate = True
        End Sub
        Public Sub New(ByVal devcieManager As IDeviceManager, ByVal hwPovider As String, ByVal vendorId As String, ByVal productId As String, ByVal serialNo As String)
            MyBase.New(devcieManager)
            createInstance("", hwPovider, vendorId, productId, serialNo)
        End Sub
        ''' <summary>
        ''' Order matters: registries must exist before the driver record is built from their driver
        ''' info. _isEmpty must be set before the condition that reads IsEmpty to decide on a test
        ''' program.
        ''' </summary>
        Private Sub createInstance(ByVal hkey_usb As String, ByVal hwPovider As String, ByVal vendorId As String, ByVal productId As String, ByVal serialNo As String)
            _hwPovider = hwPovider
            _vID = vendorId
            _pID = productId
            _sNo = serialNo

            _registries = createRegistries(hkey_usb, DeviceManger.RegistryExists(hkey_usb))

            _driverRegistryArray = createInfRegisteredDriverInfo(_registries.RegDriverInfo)

            _isEmpty = String.IsNullOrEmpty(hkey_usb)
            If Not IsCache AndAlso Not IsEmpty AndAlso Not IsTemplate Then _testProgram = createTestProgram()
        End Sub
        ''' <summary>
        ''' Overridable factory that is called during construction; a subclass can return its own
        ''' DriverRegistry built from the same driver info.
        ''' </summary>
        Protected Overridable Function createInfRegisteredDriverInfo(ByVal regDriverInfo As classes.UsbRegistryDriverInfo) As DriverRegistry
            Return New DriverRegistry(DeviceManager, regDriverInfo)
        End Function
        Protected Overrides Function createInfoScreen(ByVal Obj As Object) As TInfoScreen
            Return New UsbInfoScreen(Obj)
        End Function
        Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
            Return New ToolContextMenuDeviceManager__USB(Me)
        End Function
        ''' <summary>
        ''' The base disposal runs first. Then the driver file is disposed, the package fields are
        ''' dropped, and the test program is released through ObjectEx.Dispose.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            If Not (_driverFile Is Nothing) Then _driverFile.Dispose()
            _driverFile = Nothing

            If Not (_supportedDriverPackages Is Nothing) Then _supportedDriverPackages.Clear()
            _supportedDriverPackages = Nothing
            _bestSupportedDriverPackage = Nothing

            _installedDriverPackage = Nothing

            ObjectEx.Dispose(_testProgram, True)
        End Sub

        ''' <summary>
        ''' Rebuilds the device status and one status per part before the base refresh runs, so
        ''' Activated, Presented and DevconErrorCode already hold the new values by then.
        ''' </summary>
        Public Overrides Function Refresh() As Boolean
            ' The busy flag is saved and restored in Finally rather than reset to False, so a
            ' nested Refresh leaves an outer call's flag in place, even when the device is
            ' disposed and False is returned early.
            Dim previousRefreshing As Boolean = _isBusy__refreshing

            Try
                _isBusy__refreshing = True
                If IsDisposed Then Return False

                _devconStatusCommand = New ExeDevconStatusCommand(Me)
                _devconStatusCommand_parts.Clear()
                For Each p In PartArray
                    _devconStatusCommand_parts.Add(New ExeDevconStatusCommand(Me, p))
                Next

                Return MyBase.Refresh()
            Finally
                _isBusy__refreshing = previousRefreshing
            End Try
        End Function

#End Region

#Region "Members Creation"
        Protected Overridable Function createRegistries(ByVal hkey_usb As String, ByVal hkeyExists As Boolean) As UsbRegistries Implements IUSB.createRegistries
            Return New UsbRegistries(hkey_usb, hkeyExists)
        End Function

#End Region

#Region "Shared Functions"

        ''' <summary>
        ''' Counts a device as activated when its description contains the name of any serial port
        ''' on this computer, for example "(COM3)" with port COM3. The match is by substring, so
        ''' port COM1 also matches a description containing COM10. An empty description gives False.
        ''' </summary>
        Public Shared Function UsbActivated(ByVal device As IUSB) As Boolean
            Dim DeviceDesc As String = device.DeviceDesc
            If Not String.IsNullOrEmpty(DeviceDesc) Then
                For Each port In My.Computer.Ports.SerialPortNames
                    If DeviceDesc.Contains(port) Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Function
#End Region

#Region "Information of driver (.inf file)"

        Public Overridable ReadOnly Property hwPovider As String Implements IUSB.hwPovider
            Get
                Return _hwPovider
            End Get
        End Property

        Public Overridable ReadOnly Property PID As String Implements IUSB.PID
            Get
                Return _pID
            End Get
        End Property

        ''' <summary>
        ''' True only when every part that is not Ignored was Enabled at the last Refresh. It is
        ''' False when there are no parts, before Refresh fills the list, or when the part count
        ''' differs from the cached list.
        ''' </summary>
        Public Overridable ReadOnly Property Activated As Boolean Implements IUSB.Activated
            Get
                If PartArray.Length = 0 Then Return False
                If _devconStatusCommand_parts Is Nothing Then Return False
                If PartArray.Length <> _devconStatusCommand_parts.Count Then Return False

                For n As Integer = 0 To PartArray.Length - 1
                    Dim item = _devconStatusCommand_parts.Item(n)
                    If Not item.Ignored AndAlso Not item.Enabled Then Return False
                Next
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property SNo As String Implements IUSB.SNo
            Get
                Return _sNo
            End Get
        End Property

        Public Overridable ReadOnly Property VID As String Implements IUSB.VID
            Get
                Return _vID
            End Get
        End Property

        Public Overridable ReadOnly Property Registries As UsbRegistries Implements IUSB.Registries
            Get
                Return _registries
            End Get
        End Property

        Public Overridable ReadOnly Property DeviceDesc As String Implements IUSB.DeviceDesc
            Get
                ' Nothing whenever there is no registry view or key, and ToString then falls back
                ' to id-based labels.
                If Registries Is Nothing OrElse Registries.RegUSB Is Nothing OrElse Not Registries.RegUSB.HKeyExists Then Return Nothing
                Return Registries.RegUSB.DeviceDesc
            End Get
        End Property

        Public Overridable ReadOnly Property Exists As Boolean Implements IUSB.Exists
            Get
                ' Existence is the registry key's presence, as recorded in the registry view.
                If Registries Is Nothing Then Return False
                If Registries.RegUSB Is Nothing Then Return False
                Return Registries.RegUSB.HKeyExists
            End Get
        End Property

        Public Overridable ReadOnly Property Presented As Boolean Implements IUSB.Presented
            Get
                Return _devconStatusCommand.Presented
            End Get
        End Property

        Public Overridable ReadOnly Property PartInstalled(ByVal part As String) As Boolean Implements IUSB.PartInstalled
            Get
                Return DeviceManger.UsbDriverInstalled(InstalledDriverRegistryArray(0))
            End Get
        End Property

        ''' <summary>
        ''' False for a missing or empty part list; otherwise every part must report installed.
        ''' </summary>
        Public Overrides ReadOnly Property Installed As Boolean Implements IUSB.Installed
            Get
                If PartArray Is Nothing Then Return False
                If PartArray.Length = 0 Then Return False
                For Each item In PartArray
                    If Not PartInstalled(item) Then Return False
                Next
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property IsTemplate As Boolean
            Get
                Return _isTemplate
            End Get
        End Property

        Public Overridable ReadOnly Property InstalledDriverRegistryArray As DriverRegistry() Implements IUSB.InstalledDriverRegistryArray
            Get
                ' Always a one-element array that wraps the record built at construction.
                Return {_driverRegistryArray}
            End Get
        End Property

        Public Overridable ReadOnly Property InstalledDriverFileArray As DriverFile() Implements IUSB.InstalledDriverFileArray
            Get
                ' A one-element array built on each read; DevconRemoveWithDriverPackage skips
                ' Nothing entries in it.
                Return {DeviceManger.TryCreateInfDriverInfo(InstalledDriverRegistryArray(0), _driverFile)}
            End Get
        End Property

#End Region

#Region "Devcon members"
        ''' <summary>
        ''' Template example: VID "1234", PID "ABCD" and Remove give "Remove
        ''' *VID_1234&amp;PID_ABCD*"; an empty PID gives "Remove *VID_1234*"; an empty VID gives
        ''' Nothing. Non-templates get an exact instance path from PartPath.
        ''' </summary>
        Default Public Overridable ReadOnly Property Argument(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam() As String) As String Implements IUSB.Item
            Get
                If IsTemplate Then
                    If Not String.IsNullOrEmpty(VID) Then
                        If Not String.IsNullOrEmpty(PID) Then
                            Return String.Format("{0} *VID_{1}&PID_{2}*", devconCommand.ToString, VID, PID)
                        End If
                        Return String.Format("{0} *VID_{1}*", devconCommand.ToString, VID)
                    End If
                    Return Nothing
                End If
                Return PartPath(devconCommand, commandParam)
            End Get
        End Property

        Public Overridable ReadOnly Property PartArray As String() Implements IUSB.PartArray
            Get
                ' The base device has a single part, "USB". The devcon methods, Refresh, Activated
                ' and Installed all iterate this array, so overriding it changes how many commands
                ' each operation runs.
                Return {"USB"}
            End Get
        End Property

        ''' <summary>
        ''' Matches the first parameter against part names without regard to case and forwards the
        ''' stored spelling; no parameters or no match forwards an empty part.
        ''' </summary>
        Public Overridable ReadOnly Property PartPath(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam() As String) As String Implements IUSB.PartPath
            Get
                Dim part As String = ""
                If commandParam.Length > 0 Then
                    For Each item In PartArray
                        If (item.ToUpper = commandParam(0).ToUpper) Then
                            part = item
                            Exit For
                        End If
                    Next
                End If
                Return PartPath(devconCommand, part)
            End Get
        End Property

        Public Overridable ReadOnly Property PartPath(ByVal devconCommand As ExeDevconCommand, ByVal part As String) As String Implements IUSB.PartPath
            Get
                ' The part does not enter the result: each part maps to the same instance path,
                ' for example "Enable @USB\VID_1234&PID_ABCD\SN01".
                Return String.Format("{0} @USB\VID_{1}&PID_{2}\{3}", devconCommand.ToString, VID, PID, SNo)
            End Get
        End Property

        Public Overridable ReadOnly Property DevconErrorCode As Integer Implements IUSB.DevconErrorCode
            Get
                ' Error code from the whole-device status of the last Refresh; it needs Refresh to
                ' have run.
                Return _devconStatusCommand.ErrorCode
            End Get
        End Property

#End Region

        Public Overrides ReadOnly Property ToolTipText As String
            Get
                Dim tipText = MyBase.ToolTipText
                ' An empty base tip means no notification text, so the default "correctly
                ' installed" message is shown instead.
                If String.IsNullOrEmpty(tipText) Then
                    tipText = "USB device is correctly installed"
                End If
                Return tipText
            End Get
        End Property
        Public Overridable ReadOnly Property PortName As String Implements IUSB.PortName
            Get
                ' Base devices have no port name, and Nothing is returned unless a subclass
                ' overrides this property.
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
