' Provides the menu item that uninstalls every installed driver package at once. FunctionEnabled
' needs a device manager, its DPInst and an installed-package collection, and then reads that
' collection's count through DPInst.DeviceManager. FunctionMethod lists each package in a
' confirmation message. Only when the user answers Yes does it evaluate
' DriverPackages__installed.DPInstRemoveDriverPackages and hand the result to
' DPInst.TryShowMessage.
Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackages__installed__Remove
    Inherits ToolMenuItemDeviceManagercore

    Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = Common.DeviceManager.Images.DeviceManger.Image_remove_16
    End Sub


#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' Default values
        Dim txt As String = "Uninstall all drivers packages"
        Dim toolTipText As String = "Uninstalls all installed packages"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackages_inst_remove, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackages_inst_remove_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.DPInst Is Nothing Then Return False
            If DeviceManager.DriverPackages__installed Is Nothing Then
                Return False
            End If
            ' The item is enabled only when there is more than one package. With exactly one
            ' installed package the property returns False, even though the list is not empty.
            Return DeviceManager.DPInst.DeviceManager.DriverPackages__installed.Count > 1
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' --------------------------------------------------------------------------------
        ' drivername 1
        ' drivername 2
        ' drivername 3
        '  
        ' {0} will be uninstalled
        ' Continue
        ' --------------------------------------------------------------------------------
        Dim msg As String = Nothing

        ' msg starts as Nothing, which String.Concat treats as empty. Each package adds its quoted
        ' name and a line break, so packages A and B give "A", newline, "B", newline, and the step
        ' after the loop appends the blank line.
        For Each drvPackage As INTERFACEs.IDriverPackage In DeviceManager.DriverPackages__installed
            msg = String.Concat(msg, """", drvPackage.ToString, """", vbNewLine)
        Next
        msg = String.Concat(msg, vbNewLine)

        Dim msg_Driver As String = "{0} will be uninstalled"
        Dim msg_Continue As String = "Continue"

        If Not DeviceManager Is Nothing Then
            If Not DeviceManager.Language Is Nothing Then
                msg_Driver = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_Uninstall, msg_Driver)
                msg_Continue = DeviceManager.Language.[Get](Enums.TranslateDeviceManager.Msg_Continue, msg_Continue)
            End If
        End If

        ' The listed names already end in line breaks, so the space after {0} is removed before
        ' the list is substituted.
        msg_Driver = msg_Driver.Replace("{0} ", "{0}")
        msg_Driver = String.Format(msg_Driver, msg)
        msg_Continue = String.Format("{0}?", msg_Continue)

        If DeviceManager.ShowMessage( _
        String.Format("{0}{1}{1}{2}", msg_Driver, vbNewLine, msg_Continue), MsgBoxStyle.Question) <> DialogResult.Yes _
        Then Return False

        ' Uninstalls driver packages

        DeviceManager.DPInst.TryShowMessage( _
        DeviceManager.DriverPackages__installed.DPInstRemoveDriverPackages)

        ' True is returned regardless of the outcome reported by TryShowMessage.
        Return True
    End Function

End Class
End Namespace
