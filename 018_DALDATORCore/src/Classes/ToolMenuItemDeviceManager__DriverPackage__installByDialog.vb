' Provides the menu item that installs a driver package picked from a folder dialog. It is enabled
' only when the device manager has a DPInst that supports the Add command. When clicked,
' DriverPackages__setup.DPInstInstallDriverPackageByFolderBrowserDialog is evaluated and its
' result is handed to DPInst.TryShowMessage.
Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__installByDialog
    Inherits ToolMenuItemDeviceManagercore

    Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Me.Image = Common.DeviceManager.Images.DeviceManger.Image_open_16
    End Sub

#Region "ILanguageChanged"

    Protected Overrides Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' These are English defaults. When a language is set, each is replaced by Language.Get,
        ' which receives the default together with the translation key.
        Dim txt As String = "Install a driver package from folder"
        Dim toolTipText As String = "Installs a driver package from folder"

        If Not e.Language Is Nothing Then
            txt = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackage_install, txt)
            toolTipText = e.Language.[Get](Enums.TranslateDeviceManager.menu_DriverPackage_install_ToolTipText, toolTipText)
        End If

        ' Text
        Me.Text = txt

        ' Tooltip text
        SetToolTipText(toolTipText)
    End Sub

#End Region

    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If DeviceManager Is Nothing Then Return False
            If DeviceManager.DPInst Is Nothing Then Return False
            If Not DeviceManager.DPInst.IsSupported(INTERFACEs.TCommand.Add) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean

        DeviceManager.DPInst.TryShowMessage( _
        DeviceManager.DriverPackages__setup.DPInstInstallDriverPackageByFolderBrowserDialog)

        ' True is returned whatever TryShowMessage reports, because its result is discarded.
        Return True
    End Function

End Class
End Namespace
