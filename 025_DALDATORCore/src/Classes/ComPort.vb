' Wraps a System.IO.Ports.SerialPort behind the PORT base and IComPort. The constructors fix the
' name, rate and parity, Open applies one stop bit, DTR and ASCII, and the Write overloads clear
' both driver buffers before sending. SendRequest writes and then reads up to a terminator,
' turning any read error into a FAILED PortResponse. ReadBurst instead waits on an AutoResetEvent
' that a second DataReceived handler sets while the inherited _bBurst flag is on. Shared helpers
' fill WinForms combo boxes with ports, addresses, rates and parities, raising the shared
' bEventRaised flag around each programmatic selection.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Exceptions
Imports DALDATOR.Core.Interfaces
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Linq

Namespace Classes
Public Class ComPort
    Inherits PORT
    Implements IComPort

    ''' <summary>
    ''' Shows enum names, so the default constructor yields "COM1, Bd19200, Even, Closed".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.IsOpen = True Then
            Return String.Format("{0}, {1}, {2}, Opened", Me.DisplayText, Baudrate.ToString, Parity.ToString)
        Else
            Return String.Format("{0}, {1}, {2}, Closed", Me.DisplayText, Baudrate.ToString, Parity.ToString)
        End If
    End Function

    ''' <summary>
    ''' Every constructor chains to the full one, which copies these five rates into
    ''' SupportedBaudrates.
    ''' </summary>
    Public Shared ReadOnly BaudrateArray As Integer() = New Integer() {1200, 2400, 4800, 9600, 19200}


    ''' <summary>
    ''' WithEvents is what lets both DataReceived handlers below attach through Handles; SerialPort
    ''' raises that event on a worker thread, not the UI thread.
    ''' </summary>
    Private WithEvents _serialPort As SerialPort = New SerialPort
    Private _supportedBaudrates As New BaudrateCollection
    ''' <summary>
    ''' Shared by all instances; the InitComboBox helpers hold it True only while they set the
    ''' default text, and reset it in Finally even if that assignment throws.
    ''' </summary>
    Public Shared bEventRaised As Boolean
    ''' <summary>
    ''' Set by the burst DataReceived handler and waited on by ReadBurst; an AutoResetEvent releases
    ''' one wait and then resets itself.
    ''' </summary>
    Public _autoResetEvent As New AutoResetEvent(False)


    ''' <summary>
    ''' Chains to the full constructor with COM1, Bd19200 and Even parity; no constructor opens the
    ''' port.
    ''' </summary>
    Public Sub New()
        MyClass.New("COM1")
    End Sub

    Public Sub New(ByVal portname As String)
        MyClass.New(portname, Enums.Baudrate.Bd19200)
    End Sub

    Public Sub New(ByVal portname As String, ByVal baudrate As Baudrate)
        MyClass.New(portname, baudrate, System.IO.Ports.Parity.Even)
    End Sub

    Public Sub New(ByVal portname As String, ByVal baudrate As Baudrate, ByVal parity As Parity)
        'Default init
        _serialPort.PortName = portname
        _serialPort.BaudRate = baudrate
        _serialPort.Parity = parity
        ' Appends to whatever the collection already holds, so a new instance lists 1200 through
        ' 19200.
        SupportedBaudrates.AddRange(BaudrateArray)
    End Sub

    ''' <summary>
    ''' Disposes the base first, then the serial port; SerialPort.Dispose also closes an open port.
    ''' Afterwards _serialPort is Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        If _serialPort IsNot Nothing Then _serialPort.Dispose()
        _serialPort = Nothing
    End Sub

    ''' <summary>
    ''' Forwards each DataReceived to the base event with empty arguments; how many bytes it takes
    ''' to trigger depends on ReceivedBytesThreshold, which ReadBurst changes.
    ''' </summary>
    Private Sub _serialPort_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles _serialPort.DataReceived
        OnDataReceived(New PortDataReceivedEventArgs)
    End Sub


#Region " CONNECT / DISCONNECT "

    ''' <summary>
    ''' Open sets one stop bit and DTR on, and opens at the rate given to the constructor or
    ''' Baudrate.
    ''' </summary>
    Public Overrides Sub Open()
        '### new stepping (single stop bit / port wirft fehler, falls bereits offen)
        _serialPort.StopBits = StopBits.One

        '### new stepping (DtrEnable True / Programm blockiert sich, garmin ist nicht mehr kontaktierbar)
        _serialPort.DtrEnable = True

        _serialPort.Encoding = System.Text.Encoding.Default 'ANSI

        ' Only the last assignment counts, so strings and chars travel as 7-bit ASCII and any
        ' character above 127 is sent as a question mark.
        _serialPort.Encoding = System.Text.Encoding.ASCII '7-bit

        _serialPort.Open()
    End Sub

    Public Overrides Sub Close()
        _serialPort.Close()
    End Sub

#End Region


#Region " COMMUNICATION "

    ''' <summary>
    ''' Dropping both driver buffers first means a stale reply from an earlier exchange cannot be
    ''' taken for the answer to this write; output still unsent from earlier calls is lost as well.
    ''' </summary>
    Public Overrides Sub Write(ByVal byteArray As Byte())
        If byteArray Is Nothing Then Throw New ExNullParamException("byteArray")
        _serialPort.DiscardOutBuffer() 'Discards data from the serial driver's transmit buffer.
        _serialPort.DiscardInBuffer() 'Discards data from the serial driver's receive buffer.
        _serialPort.Write(byteArray, 0, byteArray.Length)
    End Sub

    Public Overrides Sub Write(ByVal charArray As Char())
        If charArray Is Nothing Then Throw New ExNullParamException("charArray")
        _serialPort.DiscardOutBuffer() 'Discards data from the serial driver's transmit buffer.
        _serialPort.DiscardInBuffer() 'Discards data from the serial driver's receive buffer.
        _serialPort.Write(charArray, 0, charArray.Length)
    End Sub

    ''' <summary>
    ''' Unlike SendRequest, this accepts an empty string, which then only clears the buffers.
    ''' </summary>
    Public Overrides Sub Write(ByVal str As String)
        If str Is Nothing Then Throw New ExNullParamException("str")
        _serialPort.DiscardOutBuffer() 'Discards data from the serial driver's transmit buffer.
        _serialPort.DiscardInBuffer() 'Discards data from the serial driver's receive buffer.
        _serialPort.Write(str)
    End Sub

    ''' <summary>
    ''' Returns the text before the terminator; the terminator itself is consumed and not returned.
    ''' If it does not arrive within timeout milliseconds, SerialPort.ReadTo throws a
    ''' TimeoutException, which reaches the caller.
    ''' </summary>
    Public Overrides Function ReadTo(ByVal str As String, ByVal timeout As Integer) As String
        Dim received As String = Nothing
        If String.IsNullOrEmpty(str) Then Throw New ExNullParamException("str")
        CheckReadExceptions(timeout)
        _serialPort.ReadTimeout = timeout
        Try
            received = _serialPort.ReadTo(str)
        Finally
        End Try
        Return received
    End Function

    ''' <summary>
    ''' Returns whatever is buffered at the moment, possibly an empty string.
    ''' </summary>
    Public Overrides Function ReadExisting(ByVal timeout As Integer) As String
        CheckReadExceptions(timeout)
        _serialPort.ReadTimeout = timeout
        Return _serialPort.ReadExisting
    End Function

    ''' <summary>
    ''' Write errors, such as a closed port, propagate to the caller; only the reading step is
    ''' turned into a FAILED response.
    ''' </summary>
    Public Overrides Function SendRequest(ByVal byteArray As Byte(), ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        If byteArray Is Nothing Then Throw New ExNullParamException("byteArray")
        Write(byteArray)
        Return getResponse(readTo, timeout)
    End Function

    Public Overrides Function SendRequest(ByVal charArray As Char(), ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        If charArray Is Nothing Then Throw New ExNullParamException("charArray")
        Write(charArray)
        Return getResponse(readTo, timeout)
    End Function

    Public Overrides Function SendRequest(ByVal str As String, ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        ' Unlike Write(String), this rejects an empty request.
        If String.IsNullOrEmpty(str) Then Throw New ExNullParamException("str")
        Write(str)
        Return getResponse(readTo, timeout)
    End Function

    ''' <summary>
    ''' Any exception from ReadTo, including a timeout or an empty terminator, becomes FAILED, with
    ''' the exception message as the response text.
    ''' </summary>
    Private Function getResponse(ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        Try
            Return New PortResponse(Me.ReadTo(readTo, timeout), PortRequestResult.SUCCESS)
        Catch ex As Exception
            Return New PortResponse(ex.Message, PortRequestResult.FAILED)
        End Try
    End Function

#End Region

#Region " COMPARING "

    ''' <summary>
    ''' Equality is by port name only, so two instances on COM3 with different rates or parity count
    ''' as equal.
    ''' </summary>
    Public Overrides Function doEquals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is IComPort Then Return False
        Return (Me.Portname = CType(obj, ComPort).Portname)
    End Function

#End Region


#Region " PROPERTIES "

    Public Overrides ReadOnly Property CommObject() As Object
        Get
            Return _serialPort
        End Get
    End Property

    Public Overrides ReadOnly Property IsOpen() As Boolean
        Get
            Return _serialPort.IsOpen
        End Get
    End Property

    Public ReadOnly Overrides Property BytesToRead() As Integer
        Get
            Return _serialPort.BytesToRead
        End Get
    End Property

    ''' <summary>
    ''' The getter casts the SerialPort's integer rate back to the enum; the setter goes through the
    ''' inherited SetNewSetting.
    ''' </summary>
    Public Property Baudrate() As Baudrate Implements IComPort.Baudrate
        Get
            Return _serialPort.BaudRate
        End Get

        Set(ByVal value As Baudrate)
            SetNewSetting(_serialPort.BaudRate, value)
        End Set
    End Property

    Public Property Parity() As Parity Implements IComPort.Parity
        Get
            Return _serialPort.Parity
        End Get

        Set(ByVal value As Parity)
            SetNewSetting(_serialPort.Parity, value)
        End Set
    End Property

    Public Property Portname() As String Implements IComPort.Portname
        Get
            Return _serialPort.PortName
        End Get

        Set(ByVal value As String)
            SetNewSetting(_serialPort.PortName, value)
        End Set

    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            Return Portname
        End Get
    End Property

    ''' <summary>
    ''' Refills the inherited _portCollection in place, so a reference returned earlier changes too.
    ''' Each entry is a new instance of the runtime type built through its one-string constructor,
    ''' so it starts with Bd19200 and Even and is not open.
    ''' </summary>
    Public Overrides ReadOnly Property AvailablePorts() As PortCollection
        Get
            _portCollection.Clear()
            For Each port As String In Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames
                _portCollection.Add(CType(Activator.CreateInstance(Me.GetType, port), IPORT))
            Next
            Return _portCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns a new array on each call, so changing it does not affect later calls.
    ''' </summary>
    Public Shared ReadOnly Property SerialPortNames() As String()
        Get
            Dim listComPorts As New List(Of String)
            listComPorts.AddRange(Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames)
            Return listComPorts.ToArray
        End Get
    End Property

    Public Property SupportedBaudrates() As BaudrateCollection Implements IComPort.SupportedBaudrates
        Get
            Return _supportedBaudrates
        End Get
        Set(ByVal value As BaudrateCollection)
            _supportedBaudrates = value
        End Set
    End Property

#End Region

#Region " SHARED METHODS "

    ''' <summary>
    ''' With no ports present, the box is left empty and unselected. If defaultCOM is not among the
    ''' ports, the first one is chosen; for example, defaultCOM COM1 with only COM3 and COM4 present
    ''' selects COM3.
    ''' </summary>
    Public Shared Sub InitComboBox_Portname(ByVal combobox As ComboBox, Optional ByVal defaultCOM As String = "COM1")
        combobox.DropDownStyle = ComboBoxStyle.DropDownList
        combobox.Items.Clear()
        combobox.SelectedIndex = -1

        If Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames.Count > 0 Then
            For Each availablePort As String In Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames
                combobox.Items.Add(availablePort)
            Next

            Try
                bEventRaised = True
                If Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames.Contains(defaultCOM) Then
                    combobox.Text = defaultCOM
                Else
                    combobox.Text = Global.DALDATOR.Core.My.Computer.Ports.SerialPortNames.Item(0)
                End If
            Finally
                bEventRaised = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds 100 decimal entries, 00 to 99, and then 64 hex entries, C0 to FF, for 164 items; for
    ''' example, i = 200 gives Hex C8.
    ''' </summary>
    Public Shared Sub InitComboBox_Address(ByVal combobox As ComboBox, Optional ByVal defaultAddress As String = "00")
        combobox.DropDownStyle = ComboBoxStyle.DropDownList
        combobox.Items.Clear()
        combobox.SelectedIndex = -1

        For i = 0 To 99
            combobox.Items.Add(i.ToString("00"))
        Next

        For i = 192 To 255
            Dim hexText = Hex(i)
            While hexText.Length < 2
                hexText = "0" + hexText
            End While

            combobox.Items.Add(hexText)
        Next

        Try
            bEventRaised = True
            combobox.Text = defaultAddress
        Finally
            bEventRaised = False
        End Try
    End Sub

    Public Shared Sub InitComboBox_Baudrate(ByVal combobox As ComboBox, Optional ByVal defaultBaudrate As Baudrate = Enums.Baudrate.Bd19200)
        combobox.DropDownStyle = ComboBoxStyle.DropDownList
        combobox.Items.Clear()
        combobox.SelectedIndex = -1

        ' Items are the Baudrate names with Bd removed, so Bd19200 shows as 19200; the default
        ' goes through the same Replace so that it matches an item.
        For Each baudrateName As String In [Enum].GetNames(GetType(Baudrate))
            combobox.Items.Add(baudrateName.Replace("Bd", ""))
        Next

        Try
            bEventRaised = True
            combobox.Text = defaultBaudrate.ToString.Replace("Bd", "")
        Finally
            bEventRaised = False
        End Try

    End Sub

    Public Shared Sub InitComboBox_Parity(ByVal combobox As ComboBox, Optional ByVal defaultParity As Parity = System.IO.Ports.Parity.Even)
        combobox.DropDownStyle = ComboBoxStyle.DropDownList
        combobox.Items.Clear()
        combobox.SelectedIndex = -1

        ' Lists the Parity names None, Odd, Even, Mark and Space in enum order.
        For Each parityName As String In [Enum].GetNames(GetType(Parity))
            combobox.Items.Add(parityName)
        Next

        Try
            bEventRaised = True
            combobox.Text = defaultParity.ToString
        Finally
            bEventRaised = False
        End Try
    End Sub


#End Region


#Region "*BURST MODE*"


    ''' <summary>
    ''' A second handler on the same event; it signals only while ReadBurst has _bBurst set.
    ''' </summary>
    Private Sub _serialPort_DataReceived__burst(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles _serialPort.DataReceived
        If _bBurst Then
            _autoResetEvent.Set()
        End If
    End Sub

    Public Overrides Function ReadBurst(ByVal bufferSize As Integer, ByVal readTo As String, ByVal timeout As Integer) As String
        Try
            ' Set first so that the Finally clears it on every exit, including an exception from
            ' CheckReadExceptions.
            _bBurst = True
            CheckReadExceptions(timeout)
            Dim serialPort As SerialPort = CType(CommObject, SerialPort)
            Dim answerString As String = ""

            'Just older (nicht mehr verwendet 06.11.12)
            If Not String.IsNullOrEmpty(readTo) Then
                serialPort.ReadTimeout = timeout
                answerString = serialPort.ReadTo(readTo)
                If answerString.Length <> bufferSize Then 'Vermutung: Häufig kommt zuerst ein x00 (Zeichen)
                    SdkLogger.Log(SdkLogTask.PortReadBurst, "#warning @ComPort.ReadBurst(), answer has bad length")
                    ' A single retry: the second read is kept whatever its length and is checked
                    ' again below.
                    answerString = serialPort.ReadTo(readTo)
                End If

            Else 'Nicht selbst gebastelte Variante (Lösung vermutlich 100%)
                ' DataReceived now fires only once at least bufferSize bytes are buffered, so the
                ' event marks a complete burst. The setting stays after the call and also governs
                ' the plain DataReceived forwarding. A value below 1 makes SerialPort throw.
                serialPort.ReceivedBytesThreshold = bufferSize
                ' Bytes already buffered when ReadBurst is entered are dropped and the event is
                ' reset, so only data arriving from here on can release the wait.
                serialPort.DiscardInBuffer()
                _autoResetEvent.Reset()
                ' The wait result is ignored; after a timeout, whatever has arrived is read anyway
                ' and judged by the checks below.
                _autoResetEvent.WaitOne(timeout)
                answerString = ReadExisting(timeout)
            End If

            ' This check runs before the emptiness check. With bufferSize 8 and no answer, the
            ' empty string has length 0, so the bad-length call is reached first.
            If answerString.Length <> bufferSize Then ThroPortBurstBadReadLengthException(Nothing) 'Falsche Anzahl ausgewerteter Bytes
            If String.IsNullOrEmpty(answerString) Then ThrowTimeoutException(Nothing) 'nicht korrekt geantwortet
            Return answerString
        Finally
            _bBurst = False
        End Try
    End Function

#End Region

End Class
End Namespace
