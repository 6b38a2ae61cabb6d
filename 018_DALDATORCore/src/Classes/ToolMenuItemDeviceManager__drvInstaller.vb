' Menu entry that puts the device manager into drvInstaller mode. It is usable only when a device
' manager exists and that mode is not already active.
Option Strict On
Option Explicit On

Namespace Classes
Public Class ToolMenuItemDeviceManager__drvInstaller
  Inherits ToolMenuItemDeviceManagercore

  Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
    MyBase.New(deviceManager)
    Me.Image = CType(Common.DeviceManager.Images.DeviceManger.Image_setup_16, System.Drawing.Image)
  End Sub

  ''' <summary>
  ''' The caption and tool tip fall back to English when the event carries no language, and they are
  ''' set before the base handler runs.
  ''' </summary>
  Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
    Dim _text As String = "Driver Installation Wizard"
    Dim _ToolTip As String = "Driver Installation Wizard"

    If Not e.Language Is Nothing Then
      _text = e.Language.Get(Enums.TranslateDeviceManager.drvInstaller, _text)
      _ToolTip = e.Language.Get(Enums.TranslateDeviceManager.drvInstaller_ToolTipText, _ToolTip)
    End If
    Text = _text
    Me.SetToolTipText(_ToolTip)
    MyBase.OnLanguageChanged(e)
  End Sub
  Public Overrides ReadOnly Property FunctionEnabled() As Boolean
    Get
      If Me.DeviceManager Is Nothing Then Return False
      ' Disabled while the wizard mode is already active, so it cannot be requested twice.
      If Me.DeviceManager.OpMode = Enums.DeviceManagerOpMode.drvInstaller Then Return False
      Return True
    End Get
  End Property

  Public Overrides Function FunctionMethod() As Boolean
    Me.DeviceManager.innerOpMode__4DeviceManager = Enums.DeviceManagerOpMode.drvInstaller
    Return False
  End Function

End Class
End Namespace
