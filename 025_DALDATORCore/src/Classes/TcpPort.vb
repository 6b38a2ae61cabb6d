Imports System.Threading
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Imports System.Net
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Diagnostics

Namespace Classes
''' <summary>
''' Backport einer PORT-Klasse für Prior 900
''' </summary>
''' <remarks></remarks>
Public Class TcpPort
    Inherits PORT
    Implements ITcpPort

    ''' <summary>
    ''' One socket and one receive buffer per port; Open creates a new socket each time.
    ''' </summary>
    Friend _socket As Socket
    Friend _bytesToRead As Integer
    Friend _unhandledAsyncException As Exception

    Friend _receiveBuffer As Byte()
    Friend _asyncResult As System.IAsyncResult
    ''' <summary>
    ''' Set by the receive callback, on data or on error, to wake a ReadExisting that is waiting.
    ''' </summary>
    Private _autoResetEvent As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' True while a BeginReceive is outstanding, so a second receive is never started into the same
    ''' buffer.
    ''' </summary>
    Private _bBeginnNewReceive As Boolean
    Private _openTimeout As Integer
    Private _ip As String
    Private _portnumber As Integer

#Region "Konstruktoren"

    Public Sub New()
        Me.New("192.168.1.10", 2000)
    End Sub

    Public Sub New(ByVal ip As String, ByVal portnumber As Integer)
        Me.New(ip, portnumber, 3000)
    End Sub

    ''' <summary>
    ''' openTimeout (ms) bounds the connect wait in Open and is also used as the socket
    ''' ReceiveTimeout.
    ''' </summary>
    Public Sub New(ByVal ip As String, ByVal portnumber As Integer, ByVal openTimeout As Integer)
        Me.IP = ip
        Me.Portnumber = portnumber
        _openTimeout = openTimeout
    End Sub

#End Region

#Region "Port vervollständigen"


#Region "Konstruktor"


    ''' <summary>
    ''' Gibt den sauberen DisplayText zurück inkl. Offen / Geschlossen-String
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        If IsOpen Then
            Return String.Format("{0}, Opened", DisplayText)

        Else
            Return String.Format("{0}, Closed", DisplayText)
        End If
    End Function

#End Region

#Region "Dispose / Finalizer"

    ''' <summary>
    ''' Clears the socket reference after base disposal, so IsOpen reports False afterwards.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        If _socket IsNot Nothing Then
            _socket = Nothing
        End If

    End Sub

#End Region

#Region "Modulfunktionen"

    ''' <summary>
    ''' Connects asynchronously and polls every 10 ms until the socket reports Connected, the
    ''' connect callback stores an exception, or openTimeout elapses. The connect callback also
    ''' starts the first receive.
    ''' </summary>
    Public Overrides Sub Open()
        If (IsOpen) Then
            ThrowPortOpenedException(Nothing)
        End If

        Dim et As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(IP), Portnumber)
        _socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        _socket.BeginConnect(et, AddressOf _socket_onConnected, _socket)

        _socket.ReceiveTimeout = _openTimeout

        'warte darauf, dass IsOpen = true
        Dim timeoutEnd As DateTime = DateTime.Now.AddMilliseconds(_openTimeout)

        _unhandledAsyncException = Nothing
        While True
            If (IsOpen) Then
                Return
            End If

            If _unhandledAsyncException IsNot Nothing Then
                Throw _unhandledAsyncException
            End If

            If DateTime.Compare(DateTime.Now, timeoutEnd) > 0 Then
                Dim str As Object = _socket.RemoteEndPoint
                'Berücksichtigen hier für Timeout-Exception bzw. Portinfo-Ausgabe, zumindest, wenn Gerät ausgeschaltet / Falsche IP
                Throw New TimeoutException(String.Format("No response from {0}, {1}. Check power supply, connection, ip address and port number.", Me.IP, Me.Portnumber))
            End If

            System.Threading.Thread.Sleep(10)

        End While

    End Sub

    ''' <summary>
    ''' Runs on a background thread and cannot throw to the caller, so errors are parked in
    ''' _unhandledAsyncException for Open or ReadExisting to throw.
    ''' </summary>
    Protected Overridable Sub _socket_onConnected(ByVal asyncResult As System.IAsyncResult)
        Try
            _asyncResult = asyncResult

            _socket.EndConnect(asyncResult)
            'begin receiving
            _socket_beginNewReceive()
        Catch ex As Exception
            _unhandledAsyncException = ex
        End Try
    End Sub

    ''' <summary>
    ''' Wird vom Socket aufgerufen (als eigener Thread), sobald Daten im Buffer liegen
    ''' </summary>
    ''' <param name="asyncResult"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub _socket_onDataReceived(ByVal asyncResult As IAsyncResult)
        'Den asynchronen Empfanang wieder auf False schalten
        _bBeginnNewReceive = False

        If Not (Me.IsOpen) Then
            'Port ist schon geschlossen:
            _unhandledAsyncException = New ExPortClosedException()
        End If

        Try
            ' Read data from the remote device.
            _bytesToRead = _socket.EndReceive(asyncResult)

            OnDataReceived(New PortDataReceivedEventArgs)

            _autoResetEvent.Set()

        Catch ex As Exception
            _unhandledAsyncException = ex
            _autoResetEvent.Set()

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Starts one asynchronous receive. It returns at once in burst mode or while a receive is
    ''' pending, so callers may call it after every write or read. receiveBufferSize takes effect
    ''' only when no buffer exists yet, that is, after Open or Close; later calls reuse the existing
    ''' size.
    ''' </summary>
    Protected Overridable Sub _socket_beginNewReceive(Optional ByVal receiveBufferSize As Integer = 512)
        Try
            'FALL 1: Im BurstMode: nicht neu beginnen
            If _bBurst Then
                Return
            End If

            'FALL 2: Receive-Process wurde bereits begonnen, noch nicht abgeschlossen:
            If _bBeginnNewReceive Then
                Return
            End If

            _unhandledAsyncException = Nothing

            If _receiveBuffer Is Nothing Then
                Array.Resize(_receiveBuffer, receiveBufferSize)
            Else
                'ReceiveBuffer wird erneut benutzt
                For n As Integer = 0 To _bytesToRead - 1
                    _receiveBuffer(n) = 0
                Next
            End If

            _bytesToRead = 0

            _socket.ReceiveBufferSize = _receiveBuffer.Length()
            ' Set before BeginReceive: its callback clears the flag and may run before BeginReceive returns.
            _bBeginnNewReceive = True
            _socket.BeginReceive(_receiveBuffer, _
                           0, _
                           _receiveBuffer.Length(), _
                           SocketFlags.None, _
                           AddressOf _socket_onDataReceived, _
                           _socket)
            _socket.ReceiveBufferSize = _receiveBuffer.Length()

        Catch ex As Exception
            _bBeginnNewReceive = False
            _unhandledAsyncException = ex

        End Try
    End Sub

    Public Overrides Sub Close()
        If Not (Me.IsOpen) Then
            Return
        End If

        Try
            _socket.EndReceive(_asyncResult)

        Catch ex As Exception
            'in Anbetracht der Tatsache, dass der Socket ggf. keine Operation durchführt, 
            'wird ein Laufzeitfehler ausgelöst.
            'Dieser Fehler kann ignoriert werden

        End Try

        _socket.Shutdown(SocketShutdown.Both)
        _socket.Close()
        _bytesToRead = 0
        ' Discarding the buffer makes the next receive allocate a new one with the size requested
        ' then.
        _receiveBuffer = Nothing

    End Sub

#End Region

#Region "Read / Write"


    Public Overrides Sub Write(ByVal charArray() As Char)
        Me.Write(System.Text.Encoding.ASCII.GetBytes(charArray))
    End Sub

    Public Overrides Sub Write(ByVal str As String)
        Me.Write(System.Text.Encoding.ASCII.GetBytes(str))
    End Sub

    ''' <summary>
    ''' Requires an open socket. After sending, a receive is started if none is pending, so the
    ''' reply is captured.
    ''' </summary>
    Public Overrides Sub Write(ByVal byteArray() As Byte)

        If Me.CommObject Is Nothing Then
            ThrowPortClosedException(Nothing)
        End If
        If Not Me.IsOpen Then
            ThrowPortClosedException(Nothing)
        End If
        If byteArray Is Nothing Then
            Throw New ExNullParamException("byteArray")
        End If

        _socket.Send(byteArray, byteArray.Length(), SocketFlags.None)

        'Abschließend immer neu empfangen!

        _socket_beginNewReceive()

    End Sub

    ''' <summary>
    ''' Reads one chunk through ReadExisting and compares str at every offset. It returns the text
    ''' before the first match, without str, and drops everything after it. No match in the chunk
    ''' throws TimeoutException, even if time remains.
    ''' </summary>
    Public Overrides Function ReadTo(ByVal str As String, ByVal timeout As Integer) As String

        Dim sub_result As String = Nothing
        Dim strRead As String
        Dim strLastTry As String
        Dim strCurRead As String

        Try

            'Vorabfehlerung...
            If String.IsNullOrEmpty(str) Then
                Throw New ExNullParamException("str")
            End If

            'im timeout entsprechend zeitgeregelt
            strRead = Me.ReadExisting(timeout)
            strLastTry = ""
            strCurRead = ""

            For startIndex As Integer = 0 To strRead.Length() - 1

                If (startIndex + str.Length()) <= strRead.Length() Then

                    strCurRead = ""

                    For n As Integer = startIndex To (startIndex + str.Length() - 1)
                        strCurRead &= strRead(n)
                    Next

                    If strCurRead = str Then
                        sub_result = strLastTry
                        Exit For

                    Else
                        strLastTry &= strRead(startIndex)
                    End If

                End If

            Next

            If sub_result Is Nothing Then
                'TIMEOUTEX
                Throw New TimeoutException()
            End If

        Finally
            Me._socket_beginNewReceive()
        End Try

        Return sub_result
    End Function

    ''' <summary>
    ''' Returns what the last receive delivered, or waits up to timeout ms for the next one. A
    ''' parked async error is thrown once and then cleared. Each byte becomes one Char of the same
    ''' code, so values above 127 are kept, unlike the ASCII encoding used by Write.
    ''' </summary>
    Public Overrides Function ReadExisting(ByVal timeout As Integer) As String

        Try
            'Einen Receivepron einleiten, wenn dies nicht schon der Fall ist!
            CheckReadExceptions(timeout)
            If _unhandledAsyncException IsNot Nothing Then
                Dim unhandledException As Exception = _unhandledAsyncException
                _unhandledAsyncException = Nothing
                Throw unhandledException

            End If

            If (_bytesToRead > 0) Then
                'es liegen bereits bytes zum auslesen an 

            Else

                'warten bis AutoReset günstig gesetzt wird
                _autoResetEvent.Reset()
                _autoResetEvent.WaitOne(timeout)
                'Wartezeit wird auch verlassen, wenn er nur abgebrochen wird, wenn Character erhalten wurden.
                If _unhandledAsyncException IsNot Nothing Then
                    Throw _unhandledAsyncException
                End If

                'wenn wirklich kein Datenbyte empfangen werden konnte, wird ein ReadTimeout geworden!
                If (_bytesToRead = 0) Then
                    Throw New TimeoutException()
                End If

            End If

            'Werte abfragen und allocations nur zur rückgabe
            Dim str_returnValue As String = ""

            For n As Integer = 0 To _bytesToRead - 1
                str_returnValue &= Convert.ToChar(_receiveBuffer(n))
            Next

            Return str_returnValue

        Finally
            'Abschließend immer neu empfangen!
            Me._socket_beginNewReceive()
        End Try
    End Function

    ''' <summary>
    ''' Nothing input and write errors throw. Read errors come back as a FAILED response instead.
    ''' </summary>
    Public Overrides Function SendRequest(ByVal byteArray() As Byte, ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        If byteArray Is Nothing Then
            Throw New ExNullParamException("byteArray")
        End If

        Me.Write(byteArray)

        Return getResponse(readTo, timeout)

    End Function

    Public Overrides Function SendRequest(ByVal charArray() As Char, ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        If charArray Is Nothing Then
            Throw New ExNullParamException("charArray")
        End If

        Me.Write(charArray)
        Return getResponse(readTo, timeout)

    End Function

    Public Overrides Function SendRequest(ByVal str As String, ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        If String.IsNullOrEmpty(str) Then
            Throw New ExNullParamException("str")
        End If

        Me.Write(str)
        Return getResponse(readTo, timeout)
    End Function

    ''' <summary>
    ''' Any read error, including a timeout, becomes a FAILED response whose Answer is the exception
    ''' message.
    ''' </summary>
    Private Function getResponse(ByVal readTo As String, ByVal timeout As Integer) As PortResponse
        Try
            Return New PortResponse(Me.ReadTo(readTo, timeout), PortRequestResult.SUCCESS)

        Catch ex As Exception
            Return New PortResponse(ex.Message, PortRequestResult.FAILED)

        End Try
    End Function

#End Region

#End Region

#Region "Abstrakte / bereits implementierte Eigenschaften"

    ''' <summary>
    ''' Two ports are equal when IP and port number match.
    ''' </summary>
    Public Overrides Function doEquals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is ITcpPort Then
            Return False
        Else
            Return IP = CType(obj, TcpPort).IP AndAlso Portnumber = CType(obj, TcpPort).Portnumber

        End If

    End Function

#Region "geerbt, aber nicht vererbt und dennoch implementiert"


    Public Overrides ReadOnly Property CommObject As Object
        <DebuggerNonUserCode()> Get
            Return _socket
        End Get
    End Property

    ''' <summary>
    ''' Reflects Socket.Connected, which reports the state as of the last socket operation.
    ''' </summary>
    Public Overrides ReadOnly Property IsOpen() As Boolean
        <DebuggerNonUserCode()> Get
            If _socket Is Nothing Then
                Return False
            Else
                Return _socket.Connected()
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property BytesToRead() As Integer
        <DebuggerNonUserCode()> Get
            Return _bytesToRead
        End Get
    End Property

#End Region

#Region "Sonstige"

    ''' <summary>
    ''' IP-Adresse des Geräts
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IP As String Implements ITcpPort.IP
        Get
            Return _ip
        End Get
        Set(ByVal value As String)
            SetNewSetting(_ip, value)
        End Set
    End Property

    ''' <summary>
    ''' Portnummer des Geräts
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Portnumber As Integer Implements ITcpPort.Portnumber
        Get
            Return _portnumber
        End Get
        Set(ByVal value As Integer)
            SetNewSetting(_portnumber, value)
        End Set
    End Property

#End Region

#End Region

#Region "Discover"

    ''' <summary>
    ''' Wird als Hauptport des Devicemanagement verwendet um Devices im Netzwerk zu finden!
    ''' </summary>
    ''' <remarks></remarks>
    Dim _flag_mainPort_4discover As Integer = -1

    ''' <summary>
    ''' Discovery ports (port number -1) show only the IP.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayText As String
        Get
            If Portnumber = _flag_mainPort_4discover Then
                Return String.Format("{0}", IP)

            Else
                Return String.Format("{0}, {1}", IP, Portnumber.ToString())
            End If

        End Get
    End Property

    Public Overrides ReadOnly Property AvailablePorts As PortCollection
        Get
            'Bei Modulsuche:
            '1) aktuelle Liste löschen
            _portCollection.Clear()

            Dim arr_ip As String() = EtSearch.AvailableNetworks()

            '2) Objekte hinzufügen
            For Each ipObj As String In arr_ip
                If Not (ipObj = "255.255.255.255") Then
                    _portCollection.Add(CType(Activator.CreateInstance(Me.GetType, ipObj, _flag_mainPort_4discover), IPORT))
                End If

            Next

            Return _portCollection
        End Get
    End Property

#End Region

#Region "Shared"

    Public Shared ReadOnly Property AvailableNetworks() As String()
        Get
            Return EtSearch.AvailableNetworks()
        End Get
    End Property

#End Region


    ''' <summary>
    ''' The receive is started before burst mode is set, so the reads inside do not restart
    ''' receiving. Its buffer, made at Open, may be smaller than bufferSize, also when the receive
    ''' was already pending: its chunk is then awaited, and the buffer grows to bufferSize and takes
    ''' what else has arrived, as a receive with bufferSize would. Burst mode is cleared again even
    ''' on exceptions, and then the next receive starts, so a later read does not return this chunk
    ''' again. An empty readTo returns the raw chunk.
    ''' </summary>
    Public Overrides Function ReadBurst(ByVal bufferSize As Integer, ByVal readTo As String, ByVal timeout As Integer) As String

        Try
            'Empfangspuffergröße
            Me._socket_beginNewReceive(bufferSize)
            Me._bBurst = True
            If _receiveBuffer.Length < bufferSize Then
                ReadExisting(timeout)
                Array.Resize(_receiveBuffer, bufferSize)
                If _socket.Available > 0 Then _bytesToRead += _socket.Receive(_receiveBuffer, _bytesToRead, Math.Min(_socket.Available, bufferSize - _bytesToRead), SocketFlags.None)
            End If
            'Jetzt ReadTo Inkl. Exceptionzureichen!
            'wenn readTo =Nothing, gibt ReadExisting zurück.

            If String.IsNullOrEmpty(readTo) Then
                Return ReadExisting(timeout)

            Else
                Return Me.ReadTo(readTo, timeout)

            End If

        Finally
            Me._bBurst = False
            Me._socket_beginNewReceive()
        End Try

    End Function

End Class
End Namespace
