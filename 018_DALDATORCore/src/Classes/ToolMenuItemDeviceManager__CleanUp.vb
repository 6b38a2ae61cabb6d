' Menu item that uninstalls every listed USB device and installed driver package in one step,
' after a confirmation that lists them all. FunctionEnabled requires both the Devcon and DPInst
' wrappers to support UninstallAll and at least one of the two lists to be non-empty.
' FunctionMethod builds the list, asks for confirmation, calls DeviceManager.CleanUp and passes
' the response to the wrapper that produced it.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace Classes
Public Class ToolMenuItemDeviceManager__CleanUp
    Inherits ToolMenuItemDeviceManagercore

    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)

        Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Uninstall all USB devices and driver packages"
        Dim defaultToolTipText As String = "Uninstalls all found USB devices and installed drivers"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_CleanUp, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_CleanUp_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False

            ElseIf DeviceManager.Devcon Is Nothing Then
                Return False

            ElseIf DeviceManager.Devcon.IsSupported(Enums.ExeWrapperOperationMode.UninstallAll) = False Then
                Return False

            ElseIf DeviceManager.DPInst Is Nothing Then
                Return False

            ElseIf DeviceManager.DPInst.IsSupported(Enums.ExeWrapperOperationMode.UninstallAll) = False Then
                Return False

            ElseIf DeviceManager.USBs Is Nothing OrElse DeviceManager.DriverPackages__installed Is Nothing Then
                Return False

            ElseIf DeviceManager.USBs.Count = 0 AndAlso DeviceManager.DriverPackages__installed.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' The string starts as Nothing, which VB concatenation treats as empty. Each entry is
        ' quoted on its own line, and each non-empty group ends with a blank line; for example,
        ' USBs A and B give "A", "B" and then an empty line.
        Dim str As String = Nothing
        If DeviceManager.USBs.Count > 0 Then
            For Each usb__dev In DeviceManager.USBs
                str &= """" & usb__dev.ToString & """" & vbNewLine
            Next
            str &= vbNewLine
        End If

        If DeviceManager.DriverPackages__installed.Count > 0 Then
            For Each usb__dev In DeviceManager.DriverPackages__installed
                str &= """" & usb__dev.ToString & """" & vbNewLine
            Next
            str &= vbNewLine
        End If

        Dim msg = "{0} will be uninstalled"
        Dim cnt = "Continue"
        If DeviceManager IsNot Nothing Then
            If DeviceManager.Language IsNot Nothing Then
                msg = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Uninstall, msg)
                cnt = DeviceManager.Language.Get(TranslateDeviceManager.Msg_Continue, cnt)
            End If
        End If
        ' The list already ends in line breaks, so the space after the placeholder is dropped:
        ' "{0} will be uninstalled" becomes the list followed directly by "will be uninstalled".
        msg = msg.Replace("{0} ", "{0}")
        msg = System.String.Format(msg, str)
        cnt &= "?"
        ' Any answer other than Yes returns False before anything is uninstalled.
        If DeviceManager.ShowMessage($"{msg}{vbNewLine}{vbNewLine}{cnt}", MsgBoxStyle.Question) <> Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        Dim response = DeviceManager.CleanUp()
        ' The response is shown by the wrapper type that produced it. Other wrapper types show no
        ' message, and True is returned either way.
        Select Case response.WrapperType
            Case ExeWrapperType.Devcon : DeviceManager.Devcon.TryShowMessage(response)
            Case ExeWrapperType.DPInst : DeviceManager.DPInst.TryShowMessage(response)
        End Select
        Return True
    End Function
End Class
End Namespace
