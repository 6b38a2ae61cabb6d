' Menu item that updates one USB device with one chosen driver package. The constructor stores the
' package and then forces a language pass, because the caption and tooltip come from the package.
' SetState later shows the status of non-setup packages, and FunctionMethod asks the user to
' confirm before calling the device's Devcon update.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.MyCore
Imports System.Drawing

Namespace Classes
Public Class ToolMenuItemDeviceManager__USB__UpdateByDriverPackage
    Inherits ToolMenuItemDeviceManager__USB__core

    Public Sub New(ByVal usb As IUSB, ByVal driverPackage As IDriverPackage)
        MyBase.New(usb)
        Me.Image = DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_setup_16
        _driverPackage = driverPackage
        PerformLanguageChanged()
    End Sub
    Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)
        Dim [Text] As String
        Dim ToolTipText As String
        ' Without a package, the caption is a fixed placeholder and the tooltip is Nothing.
        ' Otherwise the caption is the package's ToString, which no language lookup changes.
        If _driverPackage Is Nothing Then
            [Text] = "<driver=null>"
            ToolTipText = Nothing
        Else
            [Text] = _driverPackage.ToString()
            ToolTipText = "Updates this USB device using this driver package"
        End If
        If e.Language IsNot Nothing Then
            [Text] = [Text]
            ToolTipText = e.Language.Get(TranslateDeviceManager.menu_USB_UpdateByDriverPackage_ToolTipText, ToolTipText)
        End If
        Me.Text = [Text]
        SetToolTipText(ToolTipText)
        ' Kept so SetState can restore the normal tooltip after a status message has replaced it.
        _toolTipText = ToolTipText
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        _driverPackage = Nothing
    End Sub
    Protected Overrides Sub SetState()
        MyBase.SetState()
        ' Setup packages keep the setup icon. For other packages the icon becomes the package's
        ' status image, and unless that is the ok image, the status message replaces the tooltip.
        ' A tooltip is reset only when it differs from the current one.
        If _driverPackage IsNot Nothing AndAlso Not _driverPackage.IsSetupPackage Then
            Me.Image = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.GetNotifyImageFrom(_driverPackage, False)
            If Me.Image Is DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_ok_16 Then
                If ToolTipText <> _toolTipText Then SetToolTipText(_toolTipText)
            Else
                Dim NotifyMessage As String = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.GetNotifyMessageFrom(_driverPackage, False)
                If ToolTipText <> NotifyMessage Then SetToolTipText(NotifyMessage)
            End If
        End If
    End Sub
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If Me.USB Is Nothing Then Return False
            If Not Me.USB.Presented Then Return False
            If _driverPackage Is Nothing Then Return False
            Return True
        End Get
    End Property
    Public Overrides Function FunctionMethod() As Boolean
        Dim Msg_UpdateUsing As String : Msg_UpdateUsing = "{0} will be updated using{1}"
        Dim Msg_Continue As String : Msg_Continue = "Continue"
        If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
            Msg_UpdateUsing = DeviceManager.Language.Get(TranslateDeviceManager.Msg_UpdateUsing, Msg_UpdateUsing)
            Msg_Continue = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Continue, Msg_Continue)
        End If
        ' The space after each placeholder is removed because the arguments already carry blank
        ' lines. Example with device A and package P: A in quotes, a blank line, "will be updated
        ' using", a blank line, P in quotes.
        Msg_UpdateUsing = Msg_UpdateUsing.Replace("{0} ", "{0}").Replace("{1} ", "{1}")
        Msg_UpdateUsing = String.Format(Msg_UpdateUsing, """" & Me.USB.ToString() & """" & vbNewLine & vbNewLine, vbNewLine & vbNewLine & """" & _driverPackage.ToString() & """")
        Msg_Continue &= "?"
        ' Any answer other than Yes returns False and changes nothing.
        If DeviceManager.ShowMessage(String.Format("{0}{1}{1}{2}", Msg_UpdateUsing, vbNewLine, Msg_Continue), MsgBoxStyle.Question) <> DialogResult.Yes Then
            Return False
        End If
        DeviceManager.Devcon.TryShowMessage(Me.USB, Me.USB.DevconUpdateByDriverPackage(_driverPackage))
        Return True
    End Function

    Private _driverPackage As IDriverPackage
    Private _toolTipText As String
End Class
End Namespace
