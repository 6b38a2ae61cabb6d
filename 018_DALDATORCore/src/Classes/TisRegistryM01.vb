' Interface-01 key, resolved by the same lookup as M00 over its own fixed path, adding the
' resolved key's FriendlyName value.
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
Public Class TisRegistryM01
    Inherits TisRegistryM0x

    Public Sub New(ByVal hkey_usb As String)
        MyBase.New(hkey_usb, "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_199E&PID_8002&MI_01")
    End Sub

#Region " Public's "

    ReadOnly Property FriendlyName() As String
        Get
            Return getValue("FriendlyName")
        End Get
    End Property

#End Region

End Class
End Namespace
