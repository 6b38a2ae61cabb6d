' Test program binding whose app counts as installed when a registry key exists. A German or an
' English setup is chosen by culture and run with an unattended switch.
Namespace Classes
Public Class TisTestProgram
  Inherits UsbTest

  ''' <summary>
  ''' Does nothing, so this test never throws from a connection check.
  ''' </summary>
  Public Overrides Sub CheckConnection()
  End Sub

  Sub New(ByVal usb As INTERFACEs.IUSB)
    MyBase.New(usb)
  End Sub

  Public Overrides ReadOnly Property AppName() As String
    Get
      Return "ic capture 2.4"
    End Get
  End Property

  Public Overrides ReadOnly Property AppPath() As String
    Get
      Return Common.DeviceManager.Paths.DeviceManger.iccapture_app
    End Get
  End Property

  Public Overrides ReadOnly Property AppInstalled() As Boolean
    Get
      Return RegistryEx.Exists(Common.DeviceManager.HKey.DeviceManger.HKey_iccapture_installedFlag)
    End Get
  End Property

  Public Overrides ReadOnly Property AppInstallSilentArg() As String
    Get
      ' Passed as the command-line argument to whichever setup tryInstall picks, requesting an
      ' unattended install.
      Return "/VERYSILENT" 'http://www.jrsoftware.org/ishelp/index.php?topic=scriptcmdlnparams
    End Get
  End Property

  Public Overrides ReadOnly Property Setup_de_DE() As String
    Get
      Return Common.DeviceManager.Paths.DeviceManger.iccapture_setup_DE
    End Get
  End Property

  Public Overrides ReadOnly Property Setup_en_EN() As String
    Get
      Return Common.DeviceManager.Paths.DeviceManger.iccapture_setup_EN
    End Get
  End Property


End Class
End Namespace
