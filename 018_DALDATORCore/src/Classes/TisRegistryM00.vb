' Interface-00 key; this fixed path is where TisRegistryM0x searches for the instance subkey.
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
Public Class TisRegistryM00
    Inherits TisRegistryM0x

    Public Sub New(ByVal hkey_usb As String)
        MyBase.New(hkey_usb, "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_199E&PID_8002&MI_00")
    End Sub
End Class
End Namespace
