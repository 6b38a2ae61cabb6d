' Menu item that updates all USB devices with the best-matching driver packages through the device
' manager's Devcon member. FunctionEnabled needs the USB list and Devcon support for the
' best-match install mode, but not a non-empty list. FunctionMethod asks the user to confirm only
' when devices are listed, then calls DevconUpdateUSBs.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore

Namespace Classes
Public Class ToolMenuItemDeviceManager__USBs__UpdateByBestDriverPackage
    Inherits ToolMenuItemDeviceManagercore
    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_setup_16
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)
        Dim [Text] As String : [Text] = "Install all connected USB devices"
        Dim ToolTipText As String : ToolTipText = "Installs all connected USB devices with the best found driver packages from setup and INF folder"
        If e.Language IsNot Nothing Then
            [Text] = e.Language.Get(TranslateDeviceManager.menu_USBs_UpdateByBestDriverPackage, [Text])
            ToolTipText = e.Language.Get(TranslateDeviceManager.menu_USBs_UpdateByBestDriverPackage_ToolTipText, ToolTipText)
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
    End Sub
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.USBs Is Nothing Then Return False
            If Not DeviceManager.Devcon.IsSupported(IDevcon.DevconInstallMode.DEVCON_INSTALLMODE_UPDATE_BESTMATCH_FROM_DRIVERPACKAGES_NOT__LOADED__AND__SETUP_AND__INF) Then Return False
            Return True
        End Get
    End Property
    Public Overrides Function FunctionMethod() As Boolean
        ' When the list is empty, no prompt is shown and the update call runs directly.
        If DeviceManager.USBs.Count > 0 Then
            Dim USBs As String = Nothing
            For Each item As IT In DeviceManager.USBs
                USBs &= """" & item.ToString() & """" & vbNewLine
            Next
            USBs &= vbNewLine
            Dim Msg_Update As String : Msg_Update = "{0} will be updated"
            Dim Msg_Continue As String : Msg_Continue = "Continue"
            If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
                Msg_Update = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Update, Msg_Update)
                Msg_Continue = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Continue, Msg_Continue)
            End If
            ' The message has the same shape as in the uninstall item: the quoted device list, a
            ' blank line, "will be updated", a blank line and "Continue?". The space after {0} is
            ' removed because the list already ends in a blank line.
            Msg_Update = Msg_Update.Replace("{0} ", "{0}")
            Msg_Update = String.Format(Msg_Update, USBs)
            Msg_Continue &= "?"
            ' Any answer other than Yes returns False before Devcon is called.
            If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", Msg_Update, vbNewLine, Msg_Continue), MsgBoxStyle.Question) <> DialogResult.Yes Then
                Return False
            End If
        End If
        ' The result goes to TryShowMessage, and True is returned regardless.
        DeviceManager.Devcon.TryShowMessage(DeviceManager.USBs.DevconUpdateUSBs)
        Return True
    End Function
End Class
End Namespace
