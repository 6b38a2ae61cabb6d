' Shows a device manager's state in a Windows Forms control. The constructor loads artwork, adds a
' device-manager menu, uses the manager's context menu as the control's own, then applies the
' current language and operation mode. The manager is read through the DeviceManager property from
' _deviceManagerTabControl. Storing it in the WithEvents field connects the Refreshed,
' RefreshBlockedChanged, LanguageChanged and OpModeChanged handlers. These handlers update the
' status picture, the link captions and which controls are visible, reaching the UI thread by
' Invoke or, for mode changes, by a polling timer.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger

Namespace Classes
Public Class DeviceManagerControl
  Inherits System.Windows.Forms.UserControl

#Region "Construtor/Destrutor"
  Public Sub New()
    MyBase.New()

    ' Chamada necessária para o designer.
    InitializeComponent()

    ' Adicione qualquer inicialização após a chamada de InitializeComponent()
    _linkLabel_help.Visible = False

    Me._pictureBox_monitor.BackgroundImage = My.Resources.Resources.monitor_48
    Me._pictureBox_usbConverter.BackgroundImage = My.Resources.Resources.usbConverter_256
    Me._pictureBox_left.BackgroundImage = My.Resources.Resources.blueBarJPG
    Me._pictureBox_left.BackgroundImageLayout = ImageLayout.Stretch

    Me._checkBox_dontShowAgain.Visible = False

    '
    ' _menuStrip
    '
    Me._menuStrip.BackgroundImageLayout = ImageLayout.Stretch
    Me._menuStrip.BackgroundImage = My.Resources.Resources.blueBarJPG
    Me._menuStrip.Items.Add(New ToolMenuItemDeviceManager__menu(Me.DeviceManager))

    Me.ContextMenuStrip = Me.DeviceManager.ContextMenu

    ' registrieren an Events
    _deviceManager = Me.DeviceManager

    setStateLanguage()

    setStateDrvInstaller()

  End Sub ' New

#End Region ' Construtor/Destrutor

#Region "Control Events"
  Private Sub _linkLabel_devicesManager_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _linkLabel_devicesManager.LinkClicked
    ' The variable is set on this process so the Device Manager child process inherits it and also
    ' lists devices that are not present.
    Environment.SetEnvironmentVariable("devmgr_show_nonpresent_devices".ToLower(), "1")
    Diagnostics.Process.Start("devmgmt.msc")
  End Sub

  Private Sub _linkLabel_software_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _linkLabel_software.LinkClicked
    ' Opens the Control Panel's program list.
    Diagnostics.Process.Start("appwiz.cpl")
  End Sub

#End Region ' Control Events

#Region "EigeneFunktionen"

  Private Sub _deviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed, _deviceManager._RefreshBlockedChanged
    setStateImage()
  End Sub


  Private Sub setStateImage()
    ' Handlers may run off the UI thread; Invoke blocks until the call has finished on the UI
    ' thread. A closed window has nothing to show: Mono still asks its destroyed window to
    ' Invoke (.NET runs the call in place), and Close's command then ended on that exception.
    If Me.IsDisposed Then Return
    If Me.InvokeRequired Then
      Me.Invoke(New System.Threading.ThreadStart(AddressOf setStateImage))
      Return
    End If

    Try

      Dim img As Bitmap
      img = GetNotifyImageFrom(Me.DeviceManager, False)
      ' The mapping compares by reference with Is, so only the shared 16-pixel icons are swapped
      ' for their 48-pixel versions. Any other bitmap, or Nothing, is shown as returned.
      If img Is Images.DeviceManger.Image_error_16 Then
        img = Images.DeviceManger.Image_error_48
      ElseIf img Is Images.DeviceManger.Image_warning_16 Then
        img = Images.DeviceManger.Image_warning_48
      ElseIf img Is Images.DeviceManger.Image_info_16 Then
        img = Images.DeviceManger.Image_info_48
      ElseIf img Is Images.DeviceManger.Image_ok_16 Then
        img = Images.DeviceManger.Image_ok_48
      End If

      Me._pictureBox_status.Image = img

      img = Nothing
    Catch ex As Exception
      ' Errors are logged and the previous status image is kept.
      WriteError(ex.ToString)
    End Try


  End Sub


  Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
    setStateLanguage()
  End Sub

  Private Sub setStateLanguage()
    Dim transSoftware As String = "Software"
    Dim transHelp As String = "Help"
    Dim transDeviceManager As String = "Device manager"
    Dim transDontShowAgain As String = "Don't show again"
    ' Without a manager or language the English defaults above are shown. Each lookup also passes
    ' its default as the second argument.
    If Not Me.DeviceManager Is Nothing AndAlso Not Me.DeviceManager.Language Is Nothing Then
      transHelp = Me.DeviceManager.Language.Get(Enums.TranslateDeviceManager.Help, transHelp)
      transSoftware = Me.DeviceManager.Language.Get(Enums.TranslateDeviceManager.Software, transSoftware)
      transDeviceManager = Me.DeviceManager.Language.Get(Enums.TranslateDeviceManager.DeviceManagerMS, transDeviceManager)
      transDontShowAgain = Me.DeviceManager.Language.Get(Enums.TranslateDeviceManager.DontShowAgain, transDontShowAgain)

    End If


    Me._linkLabel_help.Text = transHelp
    Me._linkLabel_software.Text = transSoftware
    Me._linkLabel_devicesManager.Text = transDeviceManager
    Me._checkBox_dontShowAgain.Text = transDontShowAgain

  End Sub


  Private Sub _deviceManager__OpModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._OpModeChanged
    ' When CanInvoke fails, the timer retries instead, so a mode change is still applied later.
    If CanInvoke(Me) Then
      Me.Invoke(New System.Threading.ThreadStart(AddressOf setStateDrvInstaller))
      Return
    Else
      _timer.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' With a 1 ms interval, the timer keeps polling on each tick until CanInvoke passes.
  ''' </summary>
  Dim WithEvents _timer As New Timer With {.Interval = 1}

  Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
    If Not CanInvoke(Me) Then
      Return
    End If
    ' Disabling the timer before applying the state stops any further ticks. The Tick event
    ' already runs on the UI thread, so no Invoke is needed here.
    _timer.Enabled = False
    setStateDrvInstaller()
  End Sub

  Private Sub setStateDrvInstaller()
    ' Only these two modes change the layout; any other value leaves the controls as they are. The
    ' don't-show-again box stays hidden in both modes.
    Select Case Me.DeviceManager.OpMode
      Case Enums.DeviceManagerOpMode.DeviceManager
        Me._linkLabel_devicesManager.Visible = True
        Me._linkLabel_help.Visible = True
        Me._linkLabel_software.Visible = True
        Me._checkBox_dontShowAgain.Visible = False
        Me._pictureBox_opStatus.Visible = True
        Me._pictureBox_status.Visible = True
        Me._menuStrip.Dock = DockStyle.Top
      Case Enums.DeviceManagerOpMode.drvInstaller
        Me._linkLabel_devicesManager.Visible = False
        Me._linkLabel_help.Visible = False
        Me._linkLabel_software.Visible = False
        Me._checkBox_dontShowAgain.Visible = False
        Me._pictureBox_opStatus.Visible = False
        Me._pictureBox_status.Visible = False
        Me._menuStrip.Dock = DockStyle.None
    End Select
  End Sub

#End Region ' EigeneFunktionen

#Region "EigeneEigenschaften"
  Public ReadOnly Property DeviceManager() As INTERFACEs.IDeviceManager
    Get
      ' Returns Nothing until the tab control exists, so callers such as setStateLanguage check
      ' for Nothing.
      If _deviceManagerTabControl Is Nothing Then
        Return Nothing
      End If
      Return _deviceManagerTabControl.DeviceManager
    End Get
  End Property

  Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager


#End Region ' EigeneEigenschaften

End Class ' DeviceManagerControl
End Namespace
