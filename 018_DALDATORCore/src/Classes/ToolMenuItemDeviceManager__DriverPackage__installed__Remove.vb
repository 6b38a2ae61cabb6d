' Provides the menu item that uninstalls the single driver package it was built for.
' FunctionEnabled requires that package, a device manager and a DPInst that supports the Remove
' command. FunctionMethod first asks the user to confirm with a localized question message. Only
' on Yes does it evaluate DPInstRemoveDriverPackage on the package and pass the package and that
' result to DPInst.TryShowMessage.
Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__installed__Remove
        Inherits ToolMenuItemDeviceManager__Driver__core

    Sub New(ByVal driverPackage As INTERFACEs.IDriverPackage)
        MyBase.New(driverPackage)
        Me.Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim txt As String = "Uninstall this driver package"
        Dim toolTipText As String = "Uninstalls this installed driver package"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackage_remove, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackage_remove_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If Me.DriverPackage Is Nothing Then Return False
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.DPInst Is Nothing Then Return False
            If Not DeviceManager.DPInst.IsSupported(INTERFACEs.TCommand.Remove) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' --------------------------------------------------------------------------------
        ' Uninstall driver package
        ' "driverpackagename"
        ' 
        ' {0} will be uninstalled
        ' Continue
        ' --------------------------------------------------------------------------------
        Dim msg As String = String.Concat("""", Me.DriverPackage.ToString, """", vbNewLine, vbNewLine)
        Dim msg_Driver As String = "{0} will be uninstalled"
        Dim msg_Continue As String = "Continue"

        If Not DeviceManager Is Nothing Then
            If Not DeviceManager.Language Is Nothing Then
                msg_Driver = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_Uninstall, msg_Driver)
                msg_Continue = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_Continue, msg_Continue)
            End If
        End If

        ' msg already ends with two line breaks, so the space after the placeholder is dropped.
        ' For a package named Pump, msg is the quoted name plus two newlines and the template
        ' becomes "{0}will be uninstalled". The final text is the quoted name, a blank line, "will
        ' be uninstalled", a blank line, then "Continue?".
        msg_Driver = msg_Driver.Replace("{0} ", "{0}")
        msg_Driver = String.Format(msg_Driver, msg)
        msg_Continue = String.Format("{0}?", msg_Continue)

        ' Any answer other than Yes returns False without removing anything.
        If DeviceManager.ShowMessage( _
        String.Format("{0}{1}{1}{2}", msg_Driver, vbNewLine, msg_Continue), MsgBoxStyle.Question) <> DialogResult.Yes _
        Then Return False

        ' uninstalls driver package
        DeviceManager.DPInst.TryShowMessage( _
        Me.DriverPackage, Me.DriverPackage.DPInstRemoveDriverPackage)

        ' Returns True even when removal fails, since the result of TryShowMessage is ignored.
        Return True
    End Function

End Class
End Namespace
