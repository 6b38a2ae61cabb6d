' Menu item bound to F5 that refreshes the device manager and forces its items to be rebuilt. It
' is enabled whenever a device manager is present, and it returns False after running.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ToolMenuItemDeviceManager__Refresh
    Inherits ToolMenuItemDeviceManagercore

    Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        Image = Common.DeviceManager.Images.DeviceManger.Image_refresh_16
        SetShortCutKeys(Keys.F5)
    End Sub

    Protected Overrides Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        MyBase.OnLanguageChanged(e)

        Dim defaultText As String = "Refresh"
        Dim defaultToolTipText As String = "Refreshs device manager"

        If e.Language IsNot Nothing Then
            defaultText = e.Language.Get(Enums.TranslateDeviceManager.menu_Refresh, defaultText)
            defaultToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_Refresh_ToolTipText, defaultToolTipText)
        End If

        Text = defaultText
        SetToolTipText(defaultToolTipText)
    End Sub

    Public Overrides ReadOnly Property FunctionEnabled As Boolean
        Get
            If DeviceManager Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Overrides Function FunctionMethod() As Boolean
        ' The force request is made before Refresh, so the Refresh call that follows is the next
        ' refresh it applies to.
        DeviceManager.ForceItemsRefreshByNextDeviceManagerRefresh()
        DeviceManager.Refresh()
        Return False
    End Function
End Class
End Namespace
