' Runs the driver installation wizard as a notify window that belongs to the device manager's
' drvInstaller mode. When the op mode changes, the window state is refreshed. In drvInstaller
' mode, a fresh AsyncProgress is then started around ui. The device manager's closed event and the
' progress's completed event both dispose that job. ui checks for the driver folder, can ask about
' admin rights, loops until at least one connected USB device is found, installs a driver package
' on each device and reports successes and failures. It ends by returning the device manager to
' its normal mode when the shared flag asks for it, or by exiting the device manager.
Option Strict On
Option Explicit On

Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Friend Class DeviceManagerNotifyWindow__drvInstaller

  ''' <summary>
  ''' Held WithEvents so that its op-mode-changed and closed events reach the handlers below; it is
  ''' the same object that is passed to the base constructor.
  ''' </summary>
  Friend WithEvents _deviceManager As IDeviceManager
  ''' <summary>
  ''' The current wizard job. It is replaced on each entry into drvInstaller mode and set back to
  ''' Nothing by releaseAsyncProcess.
  ''' </summary>
  Private WithEvents _asyncPorcess As AsyncProgress
  ''' <summary>
  ''' True only while the install pass in ui runs, so that OnShowing can switch the label to the
  ''' installing text.
  ''' </summary>
  Private _installingRunning As Boolean


  Sub New(ByVal parent As Control, ByVal deviceManager As IDeviceManager)
    MyBase.New(parent, deviceManager)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    _deviceManager = deviceManager
    ' Only the state is set here; the wizard job is started on a later op-mode change.
    setState()

  End Sub


  Private Sub _deviceManager__OpModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._OpModeChanged
    ' If the window can be invoked now, the state update is marshalled through Invoke; otherwise
    ' the timer retries until invoking becomes possible.
    If Common.DeviceManager.Functions.DeviceManger.CanInvoke(Me) Then
      Me.Invoke(Sub() setStateDrvInstaller())
    Else
      _timer.Enabled = True
    End If
  End Sub
  ''' <summary>
  ''' Ticks every millisecond until invoking is possible, then disables itself so that the update
  ''' runs once per change.
  ''' </summary>
  Private WithEvents _timer As New Timer() With {.Interval = 1}
  Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
    If Common.DeviceManager.Functions.DeviceManger.CanInvoke(Me) Then
      _timer.Enabled = False
      setStateDrvInstaller()
    End If
  End Sub

  ''' <summary>
  ''' Refreshes the state first. Only in drvInstaller mode does it dispose any held job before
  ''' creating and starting the next one over ui.
  ''' </summary>
  Private Sub setStateDrvInstaller()
    setState()
    If _deviceManager.OpMode = Enums.DeviceManagerOpMode.drvInstaller Then
      releaseAsyncProcess()
      _asyncPorcess = New AsyncProgress(AddressOf ui)
      _asyncPorcess.Start()
    End If

  End Sub
  Private Sub _deviceManager__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Closed
    releaseAsyncProcess()
  End Sub
  Private Sub _asyncPorcess__ProgressCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _asyncPorcess._ProgressCompleted
    releaseAsyncProcess()
  End Sub
  ''' <summary>
  ''' The static flag makes a call that arrives while Dispose is running return at once; Finally
  ''' clears the flag even if Dispose throws.
  ''' </summary>
  Private Sub releaseAsyncProcess()
    Static _presented As Boolean
    If _asyncPorcess Is Nothing Then Return
    If _presented Then Return
    Try
      _presented = True
      _asyncPorcess.Dispose()
      _asyncPorcess = Nothing
    Finally
      _presented = False
    End Try
  End Sub
  Private Sub ui()

    ' Built-in English fallbacks, each replaced by its translation when a language is set. The
    ' connect prompt instead starts from a lookup made without a language.
    Dim _DriverInstallation As String = "Install"
    Dim _Close As String = "Close"
    Dim _Driver As String = "Driver"
    Dim _USBsSuccInst As String = "Following USB devices were installed"
    Dim _USBSuccInst As String = "Following USB device was installed"
    Dim _USBsFailedInst As String = "Following devices could not be installed"
    Dim _USBFailedInst As String = "Following device could not be installed"
    Dim _noUSBFound2Inst As String = "The installer has not found any connected USB device"
    Dim _Retry As String = "Retry"
    Dim _ConnectUsbToInstall As String = Common.DeviceManager.Functions.DeviceManger.Get(Enums.TranslateDeviceManager.ConnectUsbToInstall, Nothing)
    Dim _AdminRightsRequired As String = "Administrative rights required"
    Dim _gt_continue As String = "Continue"
    Dim _DirNotFound As String = "Der Treiber-Installationsassistent kann das Verzeichniss {0} nicht finden"

    If _deviceManager IsNot Nothing AndAlso _deviceManager.Language IsNot Nothing Then
      _DriverInstallation = _deviceManager.Language.Get(Enums.TranslateDeviceManager.Install, _DriverInstallation)
      _Close = _deviceManager.Language.Get(Enums.TranslateDeviceManager.menu_Exit, _Close)
      _Driver = _deviceManager.Language.Get(Enums.TranslateDeviceManager.Driver, _Driver)
      _USBsSuccInst = _deviceManager.Language.Get(Enums.TranslateDeviceManager.UsbDvcsSuccInst, _USBsSuccInst)
      _USBSuccInst = _deviceManager.Language.Get(Enums.TranslateDeviceManager.UsbDvcSuccInst, _USBSuccInst)
      _USBsFailedInst = _deviceManager.Language.Get(Enums.TranslateDeviceManager.UsbDvcsFailedInst, _USBsFailedInst)
      _USBFailedInst = _deviceManager.Language.Get(Enums.TranslateDeviceManager.UsbDvcFailedInst, _USBFailedInst)
      _noUSBFound2Inst = _deviceManager.Language.Get(Enums.TranslateDeviceManager.NoConnectedUsbFound2Inst, _noUSBFound2Inst)
      _Retry = _deviceManager.Language.Get(Enums.TranslateDeviceManager.Retry, _Retry)
      _ConnectUsbToInstall = _deviceManager.Language.Get(Enums.TranslateDeviceManager.ConnectUsbToInstall, _ConnectUsbToInstall)
      _AdminRightsRequired = _deviceManager.Language.Get(Enums.TranslateDeviceManager.notify_AdminRightsRequired, _AdminRightsRequired)
      _gt_continue = _deviceManager.Language.Get(Enums.TranslateDeviceManager.Msg_Continue, _gt_continue)
      _DirNotFound = _deviceManager.Language.Get(Enums.TranslateDeviceManager.DirNotFoundBydrvInstaller, _DirNotFound)
    End If

    ' The connect prompt receives a line break as {0} and the quoted install button caption as
    ' {1}, so it names the same button that the loop below labels as Yes.
    _ConnectUsbToInstall = String.Format(_ConnectUsbToInstall, vbCrLf, """" & _DriverInstallation & """")
    ' {0} becomes the quoted driver folder path under the current directory.
    _DirNotFound = String.Format(_DirNotFound, """" & DirectoryEx.CcDir(CurDir()) & "usb drivers""")


    ' Without the driver folder, the wizard shows only an error and goes straight to the finish
    ' step.
    If Not System.IO.Directory.Exists(DirectoryEx.CcDir(CurDir()) & Common.DeviceManager.Strings.DeviceManger.String_usbDrivers) Then
      _deviceManager.ShowMessage(_DirNotFound, MsgBoxStyle.Critical, MessageBoxButtons.OK, MessageBoxDefaultButton.Button3)
    Else

      Dim notify As New Common.DeviceManager.Notify.DeviceManager.DeviceManager.AdminRightsRequired()
      notify.SetLanguage(_deviceManager.Language)
      If notify.NotifyEnabled(_deviceManager) Then
        ' The button captions are shared fields read by the next message box, so they are set
        ' right before each ShowMessage call.
        DeviceManagerNotifyWindow__MessageBox._msgYes = _gt_continue
        DeviceManagerNotifyWindow__MessageBox._msgNo = _Close
        ' No ends the wizard; Yes and any unlisted result carry on to the rescan.
        Select Case _deviceManager.ShowMessage(notify.Message, MsgBoxStyle.Exclamation, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button3)
          Case System.Windows.Forms.DialogResult.Yes
          Case System.Windows.Forms.DialogResult.No
            GoTo Exit_Finally
        End Select

      End If


      _deviceManager.Rescan()

      ' Repeats until a refresh finds at least one connected device. Cancel or No go to the finish
      ' step; Abort, Retry, Ignore and unlisted results leave ui without it.
      While True
        DeviceManagerNotifyWindow__MessageBox._msgYes = _DriverInstallation
        DeviceManagerNotifyWindow__MessageBox._msgNo = _Close

        Dim res As System.Windows.Forms.DialogResult = _deviceManager.ShowMessage(_ConnectUsbToInstall, MsgBoxStyle.Information, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1)
        Select Case res
          Case System.Windows.Forms.DialogResult.Cancel
            GoTo Exit_Finally
          Case System.Windows.Forms.DialogResult.Abort, System.Windows.Forms.DialogResult.Retry, System.Windows.Forms.DialogResult.Ignore
            Exit Sub
          Case System.Windows.Forms.DialogResult.No
            GoTo Exit_Finally
          Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes
            ' Forces the item list to be rebuilt, so that devices plugged in while the prompt was
            ' open are counted.
            _deviceManager.ForceItemsRefreshByNextDeviceManagerRefresh()
            _deviceManager.Refresh()

            Dim DevCount As Integer = 0

            For Each usb As IUSB In _deviceManager.USBs.Copy()
              If usb.Presented Then
                DevCount += 1
              End If
            Next

            If DevCount <> 0 Then Exit While

            DeviceManagerNotifyWindow__MessageBox._msgYes = _Retry
            DeviceManagerNotifyWindow__MessageBox._msgNo = _Close

            ' With no device found, the prompt shows the not-found text, a blank line and the
            ' retry caption with "?". Yes repeats the loop, No finishes, and any other result
            ' leaves the loop and installs with no devices.
            Dim _res As System.Windows.Forms.DialogResult = _deviceManager.ShowMessage(String.Format("{0} {1}", _noUSBFound2Inst, vbCrLf & vbCrLf & _Retry & "?"), MsgBoxStyle.YesNo)

            If _res = System.Windows.Forms.DialogResult.No Then GoTo Exit_Finally
            If _res <> System.Windows.Forms.DialogResult.Yes Then Exit While

          Case Else
            Exit Sub
        End Select
      End While


      Dim MsgSuccess As String = Nothing
      Dim MsgSuccessCount As Integer = 0

      Dim MsgFailed As String = Nothing
      Dim MsgFailedCount As Integer = 0


      ' Both lists start with two line breaks so that the entries begin a new paragraph after the
      ' heading's colon; Nothing concatenates as an empty string.
      MsgSuccess += vbCrLf
      MsgSuccess += vbCrLf

      MsgFailed += vbCrLf
      MsgFailed += vbCrLf

      Try

        ' Set for the whole install pass and cleared in Finally even if an update throws.
        _installingRunning = True


        For Each usb As IUSB In _deviceManager.USBs.Copy()
          If Not usb.Presented Then Continue For

          ' Each connected device is updated to its best driver package. A success records the
          ' device and the package name; a failure records only the device.
          Select Case usb.DevconUpdateByBestDriverPackage.IsSuccess
            Case True
              MsgSuccessCount += 1
              MsgSuccess += String.Format("- {0}", usb.ToString())
              MsgSuccess += vbCrLf
              MsgSuccess += String.Format("  {0}: {1}", _Driver, usb.BestSupportedDriverPackage)
              MsgSuccess += vbCrLf
              MsgSuccess += vbCrLf

            Case False
              MsgFailedCount += 1
              MsgFailed += String.Format("- {0}", usb.ToString())
              MsgFailed += vbCrLf
              MsgFailed += vbCrLf

          End Select
        Next

        ' After installing, the list is rebuilt again, and any connected device flagged as needing
        ' a solution runs FindSolution.
        _deviceManager.ForceItemsRefreshByNextDeviceManagerRefresh()
        _deviceManager.Refresh()

        For Each usb As IUSB In _deviceManager.USBs.Copy()
          If Not usb.Presented Then Continue For
          If usb.FindSolutionRequired Then usb.FindSolution()
        Next

      Finally
        _installingRunning = False
      End Try

      Dim MsgSuccessIcon As MsgBoxStyle
      Dim MsgSucc_Text As String = Nothing
      ' The heading is singular for one device and plural for two or more; zero leaves the part
      ' Nothing so it is omitted. For example, one success and two failures give the singular
      ' success heading with its entry, a blank line, then the plural failure heading with both
      ' entries.
      Select Case MsgSuccessCount
        Case 0
        Case 1
          MsgSucc_Text = String.Format("{0}:{1}", _USBSuccInst, MsgSuccess)
          MsgSuccessIcon = MsgBoxStyle.OkOnly
          DeviceManagerNotifyWindow__MessageBox._msgOk = _Close
        Case Is >= 2
          MsgSucc_Text = String.Format("{0}:{1}", _USBsSuccInst, MsgSuccess)
          MsgSuccessIcon = MsgBoxStyle.OkOnly
          DeviceManagerNotifyWindow__MessageBox._msgOk = _Close
      End Select


      Dim MsgFail_Text As String = Nothing
      Select Case MsgFailedCount
        Case 0
        Case 1 : MsgFail_Text = String.Format("{0}:{1}", _USBFailedInst, MsgFailed)
        Case Is >= 2 : MsgFail_Text = String.Format("{0}:{1}", _USBsFailedInst, MsgFailed)
      End Select

      Dim MsgText As String = Nothing
      If Not MsgSucc_Text Is Nothing Then MsgText += String.Concat(MsgSucc_Text, vbCrLf & vbCrLf)
      If Not MsgFail_Text Is Nothing Then MsgText += MsgFail_Text

      ' Any result other than OK leaves ui without reaching the finish step.
      Dim _resMsg As System.Windows.Forms.DialogResult = _deviceManager.ShowMessage(MsgText, MsgSuccessIcon)
      If _resMsg <> System.Windows.Forms.DialogResult.OK Then Exit Sub
    End If

' Common finish: if the shared flag is set, it is consumed and the device manager goes back to its
' normal mode; otherwise the device manager exits.
Exit_Finally:
    If _setOpModeToDeviceManagerOnFinished Then
      _setOpModeToDeviceManagerOnFinished = False
      _deviceManager.OpMode = Enums.DeviceManagerOpMode.DeviceManager
    Else
      _deviceManager.Exit()
    End If
  End Sub

  ''' <summary>
  ''' During installation the label reads "Installing running. Please wait.."; otherwise it reads
  ''' "Please wait..".
  ''' </summary>
  Public Overrides Sub OnShowing()
    MyBase.OnShowing()
    Dim _waitForInstallation As String = "Please wait"
    Dim _InstallationIsRunning As String = "Installing running"
    If _deviceManager IsNot Nothing AndAlso _deviceManager.Language IsNot Nothing Then
      _waitForInstallation = _deviceManager.Language.Get(Enums.TranslateDeviceManager.PleaseWait, _waitForInstallation)
      _InstallationIsRunning = _deviceManager.Language.Get(Enums.TranslateDeviceManager.InstallingRunning, _InstallationIsRunning)
    End If

    If _installingRunning Then
      _label.Text = String.Format("{0}. {1}..", _InstallationIsRunning, _waitForInstallation)
    Else
      _label.Text = String.Format("{0}..", _waitForInstallation)
    End If


  End Sub

  Public Overrides Sub OnHiding()
    MyBase.OnHiding()
  End Sub
  ''' <summary>
  ''' Counts as shown only in drvInstaller mode, and never when there is no device manager.
  ''' </summary>
  Public Overrides ReadOnly Property Shown() As Boolean
    Get
      Return If(_deviceManager Is Nothing, False, _deviceManager.OpMode = Enums.DeviceManagerOpMode.drvInstaller)
    End Get
  End Property

  ''' <summary>
  ''' Shared across instances; read and cleared by ui's finish step, where True means returning to
  ''' normal mode instead of exiting.
  ''' </summary>
  Friend Shared _setOpModeToDeviceManagerOnFinished As Boolean
End Class
End Namespace
