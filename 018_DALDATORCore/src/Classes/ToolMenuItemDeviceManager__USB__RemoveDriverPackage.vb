' Reuses the remove item for installed driver packages on a USB device. It passes Nothing to the
' base constructor, then takes the manager from the USB device and applies the language itself.
' Before each base state update, the package to remove is reloaded from the device's currently
' installed driver package, so the item follows driver changes.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager

Namespace Classes
    Public Class ToolMenuItemDeviceManager__USB__RemoveDriverPackage
        Inherits ToolMenuItemDeviceManager__DriverPackage__installed__Remove

        Private _usb As IUSB

        Public Sub New(ByVal usb As IUSB)
            ' The base receives no manager, so _deviceManager and the language are set here once
            ' the USB device is known.
            MyBase.New(Nothing)
            _deviceManager = usb.DeviceManager
            _usb = usb
            Me.Image = Images.DeviceManger.Image_remove_16
            If _deviceManager Is Nothing = False Then SetLanguage(_deviceManager.Language)
        End Sub

#Region "dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            'objects
            _usb = Nothing
        End Sub

#End Region

#Region "functions"
        Protected Overrides Sub SetState()
            ' Without a USB device the base SetState is skipped entirely.
            If _usb Is Nothing Then Exit Sub
            ' The package is read again on every state update, so the base works with the driver
            ' currently installed.
            _driverPackage = _usb.InstalledDriverPackage
            MyBase.SetState()
        End Sub

        Protected Overrides Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
            ' The base handler runs first, and the USB-specific text set below replaces whatever
            ' it set.
            MyBase.OnLanguageChanged(e)
            'Daten setzen
            Dim tText As String = "Uninstall used driver package"
            Dim tToolTipText As String = "Uninstalls used driver package"
            If e.Language Is Nothing = False Then
                tText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_RemoveDriverPackage, tText)
                tToolTipText = e.Language.Get(Enums.TranslateDeviceManager.menu_USB_RemoveDriverPackage_ToolTipText, tToolTipText)
            End If
            Me.Text = tText
            SetToolTipText(tToolTipText)
        End Sub
#End Region

    End Class
End Namespace
