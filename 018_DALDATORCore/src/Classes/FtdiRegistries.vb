' Locates the registry keys of an FTDI device: the USB bus key handled by the base class, plus a
' serial-port key and its port-settings key, each with two candidate locations built from the
' device's PID and serial number. Read-only properties choose between the candidates at call time,
' preferring the second location whenever its key exists. RegUSB reports the port key once its
' driver is installed. Driver-info wrappers are kept for the bus key and for both port locations,
' and every wrapper is released on Dispose.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
Public Class FtdiRegistries
    Inherits UsbRegistries


    Public Sub New(ByVal hkey_usb As String, ByVal hkeyExists As Boolean, ByVal ftdiUsb As IUSB)
        MyBase.New(hkey_usb, hkeyExists)
        ' Each format string gets the PID as {0} and the serial number as {1}. Both positions are
        ' built up front, so later lookups only test which key exists.
        _regPORT__pos1 = New FtdiRegistryPORT(String.Format(Common.DeviceManager.HKey.DeviceManger.HKey_USB_FTDIPORT__pos1, ftdiUsb.PID, ftdiUsb.SNo))
        _regPORT__pos2 = New FtdiRegistryPORT(String.Format(Common.DeviceManager.HKey.DeviceManger.HKey_USB_FTDIPORT__pos2, ftdiUsb.PID, ftdiUsb.SNo))
        _regPortSettings__pos1 = New FtdiRegistryPortSettings(String.Format(Common.DeviceManager.HKey.DeviceManger.HKey_USB_FTDIPORT_settings__pos1, ftdiUsb.PID, ftdiUsb.SNo))
        _regPortSettings__pos2 = New FtdiRegistryPortSettings(String.Format(Common.DeviceManager.HKey.DeviceManger.HKey_USB_FTDIPORT_settings__pos2, ftdiUsb.PID, ftdiUsb.SNo))
        ' RegBUS reads MyBase.RegUSB, so the base constructor must already have run. The port
        ' driver-info objects below need the port fields assigned first.
        _regBussDriverInfo = New UsbRegistryDriverInfo(RegBUS, UsbRegistrycore.HKeySource.DriverInfo)
        _regPortDriverInfo__pos1 = New UsbRegistryDriverInfo(_regPORT__pos1, UsbRegistrycore.HKeySource.DriverInfo)
        _regPortDriverInfo__pos2 = New UsbRegistryDriverInfo(_regPORT__pos2, UsbRegistrycore.HKeySource.DriverInfo)
    End Sub


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base disposal runs first, then each wrapper created in the constructor is released
        ' through ObjectEx.Dispose.
        MyBase.Dispose(disposing)
        ObjectEx.Dispose(_regPORT__pos1, True)
        ObjectEx.Dispose(_regPORT__pos2, True)
        ObjectEx.Dispose(_regPortSettings__pos1, True)
        ObjectEx.Dispose(_regPortSettings__pos2, True)
        ObjectEx.Dispose(_regBussDriverInfo, True)
        ObjectEx.Dispose(_regPortDriverInfo__pos1, True)
        ObjectEx.Dispose(_regPortDriverInfo__pos2, True)
    End Sub


#Region " Public's "

    Public Overrides ReadOnly Property RegUSB() As UsbRegistry
        Get
            ' When the port driver counts as installed, the port key stands for the device.
            ' Otherwise the base bus key is returned, the same one RegBUS gives.
            If Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(RegPORT) Then
                Return RegPORT
            End If
            Return MyBase.RegUSB
        End Get
    End Property

    Public ReadOnly Property RegPortDriverInfo() As UsbRegistryDriverInfo
        Get
            ' Chosen on the driver-info objects' own HKeyExists, independently of RegPORT. pos1 is
            ' the fallback even when its key does not exist either.
            If _regPortDriverInfo__pos2.HKeyExists Then
                Return _regPortDriverInfo__pos2
            End If
            Return _regPortDriverInfo__pos1
        End Get
    End Property

    Public ReadOnly Property RegBUS() As UsbRegistry
        Get
            Return MyBase.RegUSB
        End Get
    End Property

    Public ReadOnly Property RegBusDriverInfo() As UsbRegistryDriverInfo
        Get
            Return _regBussDriverInfo
        End Get
    End Property

    Public Overridable ReadOnly Property RegPORT() As FtdiRegistryPORT
        Get
            ' pos2 wins whenever its key exists. Otherwise pos1 is returned without checking that
            ' it exists, so callers must test HKeyExists themselves.
            If _regPORT__pos2.HKeyExists Then
                Return _regPORT__pos2
            End If
            Return _regPORT__pos1
        End Get
    End Property

    Public Overridable ReadOnly Property RegPortSettings() As FtdiRegistryPortSettings
        Get
            ' Same preference as RegPORT. The latency label binder tests HKeyExists on the result
            ' to show <NOT INSTALLED>.
            If _regPortSettings__pos2.HKeyExists Then
                Return _regPortSettings__pos2
            End If
            Return _regPortSettings__pos1
        End Get
    End Property

#End Region


#Region " Privates "

    Private _regPORT__pos1 As FtdiRegistryPORT
    Private _regPortSettings__pos1 As FtdiRegistryPortSettings
    Private _regPORT__pos2 As FtdiRegistryPORT
    Private _regPortSettings__pos2 As FtdiRegistryPortSettings
    ''' <summary>
    ''' These two are Friend, so other code in the assembly can reach a specific port position
    ''' directly.
    ''' </summary>
    Friend _regPortDriverInfo__pos1 As UsbRegistryDriverInfo
    Friend _regPortDriverInfo__pos2 As UsbRegistryDriverInfo
    Private _regBussDriverInfo As UsbRegistryDriverInfo


#End Region

End Class
End Namespace
