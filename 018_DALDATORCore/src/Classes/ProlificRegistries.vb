' Locates the registry keys of a Prolific device: the base class's USB key, plus the device's key
' under VID_067B and its Device Parameters subkey, both built from the device's PID and serial
' number. RegUSB reports the device key once its driver is installed, otherwise the base key.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class ProlificRegistries
    Inherits UsbRegistries


    Public Sub New(ByVal hkey_usb As String, ByVal hkeyExists As Boolean, ByVal prolificUsb As IUSB)
        MyBase.New(hkey_usb, hkeyExists)
        ' Example: PID ABCD and serial X1 give ...\Enum\USB\VID_067B&PID_ABCD\X1; the parameters
        ' key appends \Device Parameters.
        _regPORT = New ProlificRegistryPORT(String.Format("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_067B&PID_{0}\{1}", prolificUsb.PID, prolificUsb.SNo))
        _regDeviceParameters = New ProlificRegistryDeviceParameters(String.Format("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_067B&PID_{0}\{1}\Device Parameters", prolificUsb.PID, prolificUsb.SNo))
    End Sub


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Base disposal runs first, then the two wrappers created in the constructor are released.
        ObjectEx.Dispose(_regPORT, True)
        ObjectEx.Dispose(_regDeviceParameters, True)
    End Sub


#Region " Public's "

    Public Overrides ReadOnly Property RegUSB() As UsbRegistry
        Get
            If Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(RegPORT) Then
                Return RegPORT
            End If
            Return MyBase.RegUSB
        End Get
    End Property

    Public Overridable ReadOnly Property RegPORT() As ProlificRegistryPORT
        Get
            Return _regPORT
        End Get
    End Property

    Public Overridable ReadOnly Property RegDeviceParameters() As ProlificRegistryDeviceParameters
        Get
            Return _regDeviceParameters
        End Get
    End Property

#End Region


#Region " Privates "

    Private _regPORT As ProlificRegistryPORT
    Private _regDeviceParameters As ProlificRegistryDeviceParameters


#End Region


End Class
End Namespace
