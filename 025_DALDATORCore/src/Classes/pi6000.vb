Imports DALDATOR.Core.Structures

Namespace Classes
    ''' <summary>
    ''' pi6000NotConnectedException is thrown If method requires the pi6000 To be connected but it is Not.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000NotConnectedException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("No PI6000 is connected")
        End Sub
    End Class
    ''' <summary>
    ''' pi6000NotFoundException is thrown If method requires the pi6000 To be found, but it Is Not.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000NotFoundException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("No PI6000 is found")
        End Sub
    End Class
    ''' <summary>
    ''' pi6000ConnectedException is thrown If method requires the pi6000 To be Not connected, but it Is.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000ConnectedException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("PI6000 is connected")
        End Sub
    End Class
    ''' <summary>
    ''' pi6000NoPyroFoundException Is thrown If no pyrometer found by pi6000.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000NoPyroFoundException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("No pyrometer is connected to pi6000")
        End Sub
    End Class

    ''' <summary>
    ''' pi6000WaitException is thrown If temperature being reached.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000WaitException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("WAIT")
        End Sub
    End Class

    ''' <summary>
    ''' pi6000LostException is called if the port is opened but the pi6000 is not found
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000LostException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("pi6000 lost")
        End Sub
    End Class
    ''' <summary>
    ''' pi6000AnswerNoException is thrown If pi6000 answers command with 'no', meaning that command Or its parameter(s) incorrect
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000AnswerNoException : Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
        Public Sub New()
            MyBase.New("pi6000 reports that the passed parameter(s) is/are incorrect")
        End Sub
    End Class

    ''' <summary>
    ''' pi6000 encapsulates all operations possible with PI6000
    ''' </summary>
    ''' <remarks></remarks>
    Public Class pi6000
        Public Sub New()
        End Sub

        Private _piAddress As String 'piAddress=pyrometerAddress since 2006-02-09
        ''' <summary>The PI6000 address. Can be changed
        ''' only after closing the port. In case of PI6000s connected through RS422-RS232 switch to 99, in case
        ''' PI6000s are connected through RS232-RS232 to 31.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property piAddress() As String
            Get
                Return _piAddress
            End Get
            Set(ByVal Value As String)
                _piAddress = Value
            End Set
        End Property
        Private _piVersion As String
        ''' <summary>
        ''' The PI6000 version
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>The first chars 'pi' do not go</remarks>
        Public Overridable Property piVersion() As String
            Get
                Return _piVersion
            End Get
            Set(ByVal Value As String)
                _piVersion = Value
            End Set
        End Property

        Private _port As IO.Ports.SerialPort

        ''' <summary>
        ''' <b>True</b> If com port Is opened <b>False</b> else
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property Connected() As Boolean
            Get
                ' This only shows the port is open, not that the device answers.
                ' TryThrowPi6000LostException probes the device.
                Return Not _port Is Nothing AndAlso _port.IsOpen
            End Get
        End Property
        Public Overridable Sub Connect(ByVal portName As String, Optional ByVal baudRate As Integer = 19200, Optional ByVal pyrometerAddress As String = "99")
            ' This function tries To find pi6000 looking At port portName And baudRate.
            'If no pi6000 found at port
            '   i.e. if no "81" answer to the "ve" command then pi6000NotFoundException is thrown.
            '   pi6000ConnectedException if pi6000 already connected
            '   Else if no pyrometer found by pi6000, then pi6000NoPyroFoundException Is thrown
            ' Afterwards the Param's and Setting's read.

            If Connected Then
                Throw New pi6000ConnectedException
            End If

            ' 8 data bits, even parity, one stop bit.
            _port = New IO.Ports.SerialPort(portName, baudRate, IO.Ports.Parity.Even, 8, IO.Ports.StopBits.One)
            ' Must be set before the calls below, because they use piAddress.
            _piAddress = pyrometerAddress

            _port.Open()
            ' ReadTo throws TimeoutException after this long, which SendToPortAndWaitForResponse
            ' treats as a failed attempt.
            _port.ReadTimeout = 1000

            ' Stays True unless every step succeeds. Finally then closes and drops the port on any
            ' failure, including exceptions from ReadSettings or ReadPyroParam, so Connected stays
            ' False.
            Dim bOnError As Boolean = True
            Try
                _port.Write(vbCr) 'To clear output string on paramReader.
                Threading.Thread.Sleep(100)

                'Trying To find pi6000-Variables
                Dim s As String
                Try
                    s = SendToPortAndWaitForResponse(pyrometerAddress & "ve" & vbCr)
                Catch ex As Exception
                    s = ""
                End Try

                ' A reply starting with "81" is what identifies the device. No reply or any other
                ' reply ends as pi6000NotFoundException.
                If Not s Is Nothing AndAlso s.StartsWith("81") Then 've-Command found
                    _piVersion = SendToPortAndWaitForResponse(pyrometerAddress & "vs" & vbCr)
                    ' Sent as a write command so a "no" reply is treated as a failed attempt and
                    ' retried; at the deadline it raises pi6000AnswerNoException.
                    SendToPortAndWaitForResponse(piAddress & "fh0" & vbCr, True) 'stop any AvgBuilder measure
                    ReadSettings()
                    ReadPyroParam()
                    bOnError = False
                Else
                    Throw New pi6000NotFoundException
                End If
            Finally
                If bOnError Then
                    _port.Close()
                    _port = Nothing
                End If
            End Try
        End Sub

        Public Overridable Sub Disconnect()
            If Not Connected Then
            Else
                Try
                    ' Errors are ignored so the port is still closed even if the device no longer
                    ' answers.
                    StopManualOperating()
                Catch ex As Exception
                    ' if the pi6000 is manually operating -> terminate now
                    'just try
                End Try

                _port.Close()
                _port.Dispose()
                _port = Nothing
                ' Cached device values are reset so properties do not show a disconnected device's
                ' state.
                _ymax = 0
                _kp = 0
                _Ti__in10ms = 0
                _temperatureWanted = 0
                _ycur = 0
                _temperatureActual = 0
                _piVersion = Nothing

                _running = False
                _pyroAddress = Nothing
                _pyroTotalRange = Nothing
                _pyroSubRange = Nothing
                _pyroName = Nothing
                _pyroAimingLight = False
            End If
        End Sub

        Public Sub WriteToPORT(ByVal s As String)
            PORT.Write(s)
            Global.DALDATOR.Core.My.Application.Log.WriteEntry(String.Format("T: {0}+CR", s.Replace(vbCr, String.Empty)))
        End Sub
        Public Function ReadFromPORT() As String
            ' ReadTo strips the CR terminator, so callers get the bare answer.
            Dim s As String = PORT.ReadTo(vbCr)
            Global.DALDATOR.Core.My.Application.Log.WriteEntry(String.Format("R: {0}+CR", s))
            Global.DALDATOR.Core.My.Application.Log.WriteEntry(" ")
            Return s
        End Function

        ''' <summary>
        ''' Sends a command to piPort and waits for a response. The command is retried for up to 3 sec
        ''' </summary>
        ''' <param name="s">The command to be executed</param>
        ''' <param name="isWriteCommand">default = <b>False</b>. <b>True</b> to throw special exception if answer is 'no' 
        ''' meaning that command or its parameter(s) incorrect</param>
        ''' <returns>Answer Or an empty string if no answer in 3 sec</returns>
        ''' <remarks>This function does NOT refresh any Value in pi6000obj or even the pi6000obj.Connected Property</remarks>
        Public Function SendToPortAndWaitForResponse(ByVal s As String, Optional ByVal isWriteCommand As Boolean = False) As String
            'isWriteCommand necessary For distinguishing 'no answer' And 'answered with no'
            Dim data As String = s
            Dim TimeOut As DateTime = DateTime.Now.AddMilliseconds(3000)
            Dim ex As Exception

            ' Any failure, including the 1000 ms ReadTo timeout, leads to another attempt until
            ' the 3 s deadline. The deadline is only checked after a failure, so the total can
            ' exceed 3 s by about one read timeout.
            Do
                Try
                    WriteToPORT(data)
                    s = ""
                    s = ReadFromPORT()
                    If String.IsNullOrEmpty(s) Then Throw New pi6000LostException()
                    If isWriteCommand AndAlso s.StartsWith("no") Then Throw New pi6000AnswerNoException()
                    Exit Do
                Catch ex
                    s = ""
                    If DateTime.Now < TimeOut Then
                        ' A bare CR ends any partly received command on the device before the next
                        ' attempt.
                        WriteToPORT(vbCr)
                        Threading.Thread.Sleep(10)
                    Else
                        If TypeOf ex Is pi6000AnswerNoException Then Throw
                        Exit Do
                    End If
                End Try
            Loop
            ' Empty if no attempt succeeded before the deadline.
            Return s
        End Function

        Public Overridable Property PORT() As IO.Ports.SerialPort
            Get
                Return _port
            End Get
            Set(ByVal Value As IO.Ports.SerialPort)
                _port = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads The PI6000-PyrometerParameters. Throws pi6000NotConnectedException if not connected. 
        ''' Throws pi6000NoPyroFoundException if PI6000 connected but No pyrometer found.
        ''' </summary>
        ''' <remarks>pyroName: populated each time if pi6000 is connected and pyrometer found. Else Nothing.
        ''' <para>
        ''' pyroTotalRange, pyroSubRange, pyroAimingLight: Not nothing(!) Else don't change</para></remarks>
        Public Overridable Sub ReadPyroParam()
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            Dim s As String

            s = SendToPortAndWaitForResponse(piAddress & "pa" & vbCr)

            ' The first two characters of the "pa" answer are the pyrometer address. It prefixes
            ' every pyrometer command below.
            _pyroAddress = Mid(s, 1, 2)

            If _pyroAddress = "FF" Then
                Throw New pi6000NoPyroFoundException
            End If

            Try
                ' Cleared before each query so a failed query does not leave the previous
                ' pyrometer's values.
                _pyroTotalRange = Nothing
                s = SendToPortAndWaitForResponse(PyroAddress & "mb" & vbCr)
                ' The answer holds two 4-digit hex values, minimum then maximum. For example
                ' "02BC0DAC" gives 700 to 3500.
                _pyroTotalRange.Min = Val("&H" & Mid(s, 1, 4))
                _pyroTotalRange.Max = Val("&H" & Mid(s, 5, 4))
            Catch ex As Exception

            End Try

            Try
                _pyroSubRange = Nothing
                s = SendToPortAndWaitForResponse(PyroAddress & "me" & vbCr)
                _pyroSubRange.Min = Val("&H" & Mid(s, 1, 4))
                _pyroSubRange.Max = Val("&H" & Mid(s, 5, 4))
            Catch ex As Exception

            End Try

            Try
                _pyroName = SendToPortAndWaitForResponse(PyroAddress & "na" & vbCr)
            Catch ex As Exception
                _pyroName = "<Unknown pyro>"
            End Try

            Try
                _pyroAimingLight = False
                s = SendToPortAndWaitForResponse(PyroAddress & "la" & vbCr)
                ' Only the first character counts. "1" means on, and anything else, including an
                ' empty answer, means off.
                s = Mid(s, 1, 1)

                _pyroAimingLight = s = "1"
            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Writes the aiming light setting to the pyrometer.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub WritePyroParam_AimingLight()
            ' Sends the cached flag. Set PyroAimingLight first. Failures are ignored.
            Try
                'Update the property to PI6000
                If _pyroAimingLight Then
                    SendToPortAndWaitForResponse(PyroAddress & "la1" & vbCr)
                Else
                    SendToPortAndWaitForResponse(PyroAddress & "la0" & vbCr)
                End If
            Catch ex As Exception

            End Try

        End Sub

        Public Overridable Sub TryThrowPi6000NoPyroFoundException()
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            Dim s As String = SendToPortAndWaitForResponse(piAddress & "pa" & vbCr)
            If Mid(s, 1, 2) = "FF" Then 'No Pyro found
                Throw New pi6000NoPyroFoundException
            End If
        End Sub

        Public Overridable Sub TryThrowPi6000LostException()
            Try
                ' Not being connected is not treated as lost.
                If Not Connected Then Exit Sub
                'SendToPortAndWaitForResponse ve command does not change the setting of PI6000.
                'It is ok to check if connected.
                If String.IsNullOrEmpty(SendToPortAndWaitForResponse(piAddress & "ve" & vbCr)) Then Throw New pi6000LostException
            Catch ex As Exception
                Throw New pi6000LostException
            End Try
        End Sub

        Private _pyroAddress As String
        Public Overridable ReadOnly Property PyroAddress() As String
            Get
                Return _pyroAddress
            End Get
        End Property

        Private _pyroTotalRange As Range
        Public Overridable ReadOnly Property PyroTotalRange() As Range
            Get
                Return _pyroTotalRange
            End Get
        End Property
        'This setting is read out of pi6000, set to the pi6000 and not stored in eeprom
        Private _pyroAimingLight As Boolean

        Public Overridable Property PyroAimingLight() As Boolean
            Get
                Return _pyroAimingLight
            End Get
            Set(ByVal Value As Boolean)
                _pyroAimingLight = Value
            End Set
        End Property

        Private _pyroSubRange As Range
        Public Overridable ReadOnly Property PyroSubRange() As Range
            Get
                Return _pyroSubRange
            End Get
        End Property
        Private _pyroName As String
        Public Overridable ReadOnly Property PyroName() As String
            Get
                Return _pyroName
            End Get
        End Property

        'This setting is read out of pi6000, set to the pi6000 and not stored in eeprom
        Public Sub ReadSettings()
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            Dim s As String = SendToPortAndWaitForResponse(piAddress & "Xe" & vbCr)
            ' A timeout returns an empty string rather than Nothing, and that is rejected by the
            ' length check below.
            If s Is Nothing Then
                Throw New Exception("pi6000 or reference pyrometer lost: Reason: " & vbCrLf & vbCrLf & "Answer=null")
            End If
            ' Layout: position 1 is the run flag, 2-5 the setpoint, 6-9 Ymax, 10-13 Ti and 14-17
            ' Kp, all hex. For example "1" & "01F4" & "01F4" & "0032" & "000A" gives running, 500
            ' °C, 50.0 %, Ti 500 ms and Kp 1.0.
            If s.Length <> 17 Then
                Throw New Exception("pi6000 or reference pyrometer does not respond properly: Reason: " & vbCrLf & vbCrLf & "Answer Length not equal expected char count = 17chars")
            End If

            Dim runChar As String = Mid(s, 1, 1)
            Dim tempWanted As String = Mid(s, 2, 4)
            Dim y_max As String = Mid(s, 6, 4)
            Dim ti As String = Mid(s, 10, 4)
            Dim kp As String = Mid(s, 14, 4)

            _running = runChar = "1"
            'Switched 'On': flag to set = True,  Switched 'Off': flag to set = False
            TemperatureWanted = Val("&H" & tempWanted)
            Ymax = Val("&H" & y_max) / 10
            Ti__in10ms = CInt("&H" & ti)
            Kp = Val("&H" & kp) / 10
        End Sub

        Public Sub WriteSettings()
            ' Keeps the current run state. While stopped, this sends only "0", and the local
            ' setpoint and gain changes are replaced by the device's values.
            WriteSettings(Running, True)
        End Sub

        ''' <summary>
        ''' Sends the settings to the pi6000 after verifying that the settings are correct for the corresponding property its Get Property procedure is satisfied
        ''' </summary>
        ''' <param name="bPi6000start"></param>
        ''' <param name="bAcceptSettings"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub WriteSettings(ByVal bPi6000start As Boolean, ByVal bAcceptSettings As Boolean)
            'bAcceptSettings: flag 'True' if wanted params are to be accepted by the pi6000, 
            'flag 'False' if the wanted params are to be ignored e.g. when switching 'Off' the pi6000
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            Dim s As String

            Dim privateKp As Double = Kp
            Dim privateTi__in10ms As Double = Ti__in10ms
            Dim privateTemperatureWanted As Double = TemperatureWanted
            Dim privateYmax As Double = Ymax

            Dim runningChar As String = Nothing
            Dim temperatureWantedAsString As String = Nothing
            Dim ymaxAsString As String = Nothing
            Dim ti__in10msAsString As String = Nothing
            Dim kpAsString As String = Nothing

            If bPi6000start Then
                runningChar = "1"
                If bAcceptSettings Then
                    temperatureWantedAsString = cc(Hex(TemperatureWanted), 4)
                    ymaxAsString = cc(Hex(Ymax * 10), 4)
                    ti__in10msAsString = cc(Hex(Ti__in10ms), 4)
                    kpAsString = cc(Hex(Kp * 10), 4)
                End If
            Else
                runningChar = "0"
            End If


            ' The frame is one run character plus four 4-digit hex fields: setpoint, Ymax in
            ' tenths, Ti in 10 ms units, and Kp in tenths. That is 17 characters, the length
            ' ReadSettings checks. When bAcceptSettings is False the fields stay Nothing and only
            ' "0" follows "Xe".
            s = runningChar & _
                temperatureWantedAsString & _
                ymaxAsString & _
                ti__in10msAsString & _
                kpAsString

            ' Sent as a write command, so a "no" reply counts as a failed attempt and is retried;
            ' at the deadline it raises pi6000AnswerNoException. ReadSettings then reloads the
            ' values as the device holds them, replacing whatever was set locally.
            SendToPortAndWaitForResponse(piAddress & "Xe" & s & vbCr, True)
            ReadSettings()
        End Sub

        ''' <summary>
        ''' Keeps the rightmost length characters, or left-pads with zeros to that length. For
        ''' example, ("1F4", 4) gives "01F4" and ("12345", 4) gives "2345", so any value above FFFF
        ''' loses its high digits.
        ''' </summary>
        Private Function cc(ByVal s As String, ByVal length As Integer) As String
            If s.Length > length Then
                Do Until s.Length = length
                    s = Mid(s, 2, s.Length - 1)
                Loop
            Else
                Do While s.Length < length
                    s = "0" & s
                Loop
            End If
            Return s
        End Function

        Private _ymax As Double

        Public Overridable Property Ymax() As Double
            Get
                Return _ymax
            End Get
            Set(ByVal Value As Double)
                _ymax = Value
            End Set
        End Property

        Public Overridable ReadOnly Property YmaxRange() As RangeF
            Get
                ' Sent as tenths, so 100 % becomes 1000 (03E8), which fits the 4-digit field.
                Return New RangeF(0, 100)
            End Get
        End Property
        Public Overridable ReadOnly Property YmaxUnit() As String
            Get
                Return "%"
            End Get
        End Property

        Private _Ti__in10ms As UInt16
        Protected Overridable Property Ti__in10ms() As UInt16
            Get
                Return _Ti__in10ms
            End Get
            Set(ByVal value As UInt16)
                _Ti__in10ms = value
            End Set
        End Property

        Public Overridable Property Ti() As Integer
            Get
                ' Stored in 10 ms units. Ti = 1234 is stored as 123 and reads back as 1230.
                Return Ti__in10ms * 10
            End Get
            Set(ByVal Value As Integer)
                ' The division yields a Double, which is rounded when converted to UInt16. Values
                ' outside 0..655350 overflow the conversion and throw.
                Ti__in10ms = Value / 10
            End Set
        End Property
        Public Overridable ReadOnly Property TiRange() As Range
            Get
                ' 655350 is the largest UInt16 (65535) times 10 ms.
                Return New Range(0, 655350)
            End Get
        End Property
        Public Overridable ReadOnly Property TiUnit() As String
            Get
                Return "ms"
            End Get
        End Property

        Private _kp As Double

        Public Overridable Property Kp() As Double
            Get
                Return _kp
            End Get
            Set(ByVal value As Double)
                'rounding by communication format x.x
                _kp = Math.Round(value, 1, MidpointRounding.ToEven)
            End Set
        End Property

        Public Overridable ReadOnly Property KpRange() As RangeF
            Get
                ' 1000 in tenths is 10000 (2710 hex), which still fits 4 hex digits.
                Return New RangeF(0, 1000)
            End Get
        End Property
        Public Overridable ReadOnly Property KpUnit() As String
            Get
                Return "%"
            End Get
        End Property

        Private _temperatureWanted As Integer

        Public Overridable Property TemperatureWanted() As Integer
            Get
                Return _temperatureWanted
            End Get
            Set(ByVal Value As Integer)
                _temperatureWanted = Value
            End Set
        End Property
        Public Overridable ReadOnly Property TemperatureUnit() As String
            Get
                Return "°C"
            End Get
        End Property

        'while ON(), set by pi6000 and read by ReadSettings(), Else set to false By StopManualOperating()
        Private _running As Boolean

        Public Overridable Sub StartManualOperating() 'was CmdManualOperating(True)
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            ' Reading the pyrometer first makes a missing pyrometer raise
            ' pi6000NoPyroFoundException before heating is started.
            ReadPyroParam()
            WriteSettings(True, True)
        End Sub

        Public Overridable Sub StopManualOperating()
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            ' Sends only "0", so the stored setpoint and gains are not changed by stopping.
            WriteSettings(False, False)
            _ycur = 0
            _temperatureActual = 0
        End Sub

        Private _temperatureActual As Double 'Return Stanbys temperature if pi6000 stanby for some reason
        Private _bWAIT As Boolean 'pi6000  is heating to the temperatureWanted. Only if pi6000.Running=true  
        Private _ycur As Double 'Heating power in procent it is ON(), But returned by Stanby During WAIT Of the PI6000

        Public Overridable Sub ReadCurStates()
            ' Cleared before anything can throw, so a WAIT flag from an earlier call never
            ' survives.
            _bWAIT = False
            If Not Connected Then
                Throw New pi6000NotConnectedException
            End If

            Dim s As String
            s = SendToPortAndWaitForResponse(piAddress & "Ym" & vbCr)
            If String.IsNullOrEmpty(s) Then Throw New pi6000LostException

            ' The first four hex digits are heating power in tenths of a percent. For example
            ' "01F403E8" gives Ycur 50.0 and 100.0 °C.
            _ycur = Val("&H" & Mid(s, 1, 4)) / 10

            ' "E777" in the temperature field means the target is still being reached. Ycur is
            ' already updated, but TemperatureActual keeps its previous value.
            If Mid(s, 5, 4) = "E777" Then
                _bWAIT = True
                Throw New pi6000WaitException
            Else
                _temperatureActual = Val("&H" & Mid(s, 5, 4)) / 10
            End If
        End Sub

        Public Overridable ReadOnly Property TemperatureActual() As Double
            Get
                Return _temperatureActual
            End Get
        End Property

        Public Overridable ReadOnly Property bWAIT() As Boolean
            Get
                Return _bWAIT
            End Get
        End Property

        Public Overridable ReadOnly Property Ycur() As Double
            Get
                Return _ycur
            End Get
        End Property

        Public Overridable ReadOnly Property Running() As Boolean
            Get
                'Return property ON() -> if pi6000 is heating then the property is ON() = true
                Return _running
            End Get
        End Property
    End Class


End Namespace
