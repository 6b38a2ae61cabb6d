' Holds the registry wrappers for a device with a parent USB key and two interface keys, M00 and
' M01, each with a driver-info wrapper. RegUSB picks the key that stands for the device: M01 when
' its driver is installed, then M00, else the base class's USB key. All six wrappers are created
' in the constructor and disposed after the base.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class TisRegistries
    Inherits UsbRegistries


    Public Sub New(ByVal hkey_usb As String, ByVal hkeyExists As Boolean)
        MyBase.New(hkey_usb, hkeyExists)
        ' All three wrappers start from the same parent key; M00 and M01 resolve their own key
        ' paths from it whenever HKey is read.
        _regUXB = New TisRegistryUSB(hkey_usb)
        _regM00 = New TisRegistryM00(hkey_usb)
        _regM01 = New TisRegistryM01(hkey_usb)
        ' The driver-info wrappers are built through the properties, so the fields above must be
        ' set first.
        _regUxbDriverInfo = New UsbRegistryDriverInfo(RegUXB, UsbRegistrycore.HKeySource.DriverInfo)
        _regM00DriverInfo = New UsbRegistryDriverInfo(RegM00, UsbRegistrycore.HKeySource.DriverInfo)
        _regM01DriverInfo = New UsbRegistryDriverInfo(RegM01, UsbRegistrycore.HKeySource.DriverInfo)
    End Sub


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Each field is disposed and then set to Nothing, so the properties return Nothing after
        ' disposal.
        _regUXB.Dispose() : _regUXB = Nothing
        _regM00.Dispose() : _regM00 = Nothing
        _regM01.Dispose() : _regM01 = Nothing
        _regUxbDriverInfo.Dispose() : _regUxbDriverInfo = Nothing
        _regM00DriverInfo.Dispose() : _regM00DriverInfo = Nothing
        _regM01DriverInfo.Dispose() : _regM01DriverInfo = Nothing
    End Sub


#Region " Public's "

    Public Overrides ReadOnly Property RegUSB() As UsbRegistry
        Get
            ' M01 is tried before M00, so when both drivers count as installed, M01 is returned.
            If Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(RegM01) Then
                Return RegM01
            End If
            If Common.DeviceManager.Functions.DeviceManger.UsbDriverInstalled(RegM00) Then
                Return RegM00
            End If
            Return MyBase.RegUSB
        End Get
    End Property

    Public Overridable ReadOnly Property RegUXB() As TisRegistryUSB
        Get
            Return _regUXB
        End Get
    End Property

    Public Overridable ReadOnly Property RegM00() As TisRegistryM00
        Get
            Return _regM00
        End Get
    End Property

    Public Overridable ReadOnly Property RegM01() As TisRegistryM01
        Get
            Return _regM01
        End Get
    End Property

    Public ReadOnly Property RegUXBDriverInfo() As UsbRegistryDriverInfo
        Get
            Return _regUxbDriverInfo
        End Get
    End Property

    Public ReadOnly Property RegM00DriverInfo() As UsbRegistryDriverInfo
        Get
            Return _regM00DriverInfo
        End Get
    End Property

    Public ReadOnly Property RegM01DriverInfo() As UsbRegistryDriverInfo
        Get
            Return _regM01DriverInfo
        End Get
    End Property

#End Region


#Region " Privates "

    Private _regUXB As TisRegistryUSB
    Private _regM00 As TisRegistryM00
    Private _regM01 As TisRegistryM01
    Private _regUxbDriverInfo As UsbRegistryDriverInfo
    Private _regM00DriverInfo As UsbRegistryDriverInfo
    Private _regM01DriverInfo As UsbRegistryDriverInfo


#End Region


End Class
End Namespace
