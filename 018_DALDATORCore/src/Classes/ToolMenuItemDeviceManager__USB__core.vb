' Abstract base for menu items tied to one USB device. It passes the device's DeviceManager to the
' base, stores the device, exposes it read-only as USB and clears it on Dispose. A Nothing device
' throws in the constructor.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManager__USB__core
    Inherits ToolMenuItemDeviceManagercore

    Private _usb As INTERFACEs.IUSB

    Sub New(usbDevice As INTERFACEs.IUSB)
        MyBase.New(usbDevice.DeviceManager)

        _usb = usbDevice
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        _usb = Nothing
    End Sub

    Public ReadOnly Property USB As INTERFACEs.IUSB
        Get
            Return _usb
        End Get
    End Property
End Class
End Namespace
