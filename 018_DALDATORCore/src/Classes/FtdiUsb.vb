' Represents a USB device that the code treats as two installable parts, a bus driver and a port
' driver. Each constructor calls the base USB constructor and then builds three DriverRegistry
' objects from FtdiRegistries, which createRegistries supplies. The port driver may sit at one of
' two registry positions, and PORT_driverRegistry picks the one present. Driver files are resolved
' on demand from those registries and cached. Argument and PartPath build devcon arguments per
' part, DevconUpdate writes port settings after a successful update, and the notification list
' swaps generic USB entries for FTDI-specific ones.
#Region " Option Statements "

Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Common
Imports System.Windows.Forms
Imports DALDATOR.Core.Common.DeviceManager.Functions
Imports DALDATOR.Core.Common.DeviceManager.Notify
Imports NotifyUsb = DALDATOR.Core.Common.DeviceManager.Notify.USB

#End Region

Namespace Classes
  <System.Diagnostics.DebuggerDisplay("{ToString}")> _
  Public Class FtdiUsb : Inherits USB

#Region " Public Overrides Function DevconUpdate(ByVal infFileArray() As String) As EXEResponse "

    ''' <summary>
    ''' The Finally reads DevconUpdate, the function's implicit return variable, which Return has
    ''' just set to the base result; if the base call throws, it still holds its default value. Only
    ''' on success are the port settings written: latency timer 1 and both minimum timeouts 0. Each
    ''' setter writes only when the port-settings registry key exists.
    ''' </summary>
    Public Overrides Function DevconUpdate(ByVal infFileArray() As String) As DALDATOR.Core.Structures.ExeResponse

      Try
        Return MyBase.DevconUpdate(infFileArray)
      Finally
        If DevconUpdate.IsSuccess  Then
          LatencyTimer = 1
          MinReadTimeout = 0
          MinWriteTimeout = 0
        End If
      End Try

    End Function

#End Region

#Region " Constructor "

    ''' <summary>
    ''' In every overload, createBusPortRegisteredDriverInfo runs after the base constructor,
    ''' because it reads FtdiRegistries and DeviceManager.
    ''' </summary>
    Public Sub New(ByVal newProvider As String)
      MyBase.New(newProvider, "0403", String.Empty)
      createBusPortRegisteredDriverInfo( )


    End Sub
    Public Sub New( )
      MyBase.New("Belrilor Technologies GmbH", "0403", String.Empty)
      createBusPortRegisteredDriverInfo()
    End Sub

    Public Sub New(ByVal devcieManager As IDeviceManager, ByVal hwPovider As String, ByVal hkey_usb As String)
      MyBase.New(devcieManager, hwPovider, hkey_usb)
      createBusPortRegisteredDriverInfo( )


    End Sub
    ''' <summary>
    ''' Creates one registry reader for the bus driver and one for each of the two possible
    ''' port-driver locations; PORT_driverRegistry later chooses between the two.
    ''' </summary>
    Private Sub createBusPortRegisteredDriverInfo()
      Me._bus__driverRegistry = New DriverRegistry(DeviceManager, FtdiRegistries.RegBusDriverInfo)
      Me._port__driverRegistry__pos1 = New DriverRegistry(DeviceManager, FtdiRegistries._regPortDriverInfo__pos1)
      Me._port__driverRegistry__pos2 = New DriverRegistry(DeviceManager, FtdiRegistries._regPortDriverInfo__pos2)


    End Sub
#End Region

    Protected Overrides Function createSupportedNotifyArray() As IUserNotify()

      ' Starts from the base list. A Nothing result becomes an empty array through ReDim Preserve
      ' supp(-1), so AddRange never receives Nothing.
      Dim ar As New Generic.List(Of IUserNotify)

      Dim supp () As IUserNotify = MyBase.createSupportedNotifyArray
      If supp Is Nothing Then ReDim Preserve supp ( -1 )
      ar.AddRange(supp)

      ar.Add(New NotifyUsb.FTDI.FTDI.UsbDriverUpdateRecommended.Warning)
      ar.Add(New NotifyUsb.FTDI.FTDI.FtdiBusNotInstalled.Error)
      ar.Add(New NotifyUsb.FTDI.FTDI.FtdiBusNotInstalled.Warning)
      ar.Add(New NotifyUsb.FTDI.FTDI.UsbPortNotInstalled.Error)
      ar.Add(New NotifyUsb.FTDI.FTDI.UsbPortNotInstalled.Warning)
      ar.Add(New NotifyUsb.FTDI.FTDI.UsbParamNotify.WaitTimeNotSetToMinimum)
      ar.Add(New NotifyUsb.FTDI.FTDI.UsbParamNotify.MinReadTimeoutNotSetToZero)
      ar.Add(New NotifyUsb.FTDI.FTDI.UsbParamNotify.MinWriteTimeoutNotSetToZero)

      ' The generic update-available and part-not-installed notices are taken out after the FTDI
      ' ones are added. This device therefore reports updates and missing parts only through the
      ' bus- and port-specific entries.
      DeviceManger.RemoveNotifyFromList(ar , GetType ( NotifyUsb.USB.UsbDriverUpdateAvailable.Warning ) )
      DeviceManger.RemoveNotifyFromList(ar , GetType ( NotifyUsb.USB.UsbDriverUpdateAvailable.INFO ) )
      DeviceManger.RemoveNotifyFromList(ar , GetType ( NotifyUsb.USB.UsbPartNotInstalled.Error ) )
      DeviceManger.RemoveNotifyFromList(ar , GetType ( NotifyUsb.USB.UsbPartNotInstalled.Warning ) )

      Return ar.ToArray
    End Function

#Region " createRegistries "

    ''' <summary>
    ''' FtdiRegistries is the type the FtdiRegistries property casts Registries back to; returning
    ''' another type here would make that cast throw.
    ''' </summary>
    Protected Overrides Function createRegistries(ByVal hkey_usb As String, ByVal hkeyExists As Boolean) As UsbRegistries
      Return New FtdiRegistries(hkey_usb, hkeyExists, Me)
    End Function

#End Region

#Region " createInfoScreen (Object) As IInfoScreen "

    Protected Overrides Function createInfoScreen(ByVal Obj As Object) As TInfoScreen
      ' Obj must be an IUSB; CType throws InvalidCastException otherwise.
      Return New FtdiInfoScreen(CType(Obj, IUSB))
    End Function
#End Region

#Region " override createSerialPortTest ( ) as ISerialPortTest "

    Public Overrides Function createTestProgram() As IUsbTestProgram
      Return New SerialPortTest(Me)
    End Function
#End Region

#Region " override Dispose(ByVal disposing As Boolean) "

    ''' <summary>
    ''' Base disposal runs first, then the two cached driver files and the three driver registries
    ''' held by this class are disposed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)
      ObjectEx.Dispose(_bus__infDriverInfo, True)
      ObjectEx.Dispose(_bus__driverRegistry, True)
      ObjectEx.Dispose(_port__infDriverInfo, True)
      ObjectEx.Dispose(_port__driverRegistry__pos1, True)
      ObjectEx.Dispose(_port__driverRegistry__pos2, True)
    End Sub
#End Region


#Region " FtdiRegistries As INTERFACEs.IFtdiRegistries "

    Public ReadOnly Property FtdiRegistries() As FtdiRegistries
      Get
        ' CType on Nothing yields Nothing, which is why the members below check for Nothing before
        ' use.
        Return CType(Registries, FtdiRegistries)
      End Get
    End Property
#End Region

#Region " BUS \ PORT argument "

    ''' <summary>
    ''' Returns the argument to run DEVCON with the specified command and part parameter.
    ''' </summary>
    ''' <param name="devconCommand">The command to use.</param>
    ''' <param name="commandParam">The paramters .</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1026:DefaultParametersShouldNotBeUsed")> _
    Default Public Overrides ReadOnly Property Argument(ByVal devconCommand As ExeDevconCommand, ByVal ParamArray commandParam() As String) As String
      Get

        ' For Update, two parameters are required and neither may be Nothing; otherwise Nothing is
        ' returned. Their order is free: the one whose upper-cased text contains both VID and PID
        ' is taken as the hardware ID, and the other as the INF path. Example:
        ' {"USB\VID_1234&PID_5678", "a.inf"} gives Update "a.inf" "USB\VID_1234&PID_5678".
        Select Case devconCommand
          Case ExeDevconCommand.Update
            If commandParam.Length < 2 Then Return Nothing
            If commandParam ( 0 ) Is Nothing  Then Return Nothing
            If commandParam(1) Is Nothing Then Return Nothing
            Dim InfFilePath As String = Nothing
            Dim HardwareID As String = Nothing
            If commandParam ( 1 ).ToUpper.Contains("VID") AndAlso commandParam ( 1 ).ToUpper.Contains("PID") Then
              InfFilePath = commandParam(0)
              HardwareID = commandParam (1)
            Else
              InfFilePath = commandParam ( 1 )
              HardwareID = commandParam ( 0 )
            End If

            Return String.Format("{0} ""{1}"" ""{2}""", devconCommand.ToString, InfFilePath, HardwareID)

          Case Else
            ' For other commands the first parameter names the part. BUS addresses the device by
            ' its USB instance path. PORT looks for the port's FTDIBUS key in the registry, first
            ' with the serial number as is and then with A appended, and returns Nothing if
            ' neither exists. Any other part, or none, falls back to the base argument built from
            ' the command alone.
            If commandParam IsNot Nothing AndAlso commandParam.Length <> 0 Then
              'Выбор драйверра
              Select Case commandParam ( 0 )
                Case "BUS"
                  Return String.Format("{0} @USB\VID_{1}&PID_{2}\{3}", devconCommand.ToString, VID, PID, SNo)
                Case "PORT"

                  ' "USB" occurs only once here, at the end, so Replace swaps it for the item
                  ' path. Example for serial XY:
                  ' HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_1234+PID_5678+XY\0000.
                  Dim baseRegistryPath As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB"

                  Dim itemPath As String = String.Format("FTDIBUS\VID_{0}+PID_{1}+{2}\0000", VID, PID, SNo)
                  If RegistryEx.Exists(baseRegistryPath.Replace("USB", itemPath)) Then
                    Return String.Format("{0} @{1}", devconCommand.ToString, itemPath)
                  End If

                  itemPath = String.Format("FTDIBUS\VID_{0}+PID_{1}+{2}A\0000", VID, PID, SNo)
                  If RegistryEx.Exists(baseRegistryPath.Replace("USB", itemPath)) Then
                    Return String.Format("{0} @{1}", devconCommand.ToString, itemPath)
                  End If
                  Return Nothing

              End Select
            End If


            Return MyBase.Argument(devconCommand)
        End Select


      End Get
    End Property

#End Region


#Region " Overrides Public ReadOnly Property DeviceDesc() As String "

    Public Overrides ReadOnly Property DeviceDesc() As String
      Get
        If FtdiRegistries IsNot Nothing AndAlso FtdiRegistries.RegPORT.HKeyExists AndAlso Not String.IsNullOrEmpty(FtdiRegistries.RegPORT.FriendlyName) Then
          Return FtdiRegistries.RegPORT.FriendlyName
        Else
          Return MyBase.DeviceDesc
        End If
      End Get
    End Property
#End Region


    ''' <summary>
    ''' Gets the driver info of the BUS-DRIVER.
    ''' </summary>
    ReadOnly Property BUS_driverRegistry( ) As DriverRegistry
      Get
        Return Me._bus__driverRegistry
      End Get
    End Property

    ''' <summary>
    ''' Gets the driver info of the PORT-DRIVER.
    ''' The second position is used if its registry key exists, otherwise the first.
    ''' </summary>
    ReadOnly Property PORT_driverRegistry( ) As DriverRegistry
      Get
        If _port__driverRegistry__pos2 IsNot Nothing AndAlso _port__driverRegistry__pos2.RegUsbDriverInfo IsNot Nothing AndAlso _port__driverRegistry__pos2.RegUsbDriverInfo.HKeyExists Then
          Return Me._port__driverRegistry__pos2
        Else
          Return Me._port__driverRegistry__pos1

        End If
      End Get
    End Property
    ReadOnly Property BUS_DriverFile( ) As DriverFile
      Get
        ' Each read hands the bus registry and the previous DriverFile to TryCreateInfDriverInfo
        ' and stores whatever comes back, so the cached file changes only through that call.
        Me._bus__infDriverInfo = DeviceManger.TryCreateInfDriverInfo(Me._bus__driverRegistry, Me._bus__infDriverInfo)
        Return Me._bus__infDriverInfo
      End Get
    End Property
    ReadOnly Property PORT_DriverFile( ) As DriverFile
      Get
        ' Uses whichever registry PORT_driverRegistry selects at this moment. That choice can
        ' switch between the two positions, while the single cached port file stays shared.
        Me._port__infDriverInfo = DeviceManger.TryCreateInfDriverInfo(PORT_driverRegistry, _port__infDriverInfo )
        Return Me._port__infDriverInfo
      End Get
    End Property
    Public Overrides ReadOnly Property InstalledDriverFileArray( ) As DriverFile ()
      Get
        ' Bus first, port second, the same order as PartArray; each element is read through the
        ' caching properties above.
        Return New DriverFile() {Me.BUS_DriverFile, Me.PORT_DriverFile}
      End Get
    End Property
    Public Overrides ReadOnly Property InstalledDriverRegistryArray( ) As DriverRegistry ()
      Get
        Return New DriverRegistry() {Me.BUS_driverRegistry, Me.PORT_driverRegistry}
      End Get
    End Property

#Region " UsbRegistries : LatencyTimer "

    ''' <summary>
    ''' The setter stores the value as text, and the getter converts it back with CType, which
    ''' throws if the stored text is not numeric. Without FtdiRegistries or an existing
    ''' port-settings key, the getter returns Nothing, which for Integer is 0, and the setter does
    ''' nothing.
    ''' </summary>
    Property LatencyTimer() As Integer
      Get
        If FtdiRegistries Is Nothing Then Return Nothing
        If FtdiRegistries.RegPortSettings Is Nothing Then Return Nothing
        If Not FtdiRegistries.RegPortSettings.HKeyExists Then Return Nothing
        Return CType(FtdiRegistries.RegPortSettings.LatencyTimer, Integer)
      End Get
      Set(ByVal value As Integer)
        If FtdiRegistries IsNot Nothing AndAlso FtdiRegistries.RegPortSettings IsNot Nothing AndAlso FtdiRegistries.RegPortSettings.HKeyExists  Then
          FtdiRegistries.RegPortSettings.LatencyTimer = CStr( value )
        End If
      End Set
    End Property
#End Region

#Region " UsbRegistries : MinReadTimeout "

    ''' <summary>
    ''' Same rules as LatencyTimer. A missing key reads as 0, the same value DevconUpdate writes
    ''' here, so the two cases look alike to a caller.
    ''' </summary>
    Property MinReadTimeout() As Integer
      Get
        If FtdiRegistries Is Nothing Then Return Nothing
        If FtdiRegistries.RegPortSettings Is Nothing Then Return Nothing
        If Not FtdiRegistries.RegPortSettings.HKeyExists Then Return Nothing
        Return CType(FtdiRegistries.RegPortSettings.MinReadTimeout, Integer)
      End Get
      Set(ByVal value As Integer)
        If FtdiRegistries IsNot Nothing AndAlso FtdiRegistries.RegPortSettings IsNot Nothing AndAlso FtdiRegistries.RegPortSettings.HKeyExists  Then
          FtdiRegistries.RegPortSettings.MinReadTimeout = CStr ( value )
        End If
      End Set
    End Property
#End Region

#Region " UsbRegistries : MinWriteTimeout "

    ''' <summary>
    ''' Same rules as MinReadTimeout: 0 is returned both for a missing key and for a stored zero.
    ''' </summary>
    Property MinWriteTimeout() As Integer
      Get
        If FtdiRegistries Is Nothing Then Return Nothing
        If FtdiRegistries.RegPortSettings Is Nothing Then Return Nothing
        If Not FtdiRegistries.RegPortSettings.HKeyExists Then Return Nothing
        Return CType(FtdiRegistries.RegPortSettings.MinWriteTimeout, Integer)
      End Get
      Set(ByVal value As Integer)
        If FtdiRegistries IsNot Nothing AndAlso FtdiRegistries.RegPortSettings IsNot Nothing AndAlso FtdiRegistries.RegPortSettings.HKeyExists  Then
          FtdiRegistries.RegPortSettings.MinWriteTimeout = CStr ( value )
        End If
      End Set
    End Property
#End Region

#Region " UsbRegistries : PortName "

    ''' <summary>
    ''' Nothing when the port-settings key is missing, so callers must handle a device without an
    ''' assigned port.
    ''' </summary>
    Public Overrides ReadOnly Property PortName() As String
      Get
        If FtdiRegistries Is Nothing Then Return Nothing
        If FtdiRegistries.RegPortSettings Is Nothing Then Return Nothing
        If Not FtdiRegistries.RegPortSettings.HKeyExists Then Return Nothing
        Return FtdiRegistries.RegPortSettings.PortName
      End Get
    End Property
#End Region


    ''' <summary>
    ''' These two names are the part keys understood by Argument, PartPath and PartInstalled.
    ''' </summary>
    Public Overrides ReadOnly Property PartArray() As String ()
      Get
        Return New String() {"BUS", "PORT"}
      End Get
    End Property
    Public Overrides ReadOnly Property PartPath(ByVal devconCommand As ExeDevconCommand, ByVal part As String) As String
      Get

        Select Case part
          Case "BUS" : Return MyBase.PartPath(devconCommand, part)
          ' PORT always uses the serial number with A appended, whereas Argument checks both forms
          ' in the registry.
          Case "PORT" : Return String.Format("@FTDIBUS\VID_{0}+PID_{1}+{2}A\0000", VID, PID, SNo)
          Case Else : Return MyBase.PartPath(devconCommand, part)
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property PartInstalled(ByVal part As String) As Boolean
      Get

        Select Case part
          Case "BUS" : Return DeviceManger.UsbDriverInstalled(BUS_driverRegistry)
          Case "PORT" : Return DeviceManger.UsbDriverInstalled(PORT_driverRegistry)
          ' Part names other than BUS and PORT go to ThrowNotImplementedException; CBool converts
          ' whatever it returns if it does not throw.
          Case Else : Return CBool(DeviceManger.ThrowNotImplementedException(Reflection.MethodBase.GetCurrentMethod.Name))
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Both port-position registries are filled once by createBusPortRegisteredDriverInfo and
    ''' disposed in Dispose.
    ''' </summary>
    Private _port__driverRegistry__pos1 As DriverRegistry
    Private _port__driverRegistry__pos2 As DriverRegistry
    Private _bus__driverRegistry As DriverRegistry
    ''' <summary>
    ''' Filled on demand by BUS_DriverFile and PORT_DriverFile and disposed together with the
    ''' registries.
    ''' </summary>
    Private _bus__infDriverInfo As DriverFile
    Private _port__infDriverInfo As DriverFile
  End Class
End Namespace
