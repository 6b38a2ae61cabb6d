' Reads binary measurement files through the VB file-number API, seeking to fixed byte positions
' on _FileNr. The layout is a header before position 100 with a 30-byte block per device, then an
' 11-byte record per device per measurement, then a trailer holding a format tag, device names and
' serial numbers. The Channel2 flag at position 77 is cached. When it marks a PI6000 file, two
' devices are stored and a third channel is derived from device 2's record. The IPointStreamReader
' members feed a trend viewer: ReadStreamHeader must run first, because it caches the header, the
' raw ranges and the per-channel sample lists that ReadStreamSample fills and the grid methods
' read. Saving either copies the working file or rewrites a sample range through i12Writer with
' progress reporting.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports System.Reflection
Imports DALDATOR.Framework.Core.Classes.Pyrometry
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System

Partial Public Class i12Reader
    Implements Ii12Reader, IDisposableEx, IPointStreamReader, IPointStreamWriter, IPointStreamInfo

#Region " New, Dispose and Close "

    ''' <summary>
    ''' Leaves the reader closed, and every Read method seeks on the file number, so Open must be
    ''' called before reading.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Opens the file right away, so a failure in Open surfaces from the constructor.
    ''' </summary>
    Public Sub New(ByVal fullFilename As String)

        Me.Open(fullFilename)

    End Sub

    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        <DebuggerNonUserCode()> Get
            Return _IsDisposed
        End Get
    End Property


    ''' <summary>
    ''' Closes the file first, then releases the progress object and the per-channel sample lists
    ''' built by ReadStreamHeader. Only the disposing path touches these objects. _IsDisposed is set
    ''' on both paths, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If Not _IsDisposed Then
            If disposing Then

                Close()

                If Not _ProgressData Is Nothing Then
                    _ProgressData.Dispose()
                End If
                _ProgressData = Nothing

                If Not _SampleCollection Is Nothing Then
                    For i As Integer = 0 To _SampleCollection.Length - 1
                        For j As Integer = 0 To _SampleCollection.Count - 1
                            If TypeOf (_SampleCollection(j)) Is IDisposable Then
                                CType(_SampleCollection(j), IDisposable).Dispose()
                                _SampleCollection(j) = Nothing
                            End If
                        Next
                        ' Each channel list is emptied and its slot cleared, so the cached samples
                        ' no longer stay reachable through the reader.
                        _SampleCollection(i).Clear()
                        _SampleCollection(i) = Nothing
                    Next
                End If
                _SampleCollection = Nothing

            End If
        End If
        _IsDisposed = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Bereinigen Sie nicht verwaltete Ressourcen (nicht verwaltete Objekte) in der Funktion "Dispose(ByVal disposing As Boolean)", die weiter oben gibt.
        Dispose(True)
        ' Stops the runtime from finalizing this instance once it has been disposed explicitly.
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Close()

        ' Only a missing file number returns early, so the file number is still closed when the
        ' temporary file no longer exists.
        If _FileNr <= 0 Then
            Return
        End If

        ' Clearing the cache flag makes ReadChannel2Flag read position 77 again after a later
        ' Open, since the next file can carry a different flag.
        _ReadChannel2Flag_Initialized = False

        FileClose(_FileNr)
        ' -1 is the closed marker that IsOpend tests.
        _FileNr = -1

        Try
        Catch ex As Exception
            ' Do nothing
        End Try
        ' Clearing the working filename also makes IsOpend report False, since File.Exists returns
        ' False for Nothing.
        _TempFullFilename = Nothing

    End Sub

    ''' <summary>
    ''' True only while a file number is held and the working file still exists on disk. Both SaveAs
    ''' overloads check this before touching the file.
    ''' </summary>
    Public ReadOnly Property IsOpend() As Boolean
        Get
            If _FileNr = -1 Then
                Return False
            End If

            If Not File.Exists(_TempFullFilename) Then
                Return False
            End If

            Return True
        End Get
    End Property

#End Region

#Region " Read methods "

    Public Function ReadHeader() As i12HeaderData Implements INTERFACEs.Ii12Reader.ReadHeader
        ' The header object is built from this reader, so the file must be open.
        Return New i12HeaderData(Me)
    End Function

    ''' <summary>
    ''' The device count is a single character at byte 1, returned as text. PI6000 files report 3
    ''' channels, and the Integer 3 converts to "3", because a third channel is derived from the two
    ''' stored devices.
    ''' </summary>
    Public Function ReadDevicesNrs() As String Implements INTERFACEs.Ii12Reader.ReadDevicesNrs

        If IsPI6000() Then
            Return 3
        End If

        Dim value As String = Space(1)
        Seek(_FileNr, 1)
        FileGet(_FileNr, value, , False)
        Return value

    End Function

    ''' <summary>
    ''' Reads a Short at byte position 77 once and serves it from the cache afterwards, until Close
    ''' resets the cache.
    ''' </summary>
    Public Function ReadChannel2Flag() As i12Channel2Flag Implements INTERFACEs.Ii12Reader.ReadChannel2Flag

        If _ReadChannel2Flag_Initialized Then
            Return _ReadChannel2Flag
        End If

        Dim value As Short
        Seek(_FileNr, 77)
        FileGet(_FileNr, value)

        Try
            Select Case value
                Case -1 'i12Channel2Flag.ChannelTimeSwitch
                    Return i12Channel2Flag.ChannelTimeSwitch
                Case -2 'i12Channel2Flag.Channel2ControlBit
                    Return i12Channel2Flag.Channel2ControlBit
                Case -3 'i12Channel2Flag.PI6000
                    Return i12Channel2Flag.PI6000
                Case -4 'i12Channel2Flag.Uniq
                    Return i12Channel2Flag.Uniq
                ' Values of -5 and below pass through unchanged as extension codes. Zero and
                ' positive values map to Undefined.
                Case Is <= -5 'i12Channel2Flag.Extension
                    Return value
                Case Else 'i12Channel2Flag.Undefined 
                    Return i12Channel2Flag.Undefined
            End Select
        Finally
            ' Inside Finally the function name holds the value being returned, so the result of
            ' whichever branch ran becomes the cached flag.
            _ReadChannel2Flag = ReadChannel2Flag
            _ReadChannel2Flag_Initialized = True
        End Try

    End Function

    ''' <summary>
    ''' The count stored at byte 2 is only a starting point. The loop steps back from it until every
    ''' channel's record of that measurement reads without an exception. For example, if reading
    ''' measurement 500 throws and 499 reads, 499 is returned. A stored count of 0 or less is
    ''' returned unchanged.
    ''' </summary>
    Public Function ReadCount() As Integer Implements INTERFACEs.Ii12Reader.ReadCount

        Seek(_FileNr, 2)
        Dim value As Integer
        FileGet(_FileNr, value)

        ' For a PI6000 file this is 3, and ReadSample maps channel 3 back onto the two stored
        ' devices.
        Dim channelCount As Integer = ReadDevicesNrs()

        While value > 0
            Try
                For channelNr As Integer = 1 To channelCount
                    ReadSample(channelCount, channelNr, value)
                Next
                Exit While
            Catch ex As Exception
                value = value - 1
            End Try
        End While

        Return value

    End Function

    ''' <summary>
    ''' The start date is a VB Date stored at byte 6. The end date follows 8 bytes later at byte 14.
    ''' </summary>
    Public Function ReadStartDate() As Date Implements INTERFACEs.Ii12Reader.ReadStartDate

        Seek(_FileNr, 6)
        Dim value As Date
        FileGet(_FileNr, value)
        Return value

    End Function

    Public Function ReadEndDate() As Date Implements INTERFACEs.Ii12Reader.ReadEndDate

        Seek(_FileNr, 14)
        Dim value As Date
        FileGet(_FileNr, value)
        Return value

    End Function

    ''' <summary>
    ''' The format tag is a 6-character trailer placed right after the last sample record. For 2
    ''' devices and 100 measurements, the last record sits at 100 + 22 * 99 + 11 = 2289, so the tag
    ''' starts at 2300. Only an exact "i14" after trimming counts as i14; any other text is taken as
    ''' i13.
    ''' </summary>
    Public Function Readi12Format(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As FileFormat Implements INTERFACEs.Ii12Reader.Readi12Format

        ' For PI6000 files this ByRef call resets devicesNrs to the 2 stored devices, so the
        ' trailer offset follows the physical layout.
        IsPI6000(devicesNrs)
        Dim value As String = Space(6)
        Dim offset As Long
        offset = 100 + (devicesNrs * 11) * (measurementCount - 1) + (devicesNrs - 1) * 11
        offset = offset + 11
        Seek(_FileNr, offset)
        FileGet(_FileNr, value, , False)
        value = Trim(value)

        Return If(value = FileFormat.i14.ToString, FileFormat.i14, FileFormat.i13)

    End Function

    ''' <summary>
    ''' Per-device header blocks are 30 bytes apart, and the address is a Short at 47 + 30 *
    ''' (deviceNr - 1), e.g. 77 for device 2. The derived PI6000 channel 3 has no address.
    ''' </summary>
    Public Function ReadAddress(ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadAddress

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return Nothing
        End If

        Dim value As Short
        Seek(_FileNr, 47 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value)

        Select Case value
            Case Is < 0
                Return value
            Case Is >= 192
                ' Addresses from 192 up are shown as hex, e.g. 200 gives "C8". Smaller ones are
                ' shown as two decimal digits, e.g. 5 gives "05", and negative values as plain
                ' numbers.
                Return StringEx.InsertZeroToString(Hex(value), 2)
            Case Else
                Return Format(value, "00")
        End Select

    End Function

    ''' <summary>
    ''' The maximum is a Single at 22 + 30 * (deviceNr - 1), e.g. 52 for device 2. The derived
    ''' PI6000 channel 3 has a fixed range of 0 to 10000.
    ''' </summary>
    Public Function ReadMaximum(ByVal deviceNr As Integer) As Single Implements INTERFACEs.Ii12Reader.ReadMaximum

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return 10000
        End If

        Dim value As Single
        Seek(_FileNr, 22 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value)
        Return value

    End Function

    ''' <summary>
    ''' The minimum is the Single right after the maximum, at 26 + 30 * (deviceNr - 1).
    ''' </summary>
    Public Function ReadMinimum(ByVal deviceNr As Integer) As Single Implements INTERFACEs.Ii12Reader.ReadMinimum

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return 0
        End If

        Dim value As Single
        Seek(_FileNr, 26 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value)
        Return value

    End Function

    ''' <summary>
    ''' Names exist only in i14 files. They follow the 6-character format tag in 16-character
    ''' fields, one per stored device.
    ''' </summary>
    Public Function ReadName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadName

        If Readi12Format(devicesNrs, measurementCount) = FileFormat.i13 Then
            Return Nothing
        End If
        ' And, unlike AndAlso, always evaluates IsPI6000, which narrows devicesNrs to 2 for PI6000
        ' files before the offset below is built.
        If deviceNr = 3 And IsPI6000(devicesNrs) Then
            Return Nothing
        End If

        Dim value As String = Space(16)
        Dim offset As Long
        offset = 100 + (devicesNrs * 11) * (measurementCount - 1) + (devicesNrs - 1) * 11
        offset = offset + 11
        offset = offset + 6
        offset = offset + 16 * (deviceNr - 1)
        Seek(_FileNr, offset)
        FileGet(_FileNr, value, , False)
        ' A lone "E" marks an empty name.
        If Trim(value) = "E" Then
            value = ""
        End If
        value = Trim(value)
        Return value

    End Function

    ''' <summary>
    ''' Serial numbers follow all device names in 5-character fields and are returned untrimmed. For
    ''' 2 devices and 100 measurements, device 2 starts at 2300 + 6 + 32 + 5 = 2343.
    ''' </summary>
    Public Function ReadSerialNr(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadSerialNr

        If Readi12Format(devicesNrs, measurementCount) = FileFormat.i13 Then
            Return Nothing
        End If
        If deviceNr = 3 And IsPI6000(devicesNrs) Then
            Return Nothing
        End If

        Dim value As String = Space(5)
        Dim offset As Long
        offset = 100 + (devicesNrs * 11) * (measurementCount - 1) + (devicesNrs - 1) * 11
        offset = offset + 11
        offset = offset + 6
        offset = offset + 16 * (devicesNrs)
        offset = offset + 5 * (deviceNr - 1)
        Seek(_FileNr, offset)
        FileGet(_FileNr, value, , False)
        Return value

    End Function

    ''' <summary>
    ''' The T90 text is 7 characters at 30 + 30 * (deviceNr - 1). Text containing "s" is passed
    ''' through Basics.ccComma before it is returned.
    ''' </summary>
    Public Function ReadT90(ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadT90

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return Nothing
        End If

        Dim value As String = Space(7)
        Seek(_FileNr, 30 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value, , False)
        If value.IndexOf("s") <> -1 Then
            value = Basics.ccComma(value)
        End If
        Return value
    End Function

    ''' <summary>
    ''' The TCL text is 7 characters at 38 + 30 * (deviceNr - 1), handled the same way as T90.
    ''' </summary>
    Public Function ReadTCL(ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadTCL

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return Nothing
        End If

        Dim value As String = Space(7)
        Seek(_FileNr, 38 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value, , False)
        If value.IndexOf("s") <> -1 Then
            value = Basics.ccComma(value)
        End If
        Return value

    End Function

    ''' <summary>
    ''' The unit is one character at 46 + 30 * (deviceNr - 1), directly before the address.
    ''' </summary>
    Public Function ReadUnit(ByVal deviceNr As Integer) As String Implements INTERFACEs.Ii12Reader.ReadUnit

        If deviceNr = 3 AndAlso IsPI6000() Then
            Return Nothing
        End If

        Dim value As String = Space(1)
        Seek(_FileNr, 46 + 30 * (deviceNr - 1))
        FileGet(_FileNr, value, , False)
        Return value

    End Function

    ''' <summary>
    ''' Each record is 11 bytes: one emissivity character, a Single temperature, an Integer day
    ''' offset and a Short measuring time, read in that order after one Seek. For 3 devices,
    ''' measurement 2 and device 3, the record starts at 100 + 33 + 22 = 155.
    ''' </summary>
    Public Function ReadSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, Optional ByVal ccPI6000 As Boolean = True) As i12SampleData Implements INTERFACEs.Ii12Reader.ReadSample

        Dim sourceDeviceNr As Integer = deviceNr
        ' For PI6000 files this ByRef call narrows devicesNrs to 2 and maps deviceNr 3 onto stored
        ' device 2. sourceDeviceNr keeps the channel the caller asked for.
        Dim pi6000 As Boolean = IsPI6000(devicesNrs, deviceNr)

        Dim offset As Long = 100 + (devicesNrs * 11) * (measuringNr - 1) + (deviceNr - 1) * 11
        Seek(_FileNr, offset)

        Dim value As String = Space(1)
        FileGet(_FileNr, value, , False)
        ' An "E" emissivity character is read as "0", so Asc then gives 48.
        If value = "E" Then
            value = "0"
        End If

        Dim temperature As Single
        FileGet(_FileNr, temperature)

        Dim relativeDate As Integer
        FileGet(_FileNr, relativeDate)

        Dim measuringTime As Short
        FileGet(_FileNr, measuringTime)

        Dim emissivity As Integer
        emissivity = Asc(value)

        ' With ccPI6000 False the stored fields are kept as read, and SaveAs relies on this to
        ' copy records unchanged.
        If Not ccPI6000 Then
        Else
            If pi6000 Then
                If sourceDeviceNr = 1 Then
                    'Channel 1
                ElseIf sourceDeviceNr = 2 Then
                    measuringTime = -2
                ElseIf sourceDeviceNr = 3 Then
                    ' Channel 3 reuses device 2's record: its time field, in tenths, becomes the
                    ' temperature, e.g. 1234 gives 123.4. Both derived PI6000 channels then carry
                    ' -2 as their measuring time.
                    temperature = CType(measuringTime / 10, Single)
                    measuringTime = -2
                End If
            End If
        End If

        Return New i12SampleData(temperature, emissivity, relativeDate, measuringTime)

    End Function

    Public Function ReadSampleArray() As i12SampleData()() Implements INTERFACEs.Ii12Reader.ReadSampleArray
        Return Me.ReadSampleArray(Me.ReadHeader)
    End Function
    Public Function ReadSampleArray(ByVal header As i12HeaderData) As i12SampleData()()
        Return Me.ReadSampleArray(header.DevicesNrs, header.Count)
    End Function
    Public ReadOnly Property ProgressData() As ProgressData
        Get
            Return _ProgressData
        End Get
    End Property
    ''' <summary>
    ''' Returns one array per device, each sized to measurementCount and indexed by measurement - 1.
    ''' _ProgressData must be assigned before the call. Progress is reported after every sample,
    ''' with the measurement number as the value.
    ''' </summary>
    Public Function ReadSampleArray(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As i12SampleData()()

        Dim sampleArrayList As List(Of i12SampleData()) = New List(Of i12SampleData())()

        _ProgressData.SetMaximum(measurementCount)

        For measurement As Integer = 0 To measurementCount - 1
            For i As Integer = 1 To devicesNrs

                ' The first pass over the devices creates each device's array, so later
                ' measurements only fill slots.
                If i > sampleArrayList.Count Then
                    sampleArrayList.Add(New i12SampleData() {})

                    Array.Resize(sampleArrayList(i - 1), measurementCount)
                End If

                Dim sampleData As i12SampleData = ReadSample(devicesNrs, i, measurement + 1, True)

                sampleArrayList(i - 1)(measurement) = sampleData

                _ProgressData.SetValue(measurement + 1, New i12ProgressData(i, sampleData))

            Next
        Next

        Dim value As i12SampleData()() = sampleArrayList.ToArray
        sampleArrayList = Nothing
        Return value

    End Function

#End Region

#Region " Smart Read methods (Zugriff auf Eigenschaft) "

    ''' <summary>
    ''' measuringTime is in milliseconds. It is cut to whole seconds and turned into a day fraction
    ''' for an OLE date, e.g. 3723500 gives 3723 s, shown as 1:02:03 in the culture's long time
    ''' format.
    ''' </summary>
    Public Function FormMeasuringTimeToShortTime(ByVal measuringTime As Integer) As String
        Dim value As Date = Date.FromOADate(Int(measuringTime / 1000) / 86400)
        Return value.ToLongTimeString()
    End Function
    ''' <summary>
    ''' Reads the start date from the file on every call, then adds the sample's day offset.
    ''' </summary>
    Public Function FormMeasuringTimeToShortDate(ByVal relativeDate As Integer) As String
        Dim startDate As Date = ReadStartDate()
        Return startDate.AddDays(relativeDate).ToShortDateString
    End Function
    ''' <summary>
    ''' Converts milliseconds to seconds with three decimals, e.g. 1500 gives 1.500 with the
    ''' culture's decimal separator.
    ''' </summary>
    Public Function FormMeasuringTimeToShortString(ByVal measuringTime As Integer) As String
        Return (measuringTime / 1000).ToString("0.000")
    End Function
    Public Function FormTemperatureToShortString(ByVal temperature As Single, ByVal unit As String) As String
        Return Pyrometry.Temperature.FromTemperatureToText(temperature, unit, "###0.00")
    End Function
    Public Function FormEmissivityToShortString(ByVal emissivity As Short) As String
        Return Pyrometry.Emissivity.FromEmissivityToText(emissivity)
    End Function
    ''' <summary>
    ''' Both arguments are optional ByRef. For PI6000 files, callers that pass variables get
    ''' devicesNrs set to 2 and deviceNr 3 mapped to 2; other files leave them untouched.
    ''' </summary>
    Private Function IsPI6000(Optional ByRef devicesNrs As Integer = Nothing, Optional ByRef deviceNr As Integer = Nothing) As Boolean
        Dim value As i12Channel2Flag = ReadChannel2Flag()
        If value = i12Channel2Flag.PI6000 Then
            devicesNrs = 2
            If deviceNr = 3 Then
                deviceNr = 2
            End If
            Return True
        Else
            Return False
        End If
    End Function


    Public Function FromMeasuringtimeToDate(ByVal i12Header As i12HeaderData, ByVal i12SampleData As i12SampleData) As Date
        Return FromMeasuringtimeToDate(i12Header.StartDate, i12SampleData.MeasuringTime, i12SampleData.RelativeDate)
    End Function

    ''' <summary>
    ''' Convert date from time in Ms
    ''' </summary>
    Public Function FromMeasuringtimeToDate(ByVal startDate As Date, ByVal measuringTime As Integer, ByVal relativeDate As Integer) As Date
        ' measuringTime counts milliseconds from midnight of the sample's day. Subtracting the
        ' start's time of day, then adding that difference and relativeDate days to the start,
        ' gives the sample moment. For a start at 10:00 on day D, relativeDate 1 and measuringTime
        ' 3600000: 3600000 - 36000000 = -32400000 ms, giving D + 1 at 01:00.
        Dim Result As Date = startDate
        Dim MeasuringTimeInMs As Integer = (startDate.Hour * 60 * 60 + startDate.Minute * 60 + startDate.Second) * 1000 + startDate.Millisecond
        MeasuringTimeInMs = measuringTime - MeasuringTimeInMs
        Result = Result.AddDays(relativeDate)
        Result = Result.AddMilliseconds(MeasuringTimeInMs)
        Return Result
    End Function

    ''' <summary>
    ''' Writes a header for the inclusive range startSampleNr to endSampleNr, then copies each
    ''' measurement's records renumbered from 1, e.g. samples 11 to 20 become 1 to 10. Records are
    ''' read with ccPI6000 False, so stored values go out unchanged.
    ''' </summary>
    Public Sub SaveAs(ByVal fullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer)

        If Not IsOpend Then
            Throw New Exception(String.Format("{0} failed because {1} is closed", MethodBase.GetCurrentMethod.Name, GetType(i12Reader).Name))
        End If

        ' Using disposes the writer even when a read or write throws partway through.
        Using i12Writer As New i12Writer(fullFilename)

            Dim header As i12HeaderData = New i12HeaderData(Me, startSampleNr, endSampleNr)
            i12Writer.WriteHeader(header)

            _ProgressData.SetMaximum(header.Count)

            For sampleNr As Integer = startSampleNr To endSampleNr

                _ProgressData.SetValue(sampleNr - startSampleNr + 1)

                For channelNr As Integer = 1 To header.DevicesNrs
                    i12Writer.WriteSample(header.DevicesNrs, channelNr, sampleNr - startSampleNr + 1, Me.ReadSample(header.DevicesNrs, channelNr, sampleNr, False))
                Next
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Copies the open working file as a whole. CopyFile without overwrite fails when the target
    ''' already exists.
    ''' </summary>
    Public Sub SaveAs(ByVal fullFilename As String)
        If Not IsOpend Then
            Throw New Exception(String.Format("{0} failed because {1} is closed", MethodBase.GetCurrentMethod.Name, GetType(i12Reader).Name))
        End If
        My.Computer.FileSystem.CopyFile(_TempFullFilename, fullFilename)
    End Sub

#End Region

#Region " IPointStreamInfo (read and write methods) "

    Private Sub OpenStreamReader(ByVal sender As IOsiControl, ByVal fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        Open(fullFilename)
    End Sub

    Private Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        Close()
    End Sub

    ''' <summary>
    ''' Must run before ReadStreamSample and the grid methods. It caches the header in
    ''' _Viewer_i12Header, the raw per-channel ranges in _RangeArray and a fresh sample list per
    ''' channel in _SampleCollection. The end date comes from the last channel's last sample rather
    ''' than from the stored end date.
    ''' </summary>
    Private Sub ReadStreamHeader(ByVal sender As IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray As RangeF(), ByRef rangeYunitArray As String(), ByRef rangeYnameArray As String(), ByRef penArray As Pen(), ByRef uniqueArray As UniqueState(), ByRef flagArray As OsiFlagData()(), ByRef attachedValueArray As Object()) Implements IPointStreamReader.ReadStreamHeader

        _Viewer_i12Header = ReadHeader()
        ' Without a header the ByRef outputs keep whatever the caller passed in.
        If _Viewer_i12Header Is Nothing Then
            Return
        End If

        Dim firstSample As i12SampleData
        Dim flagList As List(Of OsiFlagData())
        Dim nameArray As String()
        Dim range As RangeF
        Dim rangeArray As RangeF()
        Dim uniqueStateArray As UniqueState()
        Dim unitArray As String()

        With _Viewer_i12Header
            channelCount = .DevicesNrs
            samplesCount = .Count
            firstSample = ReadSample(.DevicesNrs, 1, 1, True)
            Dim lastSample As i12SampleData = ReadSample(.DevicesNrs, .DevicesNrs, .Count, True)
            startDate = .StartDate
            endDate = lastSample.MeasuringTimeToSamplingDate(.StartDate)

            rangeArray = Nothing
            Array.Resize(rangeArray, .DevicesNrs)
            unitArray = Nothing
            Array.Resize(unitArray, .DevicesNrs)
            nameArray = Nothing
            Array.Resize(nameArray, .DevicesNrs)
            uniqueStateArray = Nothing
            Array.Resize(uniqueStateArray, .DevicesNrs)
            _RangeArray = Nothing
            Array.Resize(_RangeArray, .DevicesNrs)

            For deviceNr As Integer = 1 To .DevicesNrs
                range.Max = .Maximum(deviceNr)
                range.Min = .Minimum(deviceNr)
                ' _RangeArray keeps the unwidened device range, which the Min and Max grid cells
                ' show.
                _RangeArray(deviceNr - 1) = range
                ' Display ranges get a margin: 5 when minimum and maximum are equal, otherwise 10%
                ' of the span, e.g. 100 for a 0 to 1000 device.
                If range.Diff() = 0 Then
                    range = range.Spread(5)
                Else
                    range = range.Spread(range.Diff() * 0.1)
                End If
                rangeArray(deviceNr - 1).Min = range.Min
                rangeArray(deviceNr - 1).Max = range.Max
                unitArray(deviceNr - 1) = .Unit(deviceNr)
                nameArray(deviceNr - 1) = .Name(deviceNr)
                ' CInt of a VB Boolean gives -1 for True and 0 for False, so the UniqueState value
                ' is -1 or 0.
                uniqueStateArray(deviceNr - 1) = CType(CInt(GetStateUnique(deviceNr)), UniqueState)
            Next
        End With

        rangeYarray = rangeArray
        rangeYunitArray = unitArray
        rangeYnameArray = nameArray

        ' Every list is replaced, so samples cached for an earlier stream are dropped.
        Array.Resize(_SampleCollection, channelCount)
        For channelIndex As Integer = 0 To channelCount - 1
            _SampleCollection(channelIndex) = New List(Of i12SampleData)
        Next

        uniqueArray = uniqueStateArray

        flagList = New List(Of OsiFlagData())
        For channelNr As Integer = 1 To channelCount
            ' Each channel gets its own array copied from Temperature.FlagData.
            flagList.Add(CType(Temperature.FlagData, List(Of OsiFlagData)).ToArray())
        Next
        flagArray = flagList.ToArray()

    End Sub

    ''' <summary>
    ''' Device 1 is never unique. With a control-bit or time-switch flag every later device is
    ''' unique, and in PI6000 files only the derived channel 3 is. This reads _Viewer_i12Header, so
    ''' ReadStreamHeader must have run.
    ''' </summary>
    Protected Overridable Function GetStateUnique(ByVal deviceNr As Integer) As Boolean
        If deviceNr > 1 Then
            Select Case _Viewer_i12Header.Channel2Flag
                Case i12Channel2Flag.Channel2ControlBit, i12Channel2Flag.ChannelTimeSwitch
                    Return True
                Case i12Channel2Flag.PI6000
                    Return deviceNr = 3
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each sample read is appended to its channel's list. The list index matches sampleNr - 1 only
    ''' when a channel's samples are requested in order from 1, and SetStateDataGridViewCells
    ''' indexes the lists that way.
    ''' </summary>
    Private Sub ReadStreamSample(ByVal sender As IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray As Object()) Implements IPointStreamReader.ReadStreamSample

        _Viewer_i12Sample = ReadSample(_Viewer_i12Header.DevicesNrs, channelNr, sampleNr, True)
        If _Viewer_i12Sample Is Nothing Then
            Return
        End If

        sampleDate = _Viewer_i12Sample.MeasuringTimeToSamplingDate(_Viewer_i12Header.StartDate)
        sampleValue = _Viewer_i12Sample.Temperature
        _SampleCollection(channelNr - 1).Add(_Viewer_i12Sample)

    End Sub

    ''' <summary>
    ''' Subclasses override this to name the file type they handle.
    ''' </summary>
    Protected Overridable ReadOnly Property FileExtention() As String
        Get
            Return ".i12"
        End Get
    End Property

    Protected Overridable ReadOnly Property FileExtentionDescription() As String
        Get
            Return "InfraWin file"
        End Get
    End Property

    ''' <summary>
    ''' Swaps in the caller's progress object for the save and restores the previous one in Finally.
    ''' An open reader saves its current file whatever sourceFullFilename says. A closed one opens
    ''' the source and closes it again, even if SaveAs throws.
    ''' </summary>
    Private Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As ProgressData) Implements IPointStreamWriter.SaveStreamAsFile

        Dim previousProgressData As ProgressData
        Dim wasClosed As Boolean = Not IsOpend
        previousProgressData = _ProgressData
        Try
            _ProgressData = progressData
            If wasClosed Then
                Open(sourceFullFilename)
            End If
            SaveAs(targetFullFilename, startSampleNr, endSampleNr)
        Finally
            If wasClosed Then
                Close()
            End If
            _ProgressData = previousProgressData
        End Try

    End Sub

    ''' <summary>
    ''' Both new columns go to the index right after the sample value column. Min is inserted
    ''' second, so it lands before Max, giving sample value, Min, Max. Emi is appended at the end,
    ''' and only Emi is added when the sample value column is not found.
    ''' </summary>
    Public Sub SetStateDataGridViewColumns(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal language As ILanguage)

        Dim index As Integer
        Dim emiText As String
        Dim maxText As String
        Dim minText As String
        Dim column As DataGridViewColumn

        With dataGridView.Columns
            maxText = "Max"
            minText = "Min"
            emiText = "Emi"
            ' Header texts keep their English defaults when no language is given.
            If language IsNot Nothing Then
                maxText = CType(language, ILanguageGet).Get(Translate.Maximum, maxText)
                minText = CType(language, ILanguageGet).Get(Translate.Minimum, minText)
                emiText = CType(language, ILanguageGet).Get(Translate.Emissivity, emiText)
            End If

            index = .IndexOf(.Item(specialColumnName.SampleValue))
            If index > -1 Then
                index = index + 1
                column = New DataGridViewColumn(New DataGridViewTextBoxCell())
                column.Name = "Max"
                column.HeaderText = maxText
                .Insert(index, column)
                column = New DataGridViewColumn(New DataGridViewTextBoxCell())
                column.Name = "Min"
                column.HeaderText = minText
                .Insert(index, column)
            End If

            .Add("Emi", emiText)
            If index > -1 Then .Item("Min").Width = 60
            If index > -1 Then .Item("Max").Width = 60
            .Item("Emi").Width = 60
        End With

    End Sub

    ''' <summary>
    ''' Blanks the extra cells in every row. Min and Max are touched only when the columns method
    ''' was able to add them.
    ''' </summary>
    Public Sub SetStateDataGridViewRows(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData)

        Dim rowIndex As Integer = 0
        For Each row As DataGridViewRow In dataGridView.Rows
            row.Cells("Emi").Value = ""
            If dataGridView.Columns.Contains("Min") Then row.Cells("Min").Value = ""
            If dataGridView.Columns.Contains("Max") Then row.Cells("Max").Value = ""
            rowIndex = rowIndex + 1
        Next

    End Sub

    ''' <summary>
    ''' Shows "-" when no sample is present. Otherwise the emissivity text comes from the sample
    ''' cached by ReadStreamSample, and Min and Max show the device's unwidened range to two
    ''' decimals.
    ''' </summary>
    Public Sub SetStateDataGridViewCells(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal channelRow As DataGridViewRow, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData, ByVal samplePresented As Boolean, ByVal sampleData As PointStreamReaderSampleData)

        If channelRow Is Nothing Then
            Return
        End If

        If Not samplePresented Then
            channelRow.Cells("Emi").Value = "-"
            If dataGridView.Columns.Contains("Min") Then channelRow.Cells("Min").Value = "-"
            If dataGridView.Columns.Contains("Max") Then channelRow.Cells("Max").Value = "-"
            Return
        End If

        Dim sample As i12SampleData = _SampleCollection(sampleData.ChannelNr - 1)(sampleData.SampleNr - 1)
        channelRow.Cells("Emi").Value = sample.EmissivityText
        If dataGridView.Columns.Contains("Min") Then channelRow.Cells("Min").Value = _RangeArray(sampleData.ChannelNr - 1).Min.ToString("0.00")
        If dataGridView.Columns.Contains("Max") Then channelRow.Cells("Max").Value = _RangeArray(sampleData.ChannelNr - 1).Max.ToString("0.00")
        sample = Nothing

    End Sub

#End Region

End Class


''' <summary>
''' Reads files of the same layout under the .i19 extension, with no channel marked unique.
''' </summary>
Public Class i19Reader
    Inherits i12Reader

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Runs the base constructor that leaves the reader closed, then opens the given file.
    ''' </summary>
    Public Sub New(ByVal fullFilename As String)
        MyBase.new()
        MyBase.Open(fullFilename)
    End Sub

    Protected Overrides Function GetStateUnique(ByVal deviceNr As Integer) As Boolean
        Return False
    End Function

    Protected Overrides ReadOnly Property FileExtention() As String
        Get
            Return ".i19"
        End Get
    End Property
End Class


''' <summary>
''' Reuses RoiDReader with a .txt extension and its own description text.
''' </summary>
Public Class ISR6TiReader
    Inherits RoiDReader

    Public Sub New()
        MyBase.new()
    End Sub

    Protected Overrides ReadOnly Property FileExtention() As String
        Get
            Return ".txt"
        End Get
    End Property

    Protected Overrides ReadOnly Property FileExtentionDescription() As String
        Get
            Return "ISR6 Ti Analyser"
        End Get
    End Property
End Class


Partial Public Class ISR6TiReader_RoiD_txt_Extended

    Inherits ISR6TiReader

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' The extension comes from ConstFileExtention rather than the inherited .txt.
    ''' </summary>
    Protected Overrides ReadOnly Property FileExtention() As String
        Get
            Return ConstFileExtention
        End Get
    End Property

End Class
