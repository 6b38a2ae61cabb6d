' Reads values from the registry keys that describe one USB device. UsbRegistry reads the device's
' own key from a fixed path. UsbRegistryDriverInfo and UsbRegistryService build their key paths
' from that key's Driver or Service value each time HKey is read. UsbRegistries takes the device
' path, creates the UsbRegistry for it, derives sNo from the last path segment, and creates the
' driver-info and service readers with a reference back to itself so they follow its RegUSB. Each
' value read first checks that the resolved key exists and throws if it does not, and disposing
' the container disposes all three readers.
Imports Microsoft.Win32

Namespace Classes

    <Diagnostics.DebuggerDisplay("{ToString}")> _
    Public MustInherit Class UsbRegistrycore : Implements INTERFACEs.IDisposableEx

#Region "Definitions..."

        ''' <summary>
        ''' Chooses which path template HKey fills from the device key. None, or any reader built
        ''' from a fixed path, uses no template.
        ''' </summary>
        Public Enum HKeySource
            None
            DriverInfo
            Service
            ServiceEnum
        End Enum

#End Region

#Region "Constructors..."
        ''' <summary>
        ''' With only a fixed path, HKey returns this string unchanged, because _reg and
        ''' _usbRegistries stay Nothing.
        ''' </summary>
        Public Sub New(ByVal hkey As String)
            _hkey = hkey
        End Sub

        ''' <summary>
        ''' The path is not stored. It is rebuilt on each HKey read from the container's current
        ''' RegUSB, so a disposed container yields a Nothing reader and falls back to _hkey.
        ''' </summary>
        Public Sub New(ByVal usbRegistries As UsbRegistries, hKeySource As HKeySource)
            _usbRegistries = usbRegistries : _hKey__source = hKeySource
        End Sub

        Public Sub New(ByVal reg As UsbRegistry, hKeySource As HKeySource)
            _reg = reg : _hKey__source = hKeySource
        End Sub
#End Region

        Private _hkey As String
        Private _reg As UsbRegistry
        Private _usbRegistries As UsbRegistries
        Private _hKey__source As HKeySource

#Region "Override"

        Public Overrides Function ToString() As String
            ' HKey is evaluated twice here, once by HKeyExists and once for the return value.
            If Me.HKeyExists Then Return Me.HKey Else Return "Registry <HKey> Not Found"
        End Function

#End Region

#Region "Implements IDisposableEx..."
        Private _isDisposed As Boolean
        Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property

        ''' <summary>
        ''' Only the disposing path clears references. _isDisposed is set in both cases, so later
        ''' calls skip the clearing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    _hkey = Nothing : _hKey__source = Classes.UsbRegistrycore.HKeySource.None
                    _reg = Nothing : _usbRegistries = Nothing
                End If
            End If
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
            Dispose(True) : GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region "public properties..."

        ''' <summary>
        ''' Resolution order: the container's RegUSB first, then a directly given reader, and
        ''' otherwise the fixed path.
        ''' </summary>
        Public Overridable ReadOnly Property HKey As String
            Get
                Dim reg As UsbRegistry = Nothing
                If (_usbRegistries IsNot Nothing) Then reg = _usbRegistries.RegUSB Else If (_reg IsNot Nothing) Then reg = _reg
                If (reg IsNot Nothing) Then
                    Dim drv As String = True
                    Dim serv As String = Nothing
                    ' When the device key is missing, serv stays Nothing and the property returns
                    ' Nothing.
                    If reg.HKeyExists Then
                        Try
                            ' For example, DriverInfo with a Driver value of "{class-guid}\0000"
                            ' gives
                            ' "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Class\{class-guid}\0000".
                            ' ServiceEnum appends "\Enum" to the service path. None leaves serv
                            ' Nothing.
                            Select Case _hKey__source
                                Case Classes.UsbRegistrycore.HKeySource.DriverInfo : drv = reg.Driver : serv = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Class\{0}"
                                Case Classes.UsbRegistrycore.HKeySource.Service : drv = reg.Service : serv = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\{0}"
                                Case Classes.UsbRegistrycore.HKeySource.ServiceEnum : drv = reg.Service : serv = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\{0}\Enum"
                            End Select
                        Catch ex As Exception
                            ' A failed read of Driver or Service, such as the exception getValue
                            ' throws, is swallowed here, and the caller gets Nothing instead of an
                            ' error.
                            drv = Nothing : serv = Nothing
                        End Try
                    End If
                    ' An empty Driver or Service value also yields Nothing rather than a path
                    ' ending in a bare backslash.
                    If (Not String.IsNullOrEmpty(drv)) AndAlso (Not String.IsNullOrEmpty(serv)) Then
                        Return String.Format(serv, drv)
                    Else
                        Return Nothing
                    End If
                Else
                    Return _hkey
                End If
            End Get
        End Property

        Public ReadOnly Property HKeyExists As Boolean
            Get
                ' For derived readers, each call recomputes HKey, which itself reads the device
                ' key's Driver or Service value from the registry.
                Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.RegistryExists(Me.HKey)
            End Get
        End Property
#End Region

#Region "Shared..."
        ''' <summary>
        ''' Throws a plain Exception naming the path, or "null" when no path resolves. HKey is
        ''' recomputed on each of its uses here, so a change in the registry between the check and
        ''' the read is not guarded against.
        ''' </summary>
        Protected Function getValue(ByVal valueName As String) As String
            If (Not Me.HKeyExists) Then
                Dim hkey As String = Me.HKey : If String.IsNullOrEmpty(Me.HKey) Then hkey = "null"
                Throw New Exception(String.Format("Registry <HKey={0}> Not Found", hkey))
            End If
            Return RegistryEx.GetValue(Me.HKey, valueName)
        End Function

        Protected Sub setValue(ByVal valueName As String, ByVal value As String)
            If (Not Me.HKeyExists) Then
                Dim hkey As String = Me.HKey : If String.IsNullOrEmpty(Me.HKey) Then hkey = "null"
                Throw New Exception(String.Format("Registry <HKey={0}> Not Found", hkey))
            End If
            ' Always writes with kind DWord, regardless of the string passed in.
            RegistryEx.SetValue(Me.HKey, valueName, value, RegistryValueKind.DWord)
        End Sub
#End Region

    End Class
    '-------------------------------------------------------------------------------------------------
    Public Class UsbRegistryDriverInfo : Inherits Classes.UsbRegistrycore

#Region "Constructors..."
        Public Sub New(ByVal hkey As String)
            MyBase.New(hkey)
        End Sub

        Public Sub New(ByVal usbRegistries As UsbRegistries, hKeySource As HKeySource)
            MyBase.New(usbRegistries, hKeySource)
        End Sub

        Public Sub New(ByVal reg As UsbRegistry, hKeySource As HKeySource)
            MyBase.New(reg, hKeySource)
        End Sub
#End Region

#Region "SYSTEM\CurrentControlSet\Control\Class\<Driver>..."
        'DriverInfo -----------------------------
        Public ReadOnly Property InfPath As String
            Get
                ' Every property in this class reads the registry on each access with no caching,
                ' and throws when the driver class key cannot be found.
                Return Me.getValue("InfPath")
            End Get
        End Property
        Public ReadOnly Property InfSection As String
            Get
                Return Me.getValue("InfSection")
            End Get
        End Property
        Public ReadOnly Property ProviderName As String
            Get
                Return Me.getValue("ProviderName")
            End Get
        End Property
        Public ReadOnly Property MatchingDeviceId As String
            Get
                Return Me.getValue("MatchingDeviceId")
            End Get
        End Property
        Public ReadOnly Property CoInstallers32 As String
            Get
                Return Me.getValue("CoInstallers32")
            End Get
        End Property
        Public ReadOnly Property DriverDate As String
            Get
                Return Me.getValue("DriverDate")
            End Get
        End Property
        Public ReadOnly Property DriverDateData As String
            Get
                Return Me.getValue("DriverDateData")
            End Get
        End Property
        Public ReadOnly Property DriverDesc As String
            Get
                Return Me.getValue("DriverDesc")
            End Get
        End Property
        Public ReadOnly Property DriverVersion As String
            Get
                Return Me.getValue("DriverVersion")
            End Get
        End Property
        Public ReadOnly Property EnumPropPages32 As String
            Get
                Return Me.getValue("EnumPropPages32")
            End Get
        End Property
#End Region

    End Class
    '-------------------------------------------------------------------------------------------------
    Public Class UsbRegistryService : Inherits Classes.UsbRegistrycore

#Region "Constructors..."
        ''' <summary>
        ''' There is no fixed-path constructor here, so a service reader always derives its path
        ''' from a device key's Service value.
        ''' </summary>
        Public Sub New(usbRegistries As UsbRegistries, hKeySource As HKeySource)
            MyBase.New(usbRegistries, hKeySource)
        End Sub

        Public Sub New(reg As UsbRegistry, ByVal hKeySource As HKeySource)
            MyBase.New(reg, hKeySource)
        End Sub
#End Region

#Region "SYSTEM\CurrentControlSet\Services\<ServiceName>..."
        'Service --------------------------------
        Public ReadOnly Property DisplayName As String
            Get
                ' Like every property below, this reads fresh on each access and throws when the
                ' service key is missing.
                Return getValue("DisplayName")
            End Get
        End Property
        Public ReadOnly Property ErrorControl As String
            Get
                Return getValue("ErrorControl")
            End Get
        End Property
        Public ReadOnly Property Group As String
            Get
                Return getValue("Group")
            End Get
        End Property
        Public ReadOnly Property ImagePath As String
            Get
                Return getValue("ImagePath")
            End Get
        End Property
        Public ReadOnly Property Owners As String
            Get
                Return getValue("Owners")
            End Get
        End Property
        Public ReadOnly Property Start As String
            Get
                Return getValue("Start")
            End Get
        End Property
        Public ReadOnly Property Tag As String
            Get
                Return getValue("Tag")
            End Get
        End Property
        Public ReadOnly Property Type As String
            Get
                Return getValue("Type")
            End Get
        End Property
#End Region

    End Class
    '-------------------------------------------------------------------------------------------------
    Public Class UsbRegistry : Inherits UsbRegistrycore

#Region "Constructors..."
        ''' <summary>
        ''' Only a fixed path is accepted, so HKey for this class is always exactly that string.
        ''' </summary>
        Public Sub New(hkey As String)
            MyBase.New(hkey)
        End Sub
#End Region

#Region "SYSTEM\CurrentControlSet\Enum\<$NoDeviceId$>..."
        Public ReadOnly Property Capabilities As String
            Get
                Return getValue("Capabilities")
            End Get
        End Property
        Public ReadOnly Property ClassGUID As String
            Get
                Return getValue("ClassGUID")
            End Get
        End Property
        Public ReadOnly Property CompatibleIDs As String
            Get
                Return getValue("CompatibleIDs")
            End Get
        End Property
        Public ReadOnly Property ConfigFlags As String
            Get
                Return getValue("ConfigFlags")
            End Get
        End Property
        Public ReadOnly Property ContainerID As String
            Get
                Return getValue("ContainerID")
            End Get
        End Property
        Public ReadOnly Property DeviceDesc As String
            Get
                Return getValue("DeviceDesc")
            End Get
        End Property
        Public ReadOnly Property Driver As String
            Get
                ' Supplies the value that UsbRegistryDriverInfo substitutes into its Control\Class
                ' path.
                Return getValue("Driver")
            End Get
        End Property
        Public ReadOnly Property HardwareID As String
            Get
                Return getValue("HardwareID")
            End Get
        End Property
        Public ReadOnly Property LocationInformation As String
            Get
                Return getValue("LocationInformation")
            End Get
        End Property
        Public ReadOnly Property Mfg As String
            Get
                Return getValue("Mfg")
            End Get
        End Property
        Public ReadOnly Property ParentIdPrefix As String
            Get
                Return getValue("ParentIdPrefix")
            End Get
        End Property
        Public ReadOnly Property Service As String
            Get
                ' Supplies the service name that UsbRegistryService substitutes into its Services
                ' path.
                Return getValue("Service")
            End Get
        End Property
#End Region

    End Class
    '-------------------------------------------------------------------------------------------------
    Public Class UsbRegistries : Implements INTERFACEs.IDisposableEx

        Public Sub New(ByVal hkey_usb As String, ByVal hkeyExists As Boolean)
            ' A Nothing path becomes empty, so Contains and Split below never see Nothing.
            If (hkey_usb Is Nothing) Then hkey_usb = String.Empty
            _regUsb = New UsbRegistry(hkey_usb)
            'sNo
            If hkey_usb.Contains("\") Then
                ' sNo is the last segment after the final backslash. For example, "USB\VID_x\ABC"
                ' gives "ABC", and a path ending in a backslash gives an empty sNo.
                Dim l() As String = hkey_usb.Split("\"c)
                _sNo = l(l.Length - 1)
            Else : _sNo = String.Empty
            End If

            ' Both readers receive Me, so their paths track RegUSB at read time rather than being
            ' fixed here.
            If _regDriverInfo Is Nothing Then _regDriverInfo = New UsbRegistryDriverInfo(Me, Classes.UsbRegistrycore.HKeySource.DriverInfo)
            If _regService Is Nothing Then _regService = New UsbRegistryService(Me, Classes.UsbRegistrycore.HKeySource.Service)
        End Sub

        Private _isDisposed As Boolean
        Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    _sNo = Nothing
                    ' Each child is disposed before its reference is dropped. After this, the
                    ' properties return Nothing.
                    If _regDriverInfo IsNot Nothing Then _regDriverInfo.Dispose()
                    _regDriverInfo = Nothing
                    If _regUsb IsNot Nothing Then _regUsb.Dispose()
                    _regUsb = Nothing
                    If _regService IsNot Nothing Then _regService.Dispose()
                    _regService = Nothing
                End If
            End If
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
            Dispose(True) : GC.SuppressFinalize(Me)
        End Sub

        'All
        Private _regUsb As UsbRegistry
        Public Overridable ReadOnly Property RegUSB As UsbRegistry
            Get
                Return _regUsb
            End Get
        End Property

        Private _sNo As String
        Public Overridable ReadOnly Property sNo As String
            Get
                Return _sNo
            End Get
        End Property
        'DriverInfo -> Key found at (Driver= "{4d36e972-e325-11ce-bfc1-08002be10318}\0000")
        Private _regDriverInfo As UsbRegistryDriverInfo
        ''' <summary>
        ''' Resolves under Control\Class from RegUSB's Driver value and throws on any property read
        ''' if that key cannot be found.
        ''' </summary>
        Public Overridable ReadOnly Property RegDriverInfo As UsbRegistryDriverInfo
            Get
                Return _regDriverInfo
            End Get
        End Property

        'Service -> Key found at ("HKLM\System\CurrentControlSet\Services\<ServiceName>\
        Private _regService As UsbRegistryService
        ''' <summary>
        ''' Resolves under Services from RegUSB's Service value and is always built with
        ''' HKeySource.Service, never ServiceEnum.
        ''' </summary>
        Public Overridable ReadOnly Property RegService As UsbRegistryService
            Get
                Return _regService
            End Get
        End Property
    End Class

End Namespace
