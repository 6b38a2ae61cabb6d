' Lists, opens, checks and closes communication ports, and lets plug-ins claim any port before the
' PYAPI64 driver is called. AvailablePorts builds one index range: the driver's count, raised by
' plug-in handlers, with each index resolved by the plug-ins first and by the driver otherwise.
' OpenPorts and ClosePorts walk that list, or one named port, through OpenPort and ClosePort and
' keep the last error text. They report each port to optional delegates whose flags can close a
' port, keep it open or stop the loop, and they end by raising a batch AP3DLL_ event that may
' replace the error.
Imports DALDATOR.API.Err

Namespace API.Port
  ''' <summary>
  ''' Ports of the native driver plus those the plug-ins add. Every call first raises its AP3DLL_
  ''' event; a plug-in that owns the port sets result (Nothing means not handled) and the driver
  ''' is not asked. Error results are message texts; Nothing or "" means success.
  ''' </summary>
  Public Module Port

    Public Enum PORT_TYPE
      ALL = 0
      SERIAL = 1
      ETHERNET = 2
    End Enum

#Region "Events and delegates"
    Public Delegate Sub OnPortOpenedDelegate(ByRef e As PortOpenedEventArgs)
    Public Delegate Sub OnPortClosingDelegate(ByRef e As PortClosingEventArgs)
    Public Delegate Sub OnPortClosedDelegate(ByRef e As PortClosedEventArgs)

    <DebuggerDisplay("{ToString}")>
    Public Class PortOpenedEventArgs
      Public Sub New(portname As String, errormessage As String, foundportcount As Integer, openedportcount As Integer, portnumber As Integer, portopened As Boolean)
        Me.PortName = portname
        Me.ErrorMessage = errormessage
        Me.FoundPortCount = foundportcount
        Me.OpenedPortCount = openedportcount
        Me.PortNumber = portnumber
        Me.PortOpened = portopened
      End Sub
      Public ReadOnly Property PortName As String
      Public ReadOnly Property ErrorMessage As String
      Public ReadOnly Property FoundPortCount As Integer
      Public ReadOnly Property OpenedPortCount As Integer
      Public ReadOnly Property PortNumber As Integer
      Public ReadOnly Property PortOpened As Boolean
      ''' <summary>
      ''' Read by OpenPorts after the callback: CloseThisPort closes this port again, and
      ''' CloseAllPorts stops opening further ports while leaving the opened ones open.
      ''' </summary>
      Public Property CloseThisPort As Boolean
      Public Property CloseAllPorts As Boolean
      Public Overrides Function ToString() As String
        Return String.Format("{0} opened={1} {2}", PortName, PortOpened, ErrorMessage)
      End Function
    End Class

    <DebuggerDisplay("{ToString}")>
    Public Class PortClosingEventArgs
      Public Sub New(portname As String)
        Me.PortName = portname
      End Sub
      Public ReadOnly Property PortName As String
      ''' <summary>
      ''' When set by the onportclosing handler, the port stays open and ClosePort returns "", just
      ''' as on success.
      ''' </summary>
      Public Property CancelClosingThisPort As Boolean
      Public Overrides Function ToString() As String
        Return String.Format("{0} closing", PortName)
      End Function
    End Class

    <DebuggerDisplay("{ToString}")>
    Public Class PortClosedEventArgs
      Public Sub New(portname As String, errormessage As String)
        Me.PortName = portname
        ' A Nothing error is stored as "", so handlers can compare ErrorMessage without a null
        ' check.
        Me.ErrorMessage = If(errormessage, "")
      End Sub
      Public ReadOnly Property PortName As String
      ''' <summary>
      ''' The error of closing, or "".
      ''' </summary>
      Public ReadOnly Property ErrorMessage As String
      Public Overrides Function ToString() As String
        Return String.Format("{0} closed {1}", PortName, ErrorMessage)
      End Function
    End Class

    ''' <summary>
    ''' For the count and batch events, result arrives filled with the count or the last error for
    ''' handlers to change; for the per-port events it arrives as Nothing.
    ''' </summary>
    Public Event AP3DLL_ReadAvailablePortCount(ByRef result As String, porttype As PORT_TYPE)
    Public Event AP3DLL_ReadAvailablePortByIndex(ByRef result As String, param_index As Long, porttype As PORT_TYPE)
    Public Event AP3DLL_OpenPorts(ByRef result As String, ByRef foundcnt As Integer, ByRef openedcnt As Integer, discport As String, porttype As PORT_TYPE, onopenport As OnPortOpenedDelegate)
    Public Event AP3DLL_ClosePorts(ByRef result As String, discport As String, porttype As PORT_TYPE, onportclosing As OnPortClosingDelegate, onportclosed As OnPortClosedDelegate, checkwasopened As Integer)
    Public Event AP3DLL_OpenPort(ByRef result As String, port As String, n As Integer)
    Public Event AP3DLL_PortOpened(ByRef result As String, port As String)
    Public Event AP3DLL_ClosePort(ByRef result As String, port As String, onportclosing As OnPortClosingDelegate, onportclosed As OnPortClosedDelegate, checkwasopened As Integer)
#End Region

#Region "Native driver"
    ''' <summary>
    ''' porttype reaches the driver as its Int32 value; pOpenPort and pClosePort return a code that
    ''' Err.hresultToErrorMessage turns into message text.
    ''' </summary>
    Private Declare Function pReadAvailablePortCount Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadAvailablePortCount" (ByVal porttype As Int32) As Int32
    Private Declare Function pReadAvailablePortByIndex Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ReadAvailablePortByIndex" (ByVal index As Int32, ByVal porttype As Int32) As Int64
    Private Declare Function pOpenPort Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_OpenPort" (ByVal port As String) As Int32
    Private Declare Function pClosePort Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_ClosePort" (ByVal port As String) As Int32
    Private Declare Function pPortOpened Lib "C:\Windows\System32\PYAPI64.dll" Alias "PYAPI_PortOpened" (ByVal port As String) As Int32
#End Region

    ''' <summary>
    ''' The driver's ports first, then one block per plug-in, which adds its own to the count.
    ''' </summary>
    Public Function ReadAvailablePortCount(porttype As PORT_TYPE) As Integer
      ' The sum stays text through the handlers and is converted only at the end, so a handler
      ' that leaves non-numeric text makes CInt throw.
      Dim result As String = CStr(pReadAvailablePortCount(porttype))
      RaiseEvent AP3DLL_ReadAvailablePortCount(result, porttype)
      Return CInt(result)
    End Function

    Public Function ReadAvailablePortByIndex(index As Integer, porttype As PORT_TYPE) As String
      Dim result As String = Nothing
      ' Unlike the parameter lookups, plug-ins are asked first for every index, so each handler
      ' must recognise its own indexes and leave result Nothing for the rest.
      RaiseEvent AP3DLL_ReadAvailablePortByIndex(result, index, porttype)
      If Parameter.Parameter.Is3partHandled(result) Then Return result
      Return Str.Str.PtrToStr(pReadAvailablePortByIndex(index, porttype))
    End Function

    ''' <summary>
    ''' discport "" opens every available port of porttype, otherwise only discport. Each port is
    ''' reported to onopenport, whose handler may close it again or stop opening further ports.
    ''' Returns the error of the last port that failed, or "".
    ''' </summary>
    Public Function OpenPorts(ByRef foundcnt As Integer, ByRef openedcnt As Integer, discport As String, porttype As PORT_TYPE, onopenport As OnPortOpenedDelegate) As String
      Dim lasterror As String = ""
      Dim names = If(String.IsNullOrEmpty(discport), AvailablePorts(porttype), {discport})
      For i = 0 To names.Length - 1
        ' n is the position in the list, so a single named port gets 0.
        Dim err = OpenPort(names(i), i)
        ' foundcnt counts every port tried and openedcnt every success, both added to the values
        ' the caller passed in.
        foundcnt += 1
        If String.IsNullOrEmpty(err) Then openedcnt += 1 Else lasterror = err
        If onopenport Is Nothing Then Continue For
        Dim e As New PortOpenedEventArgs(names(i), err, foundcnt, openedcnt, i, String.IsNullOrEmpty(err))
        onopenport(e)
        ' Closed with no callbacks and no open check, and the result is ignored; openedcnt still
        ' counts the port.
        If e.CloseThisPort Then ClosePort(names(i), Nothing, Nothing, 0)
        ' Later ports are neither tried nor counted, but the batch event below is still raised.
        If e.CloseAllPorts Then Exit For
      Next
      ' Plug-ins get the last error and both counts by reference and may change them after the
      ' per-port loop.
      RaiseEvent AP3DLL_OpenPorts(lasterror, foundcnt, openedcnt, discport, porttype, onopenport)
      Return lasterror
    End Function

    ''' <summary>
    ''' Every port gets the same n; there are no counts, no callbacks and no batch event.
    ''' </summary>
    Public Function OpenPorts(ports As String(), n As Integer) As String
      Dim lasterror As String = ""
      For Each p In ports
        Dim err = OpenPort(p, n)
        If Not String.IsNullOrEmpty(err) Then lasterror = err
      Next
      Return lasterror
    End Function

    Public Function OpenPort(port As String, n As Integer) As String
      Dim result As String = Nothing
      RaiseEvent AP3DLL_OpenPort(result, port, n)
      If Parameter.Parameter.Is3partHandled(result) Then Return result
      Return Err.hresultToErrorMessage(pOpenPort(port))
    End Function

    Public Function PortOpened(port As String) As Boolean
      Dim result As String = Nothing
      RaiseEvent AP3DLL_PortOpened(result, port)
      ' Any non-Nothing result, even "", reports the port as open; a plug-in can report it closed
      ' only by leaving Nothing, which then asks the driver.
      If Parameter.Parameter.Is3partHandled(result) Then Return True
      Return pPortOpened(port) <> 0
    End Function

    ''' <summary>
    ''' onportclosing may keep the port open. With checkwasopened other than 0 a port that is not
    ''' open is left alone.
    ''' </summary>
    Public Function ClosePort(port As String, onportclosing As OnPortClosingDelegate, onportclosed As OnPortClosedDelegate, checkwasopened As Integer) As String
      ' With checkwasopened nonzero, a closed port returns "" before any callback or plug-in
      ' event.
      If checkwasopened <> 0 AndAlso Not PortOpened(port) Then Return ""
      If onportclosing IsNot Nothing Then
        Dim ec As New PortClosingEventArgs(port)
        ' The veto comes before the plug-in event and the driver, so neither is asked when the
        ' handler keeps the port open.
        onportclosing(ec)
        If ec.CancelClosingThisPort Then Return ""
      End If
      Dim result As String = Nothing
      RaiseEvent AP3DLL_ClosePort(result, port, onportclosing, onportclosed, checkwasopened)
      If Not Parameter.Parameter.Is3partHandled(result) Then result = Err.hresultToErrorMessage(pClosePort(port))
      ' Told after both plug-in and driver closes, with the error text or "".
      If onportclosed IsNot Nothing Then onportclosed(New PortClosedEventArgs(port, result))
      Return result
    End Function

    Public Function ClosePorts(discport As String, porttype As PORT_TYPE, onportclosing As OnPortClosingDelegate, onportclosed As OnPortClosedDelegate, checkwasopened As Integer) As String
      Dim lasterror As String = ""
      ' Ports are taken in AvailablePorts order; an empty discport closes every listed port of
      ' porttype.
      For Each p In If(String.IsNullOrEmpty(discport), AvailablePorts(porttype), {discport})
        Dim err = ClosePort(p, onportclosing, onportclosed, checkwasopened)
        If Not String.IsNullOrEmpty(err) Then lasterror = err
      Next
      ' Plug-ins may replace the last error after every port has been handled.
      RaiseEvent AP3DLL_ClosePorts(lasterror, discport, porttype, onportclosing, onportclosed, checkwasopened)
      Return lasterror
    End Function

    Friend Function AvailablePorts(porttype As PORT_TYPE) As String()
      Dim li As New List(Of String)
      ' The For bound is evaluated once, so the count is read a single time; a count of 0 gives an
      ' empty array.
      For i = 0 To ReadAvailablePortCount(porttype) - 1
        li.Add(ReadAvailablePortByIndex(i, porttype))
      Next
      Return li.ToArray
    End Function

  End Module
End Namespace
