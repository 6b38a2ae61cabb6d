' Menu item that uninstalls every USB device in the device manager's list after a confirmation
' that lists them. FunctionEnabled requires a non-empty list. FunctionMethod builds the message
' and returns False unless the user answers Yes; otherwise it passes the DevconRemove result to
' the Devcon member's TryShowMessage.
Option Strict Off

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore
Imports System.Drawing

Namespace Classes
Public Class ToolMenuItemDeviceManager__USBs__Remove
    Inherits ToolMenuItemDeviceManagercore
    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)
        Dim [Text] As String : [Text] = "Uninstall all USB devices"
        Dim ToolTipText As String : ToolTipText = "Uninstalls all USB devices"
        If e.Language IsNot Nothing Then
            [Text] = e.Language.Get(TranslateDeviceManager.menu_USBs_Remove, [Text])
            ToolTipText = e.Language.Get(TranslateDeviceManager.menu_USBs_Remove_ToolTipText, ToolTipText)
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
    End Sub
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.USBs Is Nothing Then Return False
            If DeviceManager.USBs.Count = 0 Then Return False
            Return True
        End Get
    End Property
    Public Overrides Function FunctionMethod() As Boolean
        ' Starts as Nothing, which VB string concatenation treats as empty. Each device name is
        ' quoted on its own line, and a blank line ends the list.
        Dim USBs As String = Nothing
        If DeviceManager.USBs.Count > 0 Then
            For Each item As IT In DeviceManager.USBs
                USBs &= """" & item.ToString() & """" & vbNewLine
            Next
            USBs &= vbNewLine
        End If
        Dim Msg_Uninstall As String : Msg_Uninstall = "{0} will be uninstalled"
        Dim Msg_Continue As String : Msg_Continue = "Continue"
        If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
            Msg_Uninstall = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Uninstall, Msg_Uninstall)
            Msg_Continue = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Continue, Msg_Continue)
        End If
        ' The space after the placeholder is dropped because the list already ends with a blank
        ' line. Example with devices A and B: A and B quoted on two lines, a blank line, "will be
        ' uninstalled", then a blank line and "Continue?".
        Msg_Uninstall = Msg_Uninstall.Replace("{0} ", "{0}")
        Msg_Uninstall = String.Format(Msg_Uninstall, USBs)
        Msg_Continue &= "?"
        If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", Msg_Uninstall, vbNewLine, Msg_Continue), MsgBoxStyle.Question) <> DialogResult.Yes Then
            Return False
        End If
        ' Runs only after a Yes, and True is returned whatever the removal reports.
        DeviceManager.Devcon.TryShowMessage(DeviceManager.USBs.DevconRemove)
        Return True
    End Function
End Class
End Namespace
