' Menu item that adds an existing driver package through a folder browser dialog offered by the
' manager's setup package collection. It is enabled only when a device manager with that
' collection exists. FunctionMethod returns whatever AddNewDriverPackageByFolderBrowserDialog
' returns.
Namespace Classes
Public Class ToolMenuItemDeviceManager__DriverPackage__setup__AddNewDriverPackage
    Inherits ToolMenuItemDeviceManagercore

    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Image = Common.DeviceManager.Images.DeviceManger.Image_add_16
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        ' These English fallbacks stay when no language is set; otherwise they are passed to
        ' Language.Get with the matching keys.
        Dim defaultText As String = "Add an existing driver package"
        Dim defaultToolTipText As String = "Copies existing driver package to the application ordner"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_AddNewDriverPackage, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_DriverPackage_setup_AddNewDriverPackage_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False

            ElseIf DeviceManager.DriverPackages__setup Is Nothing Then
                Return False
            Else

                Return True

            End If
        End Get
    End Property

    ''' <summary>
    ''' This relies on FunctionEnabled having already confirmed that DriverPackages__setup is not
    ''' Nothing; it is not checked again here.
    ''' </summary>
    Public Overrides Function FunctionMethod() As Boolean
        Return DeviceManager.DriverPackages__setup.AddNewDriverPackageByFolderBrowserDialog()
    End Function
End Class
End Namespace
