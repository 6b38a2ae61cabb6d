' Reads a binary ".i12" recording through a Visual Basic file number, seeking to fixed 1-based
' byte positions. Header fields sit at fixed offsets, and 11-byte sample records start at position
' 100, interleaved device by device within each measurement. A 30-byte block per device holds
' maximum, minimum, t90, tcl, unit and address, and after the last sample record come the format
' tag, the 16-character names and the 5-character serial numbers. Sample, format, name and
' device-count reads consult IsPI6000, which reads and caches the channel-2 flag and, for
' Integrate recordings, rewrites the caller's device count to 2 and device 3 to 2, so two stored
' devices appear as three channels. The trend-viewer members must run ReadStreamHeader before
' ReadStreamSample, which fills per-channel caches that the grid-cell method indexes by sample
' number.
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Extensions
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Partial Public Class i12Reader
    Implements IPointStreamReader
    Implements IPointStreamWriter
    Implements Ii12Reader
    Implements IDisposableEx
    Implements IPointStreamInfo

#Region "Dispose"
    ''' <summary>
    ''' Set by Dispose(Boolean) whether or not disposing is True, so a second Dispose call does
    ''' nothing more.
    ''' </summary>
    Private _IsDisposed As Boolean
    ''' <summary>
    ''' Will be set to true while the class is disposed
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property
#End Region

#Region "Constructor / Dispose"
    ''' <summary>
    ''' Leaves the file number at 0, so IsOpend is False and Close does nothing, because Close acts
    ''' only on positive file numbers.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' 'Opens the file that was referenced by the given 
    ''' full filename
    ''' </summary>
    Public Sub New(ByVal fullFilename As String)
        Open(fullFilename)
    End Sub
    ''' <summary>
    ''' With disposing True, closes the file, releases the progress object if it is IDisposable and
    ''' clears each channel's cached sample list; the array starts empty, so disposal before
    ''' ReadStreamHeader skips the loops.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
                Me.Close()
                If TypeOf _ProgressData Is IDisposable Then
                    _ProgressData.Dispose()
                End If
                _ProgressData = Nothing

                If _SampleCollection IsNot Nothing Then
                    For j As Integer = 0 To _SampleCollection.Length - 1
                        For i As Integer = 0 To _SampleCollection.Count - 1
                            If TypeOf _SampleCollection(i) Is IDisposable Then
                                DirectCast(_SampleCollection(i), IDisposable).Dispose()
                                _SampleCollection(i) = Nothing
                            End If
                        Next
                        _SampleCollection(j).Clear()
                        _SampleCollection(j) = Nothing
                    Next
                End If
                _SampleCollection = Nothing
            End If
        End If
        _IsDisposed = True
    End Sub
    ''' <summary>
    ''' Disposes managed state and tells the garbage collector not to run a finalizer for this
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "File"
    Public Sub Close()
        ' Close acts while a file number is held, also when the file no longer exists.
        ' Resetting the flag cache makes the next opened file read its own channel-2 flag.
        If _FileNr > 0 Then
            _ReadChannel2Flag_Initialized = False
            FileSystem.FileClose(_FileNr)

            _FileNr = -1
            _TempFullFilename = Nothing

        End If
    End Sub
    ''' <summary>
    ''' True while a file is reference by this instance
    ''' </summary>
    Public ReadOnly Property IsOpend() As Boolean
        Get
            ' -1 is the value Close leaves behind; a file deleted after opening also counts as not
            ' open, which makes both SaveAs overloads throw.
            If _FileNr = -1 Then
                Return False
            End If
            If File.Exists(_TempFullFilename) = False Then
                Return False
            End If
            Return True
        End Get
    End Property
#End Region

#Region "ReadHeaderParameter"
    ''' <summary>
    ''' Each call builds a new i12HeaderData from this reader, so it reflects whichever file is open
    ''' at the time of the call.
    ''' </summary>
    Public Function ReadHeader() As i12HeaderData Implements Ii12Reader.ReadHeader
        Return New i12HeaderData(Me)
    End Function
    ''' <summary>
    ''' Liest die Anzahl der Geraete aus dem Start der i12 Datei heraus.
    ''' Falls es sich um eine 3 Kanal Aufnahme der IR 140 handelt, so sind trotzdem
    ''' nur 2 Geraete definiert und 3 als Wert auszugeben.
    ''' Diese 3 gibt an, dass es eine Kanal 2 Aufnahme ist. Die Variable ist im
    ''' Datenblock bei Position 139 zu finden, und Kanal2 und 3 werden um eins erhoeht
    ''' </summary>
    ''' <returns>Anzahl der Geraete als string</returns>
    Public Function ReadDevicesNrs() As String

        ' Returned as text; callers such as ReadCount convert it implicitly to Integer, so a
        ' stored "2" yields 2.
        Dim DevicesNr As String

        ' Integrate recordings store two device blocks but are reported as three channels; 3 is
        ' returned without reading position 1 and is implicitly converted to text.
        If IsPI6000() Then
            Return 3
        End If

        ' One character at position 1 holds the device count.
        DevicesNr = Space(1)
        FileSystem.Seek(_FileNr, 1)
        FileSystem.FileGet(_FileNr, DevicesNr, , False)

        Return DevicesNr
    End Function
    ''' <summary>
    ''' Liest die Kanal2 auswahl aus dem Start der i12 Datei heraus.
    ''' </summary>
    ''' <returns>i12ChannelFlag</returns>
    Public Function ReadChannel2Flag() As i12Channel2Flag
        ' The cache spares a seek and read on each ReadSample call, since IsPI6000 asks for the
        ' flag every time.
        If _ReadChannel2Flag_Initialized Then
            Return _ReadChannel2Flag
        End If
        Dim result As i12Channel2Flag
        Dim value As Short
        ' Position 77 is 47 + 30, the address slot of device 2, so ReadAddress(2) reads the same
        ' Short and returns it as negative text when a channel-2 mode is set.
        FileSystem.Seek(_FileNr, 77)
        FileSystem.FileGet(_FileNr, value)
        Try
            Select Case value
                Case -1 : result = i12Channel2Flag.Factor
                Case -2 : result = i12Channel2Flag.Cable
                Case -3 : result = i12Channel2Flag.Integrate
                Case -4 : result = i12Channel2Flag.Subtract
                ' Values of -5 and below are cast straight into the enum; zero and positive values
                ' mean no channel-2 mode.
                Case Short.MinValue To -5 : result = CType(value, i12Channel2Flag)
                Case Else : Return i12Channel2Flag.Off
            End Select
        Finally
            _ReadChannel2Flag = result
            _ReadChannel2Flag_Initialized = True
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Liest die Anzahl der Zeiteinheiten aus dem Start der i12 Datei heraus.
    ''' Hinweis: Da es sich um 32-Bit-Grafikdateien handelt, können auch maximal
    '''          4.294.967.295 Messwerte pro Kanal verarbeitet werden.
    ''' </summary>
    ''' <returns></returns>
    Public Function ReadCount() As Integer

        Dim result As Integer

        ' The Integer at position 2 is only a starting point, because it can exceed the records
        ' that can actually be read.
        FileSystem.Seek(_FileNr, 2)
        FileSystem.FileGet(_FileNr, result)

        Dim deviceNr As Integer = ReadDevicesNrs()
        ' Tries to read the counted measurement for every device; a failing read lowers the count
        ' by one and retries. A header of 500 whose measurements 499 and 500 fail returns 498, and
        ' 0 is returned if nothing can be read.
        While result > 0
            Try
                For deviceCounter As Integer = 1 To deviceNr
                    ReadSample(deviceNr, deviceCounter, result, True)
                Next
            Catch ex As Exception
                result -= 1
                Continue While
            End Try
            Exit While
        End While


        Return result

    End Function
    ''' <summary>
    ''' das Datum des Anfanges des Versuchs
    ''' </summary>
    Public Function ReadStartDate() As Date

        ' Datum des Anfanges des Versuchs (14.08.2008)
        FileSystem.Seek(_FileNr, 6)
        ' Assigning to the function name makes the 8-byte Date at position 6 the return value;
        ' ReadEndDate reads the following 8 bytes at position 14.
        FileSystem.FileGet(_FileNr, ReadStartDate)

    End Function
    ''' <summary>
    ''' das Datum des Endes des Versuchs
    ''' </summary>
    Public Function ReadEndDate() As Date

        ' Datum des Versuchsendes
        FileSystem.Seek(_FileNr, 14)
        FileSystem.FileGet(_FileNr, ReadEndDate)

    End Function
    ''' <summary>
    ''' Liest das Format des Files aus dem Start der i12 Datei heraus.
    '''   I6 -> IGA 160 IGA 140, ... vor WinControl 5.34
    '''   I7 -> IGA 160 IGA 140, ... ab WinControl 5.34
    ''' </summary>
    Public Function Readi12Format(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As FileFormat

        ' Beim Tausch von nur einem Temperaturmessgerät ohne
        ' Neuaufnahme ist das Format der i12-Datei "I6", sonst "I7".

        IsPI6000(devicesNrs)

        ' The IsPI6000 call above rewrites devicesNrs to 2 for Integrate recordings, so the
        ' position is computed with the stored device count.
        Dim i12Format As String = Space(6)
        ' Start of the last device's record in the last measurement; adding 11 moves just past the
        ' sample area. With 2 devices and 10 measurements: 100 + 198 + 11 = 309, plus 11 gives
        ' 320, the byte after records 100 through 319.
        Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
        pos += 11
        ' Dateiformat beim Start lesen
        FileSystem.Seek(_FileNr, pos)
        FileSystem.FileGet(_FileNr, i12Format, , False)

        i12Format = Trim(i12Format)

        ' Only an exact "I7" after trimming gives I7; any other six characters, blanks included,
        ' give I6.
        If i12Format = FileFormat.I7.ToString Then
            Return FileFormat.I7
        Else
            Return FileFormat.I6
        End If

    End Function
    ''' <summary>
    ''' Liest die Adresse des aktuellen Geraetes aus dem i12 File heraus
    ''' Falls das aktuelle Geraet einen Fehler hatte, wird in der Liste der Geraete automatisch das 
    ''' naechste Geraet selektiert.
    ''' </summary>
    ''' <param name="deviceNr">Nummer des aktuellen Geraetes aus der Liste der Geräte</param>
    Public Function ReadAddress(ByVal deviceNr As Integer) As String ' Address

        ' For Integrate recordings device 3 has no stored block, so these per-device header
        ' readers return a fixed value instead of reading.
        If deviceNr = 3 Then
            If IsPI6000() Then
                Return Nothing
            End If
        End If

        Const Offset = 47

        Dim dev_address As Short

        ' Each device block is 30 bytes starting at 22; the address is the Short at block offset
        ' 25, so 47 for device 1 and 77 for device 2.
        FileSystem.Seek(_FileNr, Offset + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, dev_address)

        ' Negative values come back as decimal text. Values of 192 and above are turned into
        ' hexadecimal and passed with width 2 to StringEx.InsertZeroToString, so 200 gives "C8".
        ' Other values become two decimal digits, so 5 gives "05".
        Select Case dev_address
            Case Is < 0
                Return CStr(dev_address)
            Case Is >= 192
                Return StringEx.InsertZeroToString(Hex(dev_address), 2)
            Case Else
                Return Format(dev_address, "00")
        End Select

    End Function
    ''' <summary>
    ''' Maximumtemperatur fuer die IGA 160
    ''' </summary>
    Public Function ReadMaximum(ByVal deviceNr As Integer) As Single

        ' For an Integrate recording channel 3 gets fixed limits: 10000 here and 0 in ReadMinimum.
        If deviceNr = 3 Then
            If IsPI6000() Then
                Return 10000
            End If
        End If

        Dim Maximum As Single ' Max.Temp.

        ' Single at block offset 0; ReadMinimum reads the next Single at offset 4.
        FileSystem.Seek(_FileNr, 22 + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, Maximum)

        Return Maximum

    End Function
    ''' <summary>
    ''' Minimumtemperatur fuer die IGA 160
    ''' </summary>
    Public Function ReadMinimum(ByVal deviceNr As Integer) As Single

        If deviceNr = 3 Then
            If IsPI6000() Then
                Return 0
            End If
        End If

        Dim Minimum As Single ' Min.Temp.

        FileSystem.Seek(_FileNr, 26 + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, Minimum)

        Return Minimum

    End Function
    ''' <summary>
    ''' Names exist only in the I7 layout; I6 files give Nothing.
    ''' </summary>
    Public Function ReadName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String
        If Readi12Format(devicesNrs, measurementCount) = FileFormat.I6 Then
            Return Nothing
        End If

        ' VB's And evaluates both sides, so IsPI6000 always runs and, for Integrate recordings,
        ' lowers devicesNrs to 2 before the position below is computed.
        If deviceNr = 3 And IsPI6000(devicesNrs) Then
            Return Nothing
        End If

        Dim Name As String = Space(16)
        ' The same end-of-samples position as in Readi12Format, then past the 6-character format
        ' tag; the names follow as consecutive 16-character fields, one per device.
        Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
        pos += 11
        pos += 6
        '' Die 16 Stellen fuer einen Namen werden 3 Mal zuerst hintereinander belegt
        '' Die Position wird entsprechend fortgeschrieben
        pos += 16 * (deviceNr - 1)

        ' Namen der Geraete lesen               
        FileSystem.Seek(_FileNr, pos)
        FileSystem.FileGet(_FileNr, Name, , False)

        ' A lone "E" marks an empty entry and is returned as an empty string.
        If Trim(Name) = "E" Then Name = ""
        Return Trim(Name)

    End Function
    ''' <summary>
    ''' Seriennummer der angeschlossenen Geraete. 
    ''' Hinweis: Da bei der IGA und Typ K die Seriennummer nicht abgefragt wird, ist der 
    '''          Eintrag der Seriennummer leer ("E"), dafür aber in der Variablen "Adresse" die 
    '''          Modellnummer enthalten, z. B. "SK".
    ''' </summary>
    ''' <param name="deviceNr">Ger?tenummer (1 bis 3)</param>
    Public Function ReadSerialNr(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String

        If Readi12Format(devicesNrs, measurementCount) = FileFormat.I6 Then
            Return Nothing
        End If

        If deviceNr = 3 And IsPI6000(devicesNrs) Then
            Return Nothing
        End If

        Dim SerialNr As String = Space(5)
        Dim pos As Long = 100 + devicesNrs * 11 * (measurementCount - 1) + (devicesNrs - 1) * 11
        pos += 11
        pos += 6
        ' Skips the whole names area, 16 characters per device, to reach consecutive 5-character
        ' serial numbers. With 2 devices, serial 2 starts 6 + 32 + 5 = 43 bytes after the samples.
        pos += 16 * devicesNrs
        '' Die 5 Stellen f?r die Seriennummer 3 Mal zuerst hintereinander belegt.
        '' Die Position wird entsprechend fortgeschrieben.
        pos += 5 * (deviceNr - 1)

        FileSystem.Seek(_FileNr, pos)
        FileSystem.FileGet(_FileNr, SerialNr, , False)

        ' Unlike ReadName, the value is neither trimmed nor is "E" replaced.
        Return SerialNr

    End Function
    ''' <summary>
    ''' Bei den Radiometern z.B. die Zeitkonstante in der Form "1 s"
    ''' </summary>
    Public Function ReadT90(ByVal deviceNr As Integer) As String ' t90 # Zeitkonstante

        'Beim Pro35 Trans 100mS auch als String lesen

        If deviceNr = 3 Then
            If IsPI6000() Then
                Return Nothing
            End If
        End If

        ' t90 is 7 characters at block offset 8; text containing "s" is passed through
        ' Basics.ccComma.
        Dim t90 As String = Space(7)

        FileSystem.Seek(_FileNr, 30 + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, t90, , False)

        If t90.IndexOf("s") <> -1 Then
            t90 = Basics.ccComma(t90)
        End If

        Return t90

    End Function
    ''' <summary>
    ''' Illoominator-Temperatur
    ''' </summary>
    Public Function ReadTCL(ByVal deviceNr As Integer) As String

        If deviceNr = 3 Then
            If IsPI6000() Then
                Return Nothing
            End If
        End If

        ' tcl is 7 characters at block offset 16, one byte after t90's field, and is handled the
        ' same way.
        Dim tcl As String = Space(7)

        FileSystem.Seek(_FileNr, 38 + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, tcl, , False)

        If tcl.IndexOf("s") <> -1 Then
            tcl = Basics.ccComma(tcl)
        End If

        Return tcl

    End Function
    Public Function ReadUnit(ByVal deviceNr As Integer) As String

        If deviceNr = 3 Then
            If IsPI6000() Then
                Return Nothing
            End If
        End If

        Dim Einheit As String = Space(1)

        ' One unit character at block offset 24, directly before the address Short.
        FileSystem.Seek(_FileNr, 46 + 30 * (deviceNr - 1))
        FileSystem.FileGet(_FileNr, Einheit, , False)

        Return Einheit

    End Function
#End Region

#Region "ReadSampleParameter"

    ''' <summary>
    ''' Set together with _ReadChannel2Flag in ReadChannel2Flag's Finally and reset only by Close.
    ''' </summary>
    Private _ReadChannel2Flag_Initialized As Boolean
    Private _ReadChannel2Flag As i12Channel2Flag
    ''' <summary>
    ''' Legacy file number used by every Seek and FileGet; it is -1 after Close and 0 before any
    ''' file was held.
    ''' </summary>
    Private _FileNr As Integer
    ''' <summary>
    ''' Path of the open file; IsOpend checks that it still exists, and SaveAs(String) copies it.
    ''' </summary>
    Private _TempFullFilename As String

    ''' <summary>
    ''' Lied die Daten einerZeiteinheit aus dem Start der i12 Datei heraus.
    ''' ccPI6000 veranlasst die Methode die PI6000 Zahlen auch in PI6000 Zahlen zu lassen.
    ''' Bei ccFalse werden die Werte wieder in Celsius konvertiert
    ''' </summary>
    ''' <param name="deviceNr">Die NummerdesGeraetes</param>
    ''' <param name="measuringNr">die Nummer der Zeiteinheit</param>
    ''' <param name="ccPI6000">Wenn ccTrue, wird der Originalwert der PI6000 RG ausgegeben.
    ''' Wenn ccFalse, wird vorher die Conversion durchgefuehrt</param>
    Public Function ReadSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, Optional ByVal ccPI6000 As Boolean = True) As i12SampleData
        ' Keeps the requested device number, because IsPI6000 below may rewrite deviceNr from 3 to
        ' 2 and always sets devicesNrs to 2 for Integrate.
        Dim tmpDevNr As Integer = deviceNr
        Dim isPI6000RG As Boolean = IsPI6000(devicesNrs, deviceNr)

        Dim Pos As Long
        ' Measurement m of device d starts at 100 + n*11*(m-1) + (d-1)*11; with 2 devices,
        ' measurement 3 of device 2 starts at 100 + 44 + 11 = 155.
        Pos = 100 + devicesNrs * 11 * (measuringNr - 1) + (deviceNr - 1) * 11

        FileSystem.Seek(_FileNr, Pos)
        Dim state As Single
        Dim StateLng As Integer
        Dim Temperature As Short
        Dim Emissivity As Integer
        Dim Status As String = Space(1)

        ' A record holds 1 status character, a Single, an Integer and a Short, 11 bytes in all,
        ' read in sequence after the single Seek.
        FileSystem.FileGet(_FileNr, Status, , False) ' Status -> Text
        If Status = "E" Then
            Status = "0"
        End If
        FileSystem.FileGet(_FileNr, state) ' Status -> Floating-Point
        FileSystem.FileGet(_FileNr, StateLng) ' Status -> 32 Bit
        FileSystem.FileGet(_FileNr, Temperature) ' Temperatur * 10
        ' The emissivity is the character code of the status byte; an "E" was first turned into
        ' "0", which gives 48.
        Emissivity = Asc(Status)

        ' With ccPI6000 True on an Integrate recording, channel 1 stays as stored and channel 2
        ' gets temperature -2. Channel 3, read from device 2's record, moves that temperature
        ' divided by 10 into state and also gets -2. SaveAs passes False to keep stored values.
        If ccPI6000 AndAlso isPI6000RG Then
            If tmpDevNr = 1 Then
            ElseIf tmpDevNr = 2 Then
                Temperature = -2
            ElseIf tmpDevNr = 3 Then
                state = Temperature / 10
                Temperature = -2
            End If
        End If

        Return New i12SampleData(state, Emissivity, StateLng, Temperature)
    End Function
    ''' <summary>
    ''' Reads the header first and uses its device count and measurement count.
    ''' </summary>
    Public Function ReadSampleArray() As i12SampleData()()
        Return ReadSampleArray(ReadHeader())
    End Function
    Public Function ReadSampleArray(ByVal header As i12HeaderData) As i12SampleData()()
        Return ReadSampleArray(header.DevicesNrs, CType(header.Count, Integer))
    End Function
    ''' <summary>
    ''' Returns one array per device, each holding measurementCount samples in measurement order;
    ''' progress advances per measurement with the most recently read sample attached.
    ''' </summary>
    Public Function ReadSampleArray(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As i12SampleData()()

        Dim list As New List(Of i12SampleData())
        _ProgressData.SetMaximum(measurementCount)
        For mCounter As Integer = 0 To measurementCount - 1
            For deviceCounter As Integer = 1 To devicesNrs

                ' True only during the first measurement, when each device's array is created and
                ' sized once.
                If deviceCounter > list.Count Then
                    list.Add(New i12SampleData() {})
                    Array.Resize(list(deviceCounter - 1), measurementCount)
                End If
                list(deviceCounter - 1)(mCounter) = ReadSample(devicesNrs, deviceCounter, mCounter + 1, True)
                _ProgressData.SetValue(mCounter + 1, New i12ProgressData(deviceCounter, list(deviceCounter - 1)(mCounter)))
            Next
        Next
        Dim result As i12SampleData()() = list.ToArray
        list = Nothing
        Return result

    End Function
#End Region

#Region "Format"
    Public Function FormMeasuringTimeToShortTime(ByVal measuringTime As Integer) As String
        ' Whole seconds of the millisecond value divided by 86400 give a day fraction, so
        ' 3,723,500 becomes 01:02:03 in the long time format.
        Return Date.FromOADate(Int(measuringTime / 1000) / 86400).ToLongTimeString
    End Function
    ''' <summary>
    ''' Adds relativeDate whole days to the start date read from the file.
    ''' </summary>
    Public Function FormMeasuringTimeToShortDate(ByVal relativeDate As Integer) As String
        Dim startDate As Date = ReadStartDate()
        Return startDate.AddDays(relativeDate).ToShortDateString
    End Function
    Public Function FormMeasuringTimeToShortString(ByVal measuringTime As Integer) As String
        ' 1234 ms becomes "1.234", using the current culture's decimal separator.
        Return (measuringTime / 1000).ToString("0.000")
    End Function
    Public Function FormTemperatureToShortString(ByVal temperature As Single, ByVal unit As String) As String
        Return Pyrometry.Temperature.FromTemperatureToText(CStr(temperature), unit, "###0.00")
    End Function
    Public Function FormEmissivityToShortString(ByVal emissivity As Short) As String
        Return Pyrometry.Emissivity.FromEmissivityToText(emissivity)
    End Function
#End Region

#Region "Safe"
    ''' <summary>
    ''' ByRef parameters: when the flag is Integrate, the caller's device count becomes 2 and a
    ''' device number 3 becomes 2, which redirects reads to the second stored device.
    ''' </summary>
    Private Function IsPI6000(Optional ByRef devicesNrs As Integer = Nothing, Optional ByRef deviceNr As Integer = Nothing) As Boolean
        Dim channel2Flag As i12Channel2Flag = ReadChannel2Flag()
        If channel2Flag = i12Channel2Flag.Integrate Then
            devicesNrs = 2
            If deviceNr = 3 Then
                deviceNr = 2
            End If
            Return True
        End If
        Return False
    End Function
#End Region

    Public Function FromMeasuringtimeToDate(ByVal i12Header As i12HeaderData, ByVal i12SampleData As i12SampleData) As Date
        Return FromMeasuringtimeToDate(i12Header.StartDate, i12SampleData.MeasuringTime, i12SampleData.RelativeDate)
    End Function
    ''' <summary>
    ''' The start's time of day is converted to milliseconds and subtracted from measuringTime, then
    ''' relativeDate days and that difference are added to the start. Start 10:00:00 with
    ''' measuringTime 36,005,000 and relativeDate 0 gives 10:00:05; relativeDate 1 with 3,600,000
    ''' gives 01:00 on the next day.
    ''' </summary>
    Public Function FromMeasuringtimeToDate(ByVal startDate As Date, ByVal measuringTime As Integer, ByVal relativeDate As Integer) As Date
        Dim result As Date = startDate
        Dim val As Integer = ((startDate.Hour * 60 * 60) + (startDate.Minute * 60) + (startDate.Second)) * 1000 + startDate.Millisecond

        val = measuringTime - val
        result = result.AddDays(relativeDate)
        result = result.AddMilliseconds(val)

        Return result
    End Function


#Region "Write"
    ''' <summary>
    ''' Save specific samples of this Reader in given file
    ''' </summary>
    Public Sub SaveAs(ByVal fullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer)
        ' Throws when no file is held or the file has disappeared.
        If Not IsOpend Then
            Throw New Exception(String.Format("{0} failed because {1} is closed", MethodBase.GetCurrentMethod.Name, GetType(i12Reader).Name))
        End If

        Using writer As New i12Writer(fullFilename)

            ' The header is built for the requested range before any sample is written.
            Dim header As New i12HeaderData(Me, startSampleNr, endSampleNr)
            writer.WriteHeader(header)
            _ProgressData.SetMaximum(header.Count)
            ' The range is inclusive and renumbered from 1, so samples 10 to 12 are written as 1
            ' to 3; ccPI6000 False keeps the stored values.
            For sampleCounter As Integer = startSampleNr To endSampleNr
                _ProgressData.SetValue(sampleCounter - startSampleNr + 1)
                For deviceCounter As Integer = 1 To header.DevicesNrs
                    writer.WriteSample(header.DevicesNrs, deviceCounter, sampleCounter - startSampleNr + 1, Me.ReadSample(header.DevicesNrs, deviceCounter, sampleCounter, False))
                Next
            Next

        End Using

    End Sub
    ''' <summary>
    ''' Save all samples of this Reader in given file
    ''' </summary>
    Public Sub SaveAs(ByVal fullFilename As String)
        If Not IsOpend Then
            Throw New Exception(String.Format("{0} failed because {1} is closed", MethodBase.GetCurrentMethod.Name, GetType(i12Reader).Name))
        End If

        ' Copies the open file unchanged; CopyFile without an overwrite argument throws if the
        ' target already exists.
        My.Computer.FileSystem.CopyFile(_TempFullFilename, fullFilename)
    End Sub
#End Region

#Region "Trend"

#Region "IPointStreamReader"
    ''' <summary>
    ''' Holds progress statis where every 1/1000 sec we'll set new value
    ''' 100% means 1000 samples per item
    ''' </summary>
    Private _ProgressData As New ProgressData
    ''' <summary>
    ''' Holds the current readings progress
    ''' </summary>
    Public ReadOnly Property ProgressData() As ProgressData Implements IPointStreamReader.ProgressData
        Get
            Return _ProgressData
        End Get
    End Property
    Sub OpenStreamReader(sender As IOsiControl, fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        Open(fullFilename)
    End Sub
    Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        Close()
    End Sub


    ''' <summary>
    ''' Kept between ReadStreamHeader and ReadStreamSample; ReadStreamSample and GetStateUnique need
    ''' the header to be set first.
    ''' </summary>
    Private _Viewer_i12Header As i12HeaderData
    Private _Viewer_i12Sample As i12SampleData

    ''' <summary>
    ''' Must precede ReadStreamSample: it sets the header, the raw ranges and the empty per-channel
    ''' sample lists that later calls use.
    ''' </summary>
    Sub ReadStreamHeader(sender As IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader
        _Viewer_i12Header = ReadHeader()
        If _Viewer_i12Header IsNot Nothing Then
            With _Viewer_i12Header
                channelCount = .DevicesNrs
                samplesCount = .Count

                ReadSample(.DevicesNrs, 1, 1, True)
                ' The last device's record of the last measurement supplies the end date.
                Dim s As i12SampleData = ReadSample(.DevicesNrs, .DevicesNrs, .Count, True)

                startDate = .StartDate
                endDate = s.MeasuringTimeToSamplingDate(.StartDate)

                Dim devRangeArray() As RangeF = Nothing
                Array.Resize(devRangeArray, .DevicesNrs)

                Dim devUnitArray() As String = Nothing
                Array.Resize(devUnitArray, .DevicesNrs)

                Dim devNameArray() As String = Nothing
                Array.Resize(devNameArray, .DevicesNrs)

                Dim devUniqueArray() As UniqueState = Nothing
                Array.Resize(devUniqueArray, .DevicesNrs)


                ' Raw limits kept per channel for the Min and Max grid cells, separate from the
                ' widened display ranges.
                _RangeArray = Nothing
                Array.Resize(_RangeArray, .DevicesNrs)
                Dim range As RangeF
                For deviceCounter As Integer = 1 To .DevicesNrs

                    range.Max = .Maximum(deviceCounter)
                    range.Min = .Minimum(deviceCounter)
                    _RangeArray(deviceCounter - 1) = range
                    ' A channel whose Diff is 0 is widened with Spread(5); otherwise by 10 % of
                    ' Diff, so a Diff of 1000 gives Spread(100).
                    If range.Diff = 0 Then
                        range = range.Spread(5)
                    Else
                        range = range.Spread(range.Diff * 0.1)
                    End If
                    devRangeArray(deviceCounter - 1).Min = range.Min
                    devRangeArray(deviceCounter - 1).Max = range.Max
                    devUnitArray(deviceCounter - 1) = .Unit(deviceCounter)
                    devNameArray(deviceCounter - 1) = .Name(deviceCounter)
                    devUniqueArray(deviceCounter - 1) = GetStateUnique(deviceCounter)

                Next
                rangeYarray = devRangeArray
                rangeYunitArray = devUnitArray
                rangeYnameArray = devNameArray

                ' One empty list per channel; ReadStreamSample appends to it, and
                ' SetStateDataGridViewCells reads it back by sample number.
                Array.Resize(_SampleCollection, channelCount)
                For i As Integer = 0 To channelCount - 1
                    _SampleCollection(i) = New List(Of i12SampleData)
                Next

                uniqueArray = devUniqueArray

                Dim l As New List(Of OsiFlagData())

                ' Each channel gets its own array from Pyrometry.Temperature.FlagData.
                For i As Integer = 1 To channelCount
                    l.Add(Pyrometry.Temperature.FlagData.ToArray)
                Next
                flagArray = l.ToArray
            End With

        End If

    End Sub
    ''' <summary>
    ''' The Boolean is stored into the UniqueState array. Channel 1 is never unique; for later
    ''' channels, Cable and Factor mark them unique, Integrate marks only channel 3, and any other
    ''' flag marks none.
    ''' </summary>
    Protected Overridable Function GetStateUnique(ByVal deviceNr As Integer) As Boolean
        If deviceNr > 1 Then
            Select Case _Viewer_i12Header.Channel2Flag
                Case i12Channel2Flag.Cable, i12Channel2Flag.Factor : Return True
                Case i12Channel2Flag.Integrate : Return deviceNr = 3
            End Select
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reads with ccPI6000 True, so Integrate channels are remapped; the plotted value is the
    ''' temperature field.
    ''' </summary>
    Sub ReadStreamSample(ByVal sender As IOsiControl, ByVal channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        _Viewer_i12Sample = ReadSample(_Viewer_i12Header.DevicesNrs, channelNr, sampleNr, True)
        If _Viewer_i12Sample IsNot Nothing Then
            sampleDate = _Viewer_i12Sample.MeasuringTimeToSamplingDate(_Viewer_i12Header.StartDate)
            sampleValue = _Viewer_i12Sample.Temperature
            ' Appended in call order, so the list index equals sampleNr - 1 only when each
            ' channel's samples are read from 1 upward without gaps.
            _SampleCollection(channelNr - 1).Add(_Viewer_i12Sample)
        End If
    End Sub

    Protected Overridable ReadOnly Property FileExtention As String Implements IPointStreamInfo.FileExtention
        Get
            Return ".i12"
        End Get
    End Property
    Protected Overridable ReadOnly Property FileExtentionDescription As String Implements IPointStreamInfo.FileExtentionDescription
        Get
            Return "InfraWin file"
        End Get
    End Property

    Private _RangeArray() As RangeF


    ''' <summary>
    ''' The bound -1 declares an empty array, so loops over it run zero times before
    ''' ReadStreamHeader.
    ''' </summary>
    Private _SampleCollection(-1) As List(Of i12SampleData)

    Sub SetStateDataGridViewColumns(sender As IOsiControl, dataGridView As DataGridView, specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, language As ILanguage) Implements IPointStreamReader.SetStateDataGridViewColumns
        With dataGridView.Columns
            Dim sMax As String = "Max"
            Dim sMin As String = "Min"
            Dim sEmi As String = "Emi"
            If language IsNot Nothing Then
                sMax = language.Get(Translate.Max, sMax)
                sMin = language.Get(Translate.Min, sMin)
                sEmi = language.Get(Translate.Emi, sEmi)
            End If

            ' Min and Max are both inserted right after the sample-value column, which pushes Max
            ' right and gives the order sample value, Min, Max. They are added only when that
            ' column is found, while Emi is always appended last.
            Dim index As Integer = .IndexOf(.Item(specialColumnName.SampleValue))
            If index > -1 Then
                index += 1 'add mark for first device
                Dim column As New DataGridViewColumn(New DataGridViewTextBoxCell)
                column.Name = "Max"
                column.HeaderText = sMax
                .Insert(index, column)
                column = New DataGridViewColumn(New DataGridViewTextBoxCell)
                column.Name = "Min"
                column.HeaderText = sMin
                .Insert(index, column)
            End If

            .Add("Emi", sEmi)
            If index > -1 Then .Item("Min").Width = 60
            If index > -1 Then .Item("Max").Width = 60
            .Item("Emi").Width = 60


        End With
    End Sub

    ''' <summary>
    ''' Blanks the extra cells of every row; Min and Max are checked first because they may not
    ''' exist.
    ''' </summary>
    Sub SetStateDataGridViewRows(sender As IOsiControl, dataGridView As DataGridView, specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, openData As OsiOpenData) Implements IPointStreamReader.SetStateDataGridViewRows
        With dataGridView
            Dim channelNr As Integer = 0
            For Each dataGridRow As DataGridViewRow In .Rows
                With dataGridRow
                    .Cells.Item("Emi").Value = ""
                    If dataGridView.Columns.Contains("Min") Then .Cells.Item("Min").Value = ""
                    If dataGridView.Columns.Contains("Max") Then .Cells.Item("Max").Value = ""
                End With

                channelNr += 1
            Next


        End With
    End Sub

    Sub SetStateDataGridViewCells(sender As IOsiControl, dataGridView As DataGridView, channelRow As DataGridViewRow, specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, openData As OsiOpenData, samplePresented As Boolean, sampleData As PointStreamReaderSampleData) Implements IPointStreamReader.SetStateDataGridViewCells
        If channelRow IsNot Nothing Then
            ' Rows without a sample show "-" in each extra column.
            If Not samplePresented Then
                With channelRow
                    .Cells("Emi").Value = "-"
                    If dataGridView.Columns.Contains("Min") Then .Cells("Min").Value = "-"
                    If dataGridView.Columns.Contains("Max") Then .Cells("Max").Value = "-"
                End With
                Exit Sub
            End If

            ' Relies on the ReadStreamSample cache being ordered by sample number; Min and Max
            ' show the channel's raw header limits, not the widened display range.
            Dim sample As i12SampleData = _SampleCollection(sampleData.ChannelNr - 1)(sampleData.SampleNr - 1)
            With channelRow
                .Cells("Emi").Value = sample.EmissivityText
                If dataGridView.Columns.Contains("Min") Then .Cells("Min").Value = _RangeArray(sampleData.ChannelNr - 1).Min.ToString("0.00")
                If dataGridView.Columns.Contains("Max") Then .Cells("Max").Value = _RangeArray(sampleData.ChannelNr - 1).Max.ToString("0.00")
            End With

            sample = Nothing
        End If
    End Sub
#End Region

#End Region

#Region "IPointStreamWriter"
    Sub SaveStreamAsFile(sourceFullFilename As String, targetFullFilename As String, startSampleNr As Integer, endSampleNr As Integer, progressData As ProgressData) Implements IPointStreamWriter.SaveStreamAsFile
        ' Records whether this call must open and later close the file; a reader that is already
        ' open saves its current file and ignores sourceFullFilename.
        Dim closeObject As Boolean = Not IsOpend

        Dim localProgressData As ProgressData = _ProgressData
        Try
            ' The caller's progress object replaces this reader's own during the save and is
            ' swapped back in Finally, even when SaveAs throws.
            _ProgressData = progressData
            If closeObject Then
                Open(sourceFullFilename)
            End If

            SaveAs(targetFullFilename, startSampleNr, endSampleNr)
        Finally
            If closeObject Then
                Close()
            End If
            _ProgressData = localProgressData
        End Try
    End Sub
#End Region


End Class
