' Menu item that installs every setup driver package through the device manager's DPInst member
' and reports the outcome through TryShowMessage. FunctionEnabled allows the click only after a
' chain of checks, and OnLanguageChanged swaps in the translated caption and tooltip when a
' language is present.
Option Strict Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore
Imports DPInst.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackages__setup__install
    Inherits ToolMenuItemDeviceManagercore
    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_setup_16
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        Dim Text As String : Text = "Install all BelriLor driver packages"
        Dim ToolTipText As String : ToolTipText = "Installs all BelriLor driver packages"
        If e.Language IsNot Nothing Then
            Text = e.Language.Get(TranslateDeviceManager.menu_DriverPackages_setup_install, Text)
            ToolTipText = e.Language.Get(TranslateDeviceManager.menu_DriverPackages_setup_install_ToolTipText, ToolTipText)
        End If
        Me.Text = Text
        SetToolTipText(ToolTipText)
        MyBase.OnLanguageChanged(e)
    End Sub
    ''' <summary>
    ''' The checks run in order, so each later step can dereference what an earlier step proved
    ''' non-null. The item is disabled when DPInst lacks the setup-package install mode or when the
    ''' setup list reached through DPInst has no items.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.DPInst Is Nothing Then Return False
            If Not DeviceManager.DPInst.IsSupported(DPInst.IDPInst.DPInstInstallMode.DPINST_INSTALLMODE_SELECT_DRIVERPACKAGES__SETUP) Then Return False
            If DeviceManager.DriverPackages__setup Is Nothing Then Return False
            If DeviceManager.DPInst.DeviceManager.DriverPackages__setup.Count = 0 Then Return False
            Return True
        End Get
    End Property
    Public Overrides Function FunctionMethod() As Boolean
        ' The install result goes straight to TryShowMessage, and True is returned whatever that
        ' result is.
        DeviceManager.DPInst.TryShowMessage(DeviceManager.DriverPackages__setup.DPInstInstallDriverPackages(True))
        Return True
    End Function
End Class
End Namespace
