' Searches the ports for devices and their sensors, first through the native driver's
' PYAPI_DiscoverDevice and PYAPI_DiscoverSensor and then through the AP3DLL_Discover plug-in
' event. Each find is described with the header, devset and senset structures. Discover gets its
' port list from Port.AvailablePorts, opens each closed port with Port.OpenPorts, and then walks a
' per-port device index until the driver returns empty text. Callers follow the search through
' four optional delegates: begin once, progressed for each matching device, found for each kept
' device and each of its sensors, completed once. The shared Found list is cleared at the start of
' every call, so it holds only the latest search.
Imports DALDATOR.API.Port.Port

Namespace API.Discover
  ''' <summary>
  ''' Finds the devices (and their sensors) on the ports: those of the native driver when
  ''' DiscoverDaldatorEnabled, then those of the plug-ins through AP3DLL_Discover when
  ''' Discover3partEnabled. Each find goes to ondiscfound; the devices found last are kept in
  ''' Found for the backup functions of API.Pyr.
  ''' </summary>
  Public Module DiscoverModule

#Region "Settings and header"
    Public Enum in_type
      RS232 = 0
      RS485 = 1
      USB = 2
      ETHERNET = 3
    End Enum

    ''' <summary>
    ''' What a device or sensor tells about itself.
    ''' </summary>
    <DebuggerDisplay("{Name}")>
    Public Structure header
      ''' <summary>
      ''' Fields follow the order of the driver's text fields as ToHeader reads them: name, id,
      ''' firmware, three status words, interface, serial, article.
      ''' </summary>
      Public Sub New(name As String, id As Integer, vs As Single, st As Long, su As Long, sc As Long, [in] As Integer, sn As Long, bn As Long)
        Me.Name = name
        Me.IdentificationNumber = id
        Me.FirmwareVersion = vs
        Me.Status_st = st
        Me.Status_su = su
        Me.Status_sc = sc
        Me.CommunicationInterface = [in]
        Me.Serialnumber = sn
        Me.ArticleNumber = bn
      End Sub
      ''' <summary>
      ''' The same header under another name.
      ''' </summary>
      Public Sub New(header As header, name As String)
        ' Chains to the full constructor, so every field but Name is taken over from header; Valid
        ' then depends only on the new name.
        Me.New(name, header.IdentificationNumber, header.FirmwareVersion, header.Status_st, header.Status_su, header.Status_sc, header.CommunicationInterface, header.Serialnumber, header.ArticleNumber)
      End Sub
      Public Name As String
      Public IdentificationNumber As Integer
      Public FirmwareVersion As Single
      Public Status_st As Long
      Public Status_su As Long
      Public Status_sc As Long
      Public CommunicationInterface As in_type
      Public Serialnumber As Long
      Public ArticleNumber As Long
      Public ReadOnly Property Valid As Boolean
        Get
          ' A header left at its default, as WriteParamValBySettings passes for reload requests,
          ' has a null Name and reports False; an empty name from the driver does too.
          Return Not String.IsNullOrEmpty(Name)
        End Get
      End Property
      ''' <summary>
      ''' Returning Me from a structure hands the caller a value copy; the fields are value types or
      ''' immutable strings, so the copy shares nothing that can change.
      ''' </summary>
      Public Function Copy() As header
        Return Me
      End Function
    End Structure

    <DebuggerDisplay("{PortName} {Address} {Baudrate}")>
    Public Structure devset
      ''' <summary>
      ''' Number is the 1-based position of the device in the whole search (devcnt + 1 when built),
      ''' not the driver's index; SensorCount is how many sensor requests Discover then makes.
      ''' </summary>
      Public Sub New(portname As String, address As String, baudrate As Integer, b7bits As Boolean, number As Integer, sensorcount As Integer, header As header)
        Me.PortName = portname
        Me.Address = address
        Me.Baudrate = baudrate
        Me.b7Bits = b7bits
        Me.Number = number
        Me.SensorCount = sensorcount
        Me.Header = header
      End Sub
      Public PortName As String
      Public Address As String
      Public Baudrate As Integer
      Public b7Bits As Boolean
      Public Number As Integer
      Public SensorCount As Integer
      Public Header As header
    End Structure

    <DebuggerDisplay("{Address}")>
    Public Structure senset
      ''' <summary>
      ''' Number counts one device's sensors from 1, that is the driver's sensor index plus one.
      ''' </summary>
      Public Sub New(address As String, number As Integer, header As header)
        Me.Address = address
        Me.Number = number
        Me.Header = header
      End Sub
      Public Address As String
      Public Number As Integer
      Public Header As header
    End Structure
#End Region

#Region "Event arguments and delegates"
    Public Delegate Sub OnDiscoverBeginDelegate(ByRef e As DiscoverBeginEventArgs)
    Public Delegate Sub OnDiscoverProgressedDelegate(ByRef e As DiscoverProgressedEventArgs)
    Public Delegate Sub OnDiscoverFoundDelegate(ByRef e As DiscoverFoundEventArgs)
    Public Delegate Sub OnDiscoverCompletedDelegate(ByRef e As DiscoverCompletedEventArgs)

    Public Class DiscoverBeginEventArgs
      ''' <summary>
      ''' Discover passes 0 to the last index of its port list, 0 to DISC_ADR_BROADCAST for
      ''' addresses and 0 to Cons.devbaud for baud rates.
      ''' </summary>
      Public Sub New(portmin As Integer, portmax As Integer, addressmin As Integer, addressmax As Integer, baudmin As Integer, baudmax As Integer)
        DiscoverPortUiMin = portmin
        DiscoverPortUiMax = portmax
        DiscoverAddressUiMin = addressmin
        DiscoverAddressUiMax = addressmax
        DiscoverBaudRateUiMin = baudmin
        DiscoverBaudRateUiMax = baudmax
      End Sub
      Public ReadOnly Property DiscoverPortUiMin As Integer
      Public ReadOnly Property DiscoverPortUiMax As Integer
      Public ReadOnly Property DiscoverAddressUiMin As Integer
      Public ReadOnly Property DiscoverAddressUiMax As Integer
      Public ReadOnly Property DiscoverBaudRateUiMin As Integer
      Public ReadOnly Property DiscoverBaudRateUiMax As Integer
    End Class

    ''' <summary>
    ''' One step of the search. A handler stops the whole search with CancelDiscover or skips
    ''' this step (the device it names) with CancelSingle.
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Class DiscoverProgressedEventArgs
      ''' <summary>
      ''' Discover passes 0, the number of ports and the current port index, so progress counts
      ''' ports, not devices: on the second of three ports every step carries 1 of 3.
      ''' </summary>
      Public Sub New(progressmin As Integer, progressmax As Integer, progressval As Integer)
        DiscoverProgressUiMin = progressmin
        DiscoverProgressUiMax = progressmax
        DiscoverProgressUiVal = progressval
      End Sub
      Public Property CancelDiscover As Boolean
      Public Property CancelSingle As Boolean
      Public Property RepeatThisDiscoverStep As Boolean
      Public Property DeviceFound As Boolean
      Public Property SensorFound As Boolean
      Public Property IsSingleDeviceFound As Boolean
      Public Property DeviceSettings As devset
      Public Property SensorSettings As senset
      Public Property DiscoverPort As String
      Public Property DiscoverAddress As String
      Public Property DiscoverBaudRate As Integer
      Public Property DiscoverEnd As Boolean
      Public Property DiscoverTimeOut As Integer
      Public Property ErrorMessage As String
      Public Property DiscoverPortUiMin As Integer
      Public Property DiscoverPortUiMax As Integer
      Public Property DiscoverPortUiVal As Integer
      Public Property DiscoverAddressUiMin As Integer
      Public Property DiscoverAddressUiMax As Integer
      Public Property DiscoverAddressUiVal As Integer
      Public Property DiscoverBaudUiMin As Integer
      Public Property DiscoverBaudUiMax As Integer
      Public Property DiscoverBaudUiVal As Integer
      Public ReadOnly Property DiscoverProgressUiMin As Integer
      Public ReadOnly Property DiscoverProgressUiMax As Integer
      Public ReadOnly Property DiscoverProgressUiVal As Integer
      Public Property TotalFoundDeviceCount As Integer
      Public Property TotalFoundSensorCount As Integer
      Public Overrides Function ToString() As String
        Return String.Format("{0}% {1} {2} {3}", DiscoverProgressUiVal, DiscoverPort, DiscoverAddress, DiscoverBaudRate)
      End Function
    End Class

    ''' <summary>
    ''' A device (DeviceFound) or one of its sensors (SensorFound as well). connect asks the
    ''' receiver to connect at once.
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Class DiscoverFoundEventArgs
      ''' <summary>
      ''' The native search always passes connect False; a sensor find carries its device's devset
      ''' as well, so a receiver can attach the sensor to it.
      ''' </summary>
      Public Sub New(devicefound As Boolean, sensorfound As Boolean, connect As Boolean, devset As devset, senset As senset)
        Me.DeviceFound = devicefound
        Me.SensorFound = sensorfound
        Me.Connect = connect
        Me.DeviceSettings = devset
        Me.SensorSettings = senset
      End Sub
      Public ReadOnly Property DeviceFound As Boolean
      Public ReadOnly Property SensorFound As Boolean
      Public ReadOnly Property Connect As Boolean
      Public ReadOnly Property DeviceSettings As devset
      Public ReadOnly Property SensorSettings As senset
      Public Property IgnoreFoundDeviceSensor As Boolean
      Public Overrides Function ToString() As String
        Return If(SensorFound, String.Format("{0} {1} {2}", DeviceSettings.PortName, DeviceSettings.Address, SensorSettings.Address), String.Format("{0} {1}", DeviceSettings.PortName, DeviceSettings.Address))
      End Function
    End Class

    Public Class DiscoverCompletedEventArgs
      Public Sub New(totalfounddevicecount As Integer)
        Me.TotalFoundDeviceCount = totalfounddevicecount
      End Sub
      Public ReadOnly Property TotalFoundDeviceCount As Integer
    End Class

    ''' <summary>
    ''' devcnt is ByRef, so each plug-in handler continues the count the native search left and
    ''' meets the same devmax; handlers receive the caller's discport, which may be "".
    ''' </summary>
    Public Event AP3DLL_Discover(ByRef devcnt As Integer, ByVal devmax As Integer, ByVal discport As String, ByVal porttype As PORT_TYPE,
                                 ByVal discAdr As Integer, ByVal discbaud As Integer, ByVal brefreshSensorCount As Integer, ByVal b7Bits As Integer,
                                 ByVal ondiscbegin As OnDiscoverBeginDelegate, ByVal ondiscprogressed As OnDiscoverProgressedDelegate,
                                 ByVal ondiscfound As OnDiscoverFoundDelegate, ByVal ondisccompleted As OnDiscoverCompletedDelegate,
                                 ByVal onportopened As OnPortOpenedDelegate, ByVal onportclosing As OnPortClosingDelegate, ByVal onportclosed As OnPortClosedDelegate)
#End Region

    ''' <summary>
    ''' Strings go to the driver as ANSI, the Declare default, and Str.Str.PtrToStr turns each Int64
    ''' result into text; device and sensor indexes count from 0.
    ''' </summary>
    Private Declare Function pDiscoverDevice Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_DiscoverDevice" (ByVal port As String, ByVal index As Int32) As Int64
    Private Declare Function pDiscoverSensor Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_DiscoverSensor" (ByVal port As String, ByVal devadr As String, ByVal baud As Int32, ByVal index As Int32) As Int64

    ''' <summary>
    ''' The devices of the last discovery with their sensors, numbered from 1 in the order found.
    ''' </summary>
    Public ReadOnly Found As New List(Of KeyValuePair(Of devset, senset()))

    ''' <summary>
    ''' Searches discport ("" = every port of porttype) for devices at discAdr (DISC_ADR_ALL for
    ''' any) and discbaud (DISC_BAUD_ALL for any), at most devmax devices. Ports that are not open
    ''' are opened. devcnt counts the devices found. Returns "" or the last error text.
    ''' </summary>
    Public Function Discover(ByRef devcnt As Integer, devmax As Integer, discport As String, porttype As PORT_TYPE, discAdr As Integer, discbaud As Integer,
                             brefreshSensorCount As Integer, b7Bits As Integer,
                             ondiscbegin As OnDiscoverBeginDelegate, ondiscprogressed As OnDiscoverProgressedDelegate,
                             ondiscfound As OnDiscoverFoundDelegate, ondisccompleted As OnDiscoverCompletedDelegate,
                             onportopened As OnPortOpenedDelegate, onportclosing As OnPortClosingDelegate, onportclosed As OnPortClosedDelegate) As String
      ' Only the newest port-opening error is kept; a later successful port does not clear it.
      Dim lasterror As String = ""
      ' An empty or Nothing discport searches every port that AvailablePorts lists for porttype,
      ' plug-in ports included.
      Dim names = If(String.IsNullOrEmpty(discport), Port.Port.AvailablePorts(porttype), {discport})
      ' Cleared first, so a cancelled or empty search leaves no devices from the previous call.
      Found.Clear()
      If ondiscbegin IsNot Nothing Then ondiscbegin(New DiscoverBeginEventArgs(0, names.Length - 1, 0, Cons.Cons.DISC_ADR_BROADCAST, 0, Cons.Cons.devbaud))
      Dim cancel = False
      ' With the native search disabled, the plug-in event below is still raised and devcnt passes
      ' on unchanged.
      If MySettings.DllApiSettings.DiscoverDaldatorEnabled Then
        For p = 0 To names.Length - 1
          ' Checked once per port: after a cancel, or once devmax is reached, the remaining ports
          ' are not touched; a devmax of 0 or less searches nothing here.
          If cancel OrElse devcnt >= devmax Then Exit For
          ' Ports that are already open are used as they are, and ports opened here also stay open
          ' after the search.
          If Not Port.Port.PortOpened(names(p)) Then
            Dim openerror As String = Nothing
            Dim found = 0, opened = 0
            ' Opens only this port; its found and opened counts are discarded, and onportopened
            ' sees it as port number 0.
            openerror = Port.Port.OpenPorts(found, opened, names(p), porttype, onportopened)
            ' A port that cannot be opened is skipped, and its error becomes the return value
            ' unless a later one replaces it.
            If Not String.IsNullOrEmpty(openerror) Then lasterror = openerror : Continue For
          End If
          ' The index restarts at 0 on every port and advances even for devices filtered or
          ' skipped below, so each driver entry is read once.
          Dim index = 0
          Do While devcnt < devmax
            ' The first three fields are address, baud rate and sensor count, followed by the nine
            ' header fields; a reply starting 5|9600|2| gives address "5", 9600 baud and two
            ' sensor requests.
            Dim reply = Str.Str.PtrToStr(pDiscoverDevice(names(p), index))
            index += 1
            If String.IsNullOrEmpty(reply) Then Exit Do
            Dim f = reply.Split("|"c)
            ' Number is taken before the filters, but devcnt grows only for kept devices, so
            ' numbers stay gapless; b7Bits comes from the caller, not from the driver.
            Dim dev As New devset(names(p), f(0), CInt(f(1)), b7Bits <> 0, devcnt + 1, CInt(f(2)), ToHeader(f, 3))
            ' Unless discAdr is DISC_ADR_ALL or DISC_ADR_BROADCAST, only an address that reads as
            ' the same integer passes, and a non-numeric address then makes CInt throw; under
            ' DISC_ADR_ALL the short-circuit skips the conversion.
            If discAdr <> Cons.Cons.DISC_ADR_ALL AndAlso CInt(dev.Address) <> discAdr AndAlso discAdr <> Cons.Cons.DISC_ADR_BROADCAST Then Continue Do
            ' A discbaud of 0 accepts every baud rate, just like DISC_BAUD_ALL.
            If discbaud <> Cons.Cons.DISC_BAUD_ALL AndAlso discbaud <> 0 AndAlso dev.Baudrate <> discbaud Then Continue Do
            ' TotalFoundDeviceCount holds the count before this device is added.
            Dim step_ As New DiscoverProgressedEventArgs(0, names.Length, p) With {
              .DiscoverPort = names(p), .DiscoverAddress = dev.Address, .DiscoverBaudRate = dev.Baudrate,
              .DeviceFound = True, .DeviceSettings = dev, .TotalFoundDeviceCount = devcnt}
            If ondiscprogressed IsNot Nothing Then ondiscprogressed(step_)
            ' CancelDiscover ends this port's loop at once; the flag also stops the port loop and
            ' the plug-in search and turns the return value into the ERR_O_CANCELED message.
            If step_.CancelDiscover Then cancel = True : Exit Do
            ' CancelSingle drops only this device: it is not counted, not added to Found and not
            ' reported.
            If step_.CancelSingle Then Continue Do
            devcnt += 1
            Dim sensors As New List(Of senset)
            ' One driver call per sensor index from 0 to SensorCount - 1; a count of 0 gives an
            ' empty array.
            For s = 0 To dev.SensorCount - 1
              Dim sf = Str.Str.PtrToStr(pDiscoverSensor(names(p), dev.Address, dev.Baudrate, s)).Split("|"c)
              sensors.Add(New senset(sf(0), s + 1, ToHeader(sf, 1)))
            Next
            ' Added before the callback check, so Found fills even when no ondiscfound is given.
            Found.Add(New KeyValuePair(Of devset, senset())(dev, sensors.ToArray))
            If ondiscfound Is Nothing Then Continue Do
            ' The device is reported first, then each sensor in index order with the same devset.
            ondiscfound(New DiscoverFoundEventArgs(True, False, False, dev, Nothing))
            For Each sen In sensors
              ondiscfound(New DiscoverFoundEventArgs(True, True, False, dev, sen))
            Next
          Loop
        Next
      End If
      ' Plug-ins are asked only when nothing was cancelled; they share devcnt, devmax and every
      ' callback, so their finds reach the same handlers.
      If Not cancel AndAlso MySettings.DllApiSettings.Discover3partEnabled Then
        RaiseEvent AP3DLL_Discover(devcnt, devmax, discport, porttype, discAdr, discbaud, brefreshSensorCount, b7Bits, ondiscbegin, ondiscprogressed, ondiscfound, ondisccompleted, onportopened, onportclosing, onportclosed)
      End If
      ' Called even after a cancel, with the combined native and plug-in count.
      If ondisccompleted IsNot Nothing Then ondisccompleted(New DiscoverCompletedEventArgs(devcnt))
      Return If(cancel, Err.Err.ReadErrorMessage(Err.Err.ERR.ERR_O_CANCELED), lasterror)
    End Function

    ''' <summary>
    ''' The header from the driver's fields name|id|fw|st|su|sc|in|sn|bn, starting at first.
    ''' </summary>
    Private Function ToHeader(f As String(), first As Integer) As header
      ' Fields first to first + 8 must exist and all but the name must be numeric; the firmware is
      ' parsed with the invariant culture, so "1.5" reads as 1.5 under any current culture.
      Return New header(f(first), CInt(f(first + 1)), Single.Parse(f(first + 2), Globalization.CultureInfo.InvariantCulture),
                        CLng(f(first + 3)), CLng(f(first + 4)), CLng(f(first + 5)), CInt(f(first + 6)), CLng(f(first + 7)), CLng(f(first + 8)))
    End Function

  End Module
End Namespace
