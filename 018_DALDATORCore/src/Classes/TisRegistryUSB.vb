' Passes a USB registry key string straight through to UsbRegistry.
Namespace Classes
Public Class TisRegistryUSB
    Inherits UsbRegistry

    Public Sub New(ByVal hkey_usb As String)
        MyBase.New(hkey_usb)

    End Sub

End Class '{TisRegistryUSB}
End Namespace
