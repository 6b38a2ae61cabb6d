' Reads InfraWin .i12 measurement files through Visual Basic file-number binary I/O at fixed
' 1-based byte offsets. The file has a header (device count at 1, measurement count at 2, start
' and end dates at 6 and 14, per-device settings in 30-byte blocks from 22, channel-2 flag at 77),
' then 11-byte sample records per device from offset 100, then a trailer with a format name,
' device names and serial numbers. Open must come before any read. ReadChannel2Flag caches its
' value until Close, and IsPI6000 uses it to fold the third channel of PI6000 files onto the
' stored second device. For a trend viewer, ReadStreamHeader builds ranges and empty per-channel
' lists, ReadStreamSample fills them, and the grid methods read them back. Files are written only
' by SaveAs and SaveStreamAsFile.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.Pyrometry
Imports DALDATOR.Core.INTERFACEs
Imports System.Reflection
Imports DALDATOR.Core.Classes.AccessVb
Imports System.ComponentModel
Imports DALDATOR.Core.Structures
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class i12Reader
    Implements Ii12Reader
    Implements IDisposableEx
    Implements IPointStreamReader
    Implements IPointStreamWriter
    Implements IPointStreamInfo

#Region "Constructor"

    Sub New()
    End Sub
    ''' <summary>
    ''' Opens the file at once, so every read method can be called right after construction.
    ''' </summary>
    Sub New(ByVal fullFilename As String)
        Open(fullFilename)
    End Sub

#End Region 'Constructor

#Region "IDisposable"

    <DebuggerNonUserCodeAttribute()>
    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
    ''' <summary>
    ''' Close runs first so the file number is released before the progress data and sample lists
    ''' are dropped; _IsDisposed is set even when called with disposing False.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
                Close()
                ' ungleich null: Dispose aller instanzierten Klassen und Nullstellung
                If Not _ProgressData Is Nothing Then
                    _ProgressData.Dispose()
                End If
                _ProgressData = Nothing
                If Not _SampleCollection Is Nothing Then
                    For i1 = 0 To _SampleCollection.Length - 1
                        For i2 = 0 To _SampleCollection.Count - 1
                            If TypeOf _SampleCollection(i2) Is IDisposable Then
                                CType(_SampleCollection(i2), IDisposable).Dispose()
                                _SampleCollection(i2) = Nothing
                            End If
                        Next
                        _SampleCollection(i1).Clear()
                        _SampleCollection(i1) = Nothing
                    Next
                End If
                _SampleCollection = Nothing
            End If
        End If
        _IsDisposed = True
    End Sub
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' Diesen Code nicht ändern. Fügen Sie Bereinigungscode
        ' in "Dispose(ByVal disposing As Boolean)" ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region 'IDisposable

#Region "Properties"

    ' ******************************************************************************************
    ' ** Open / Close
    ' **
    ' ******************************************************************************************
    Private _FileNr As Integer = -1
    Private _TempFullFilename As String

    ''' <summary>
    ''' Opens the file for reading in binary mode (positions passed to Seek start at 1).
    ''' </summary>
    Public Sub Open(ByVal fullFilename As String) Implements Ii12Reader.Open
        ' Closing first releases a file number left over from an earlier Open, so calling Open
        ' twice does not leak a handle.
        Close()
        ' FreeFile hands out an unused VB file number, and every Seek/FileGet in this class goes
        ' through this number.
        _FileNr = FreeFile()
        FileOpen(_FileNr, fullFilename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        _TempFullFilename = fullFilename
    End Sub
    Public Sub Close() Implements Ii12Reader.Close
        ' Only a missing file number returns early, so the file number is closed also when the
        ' file no longer exists.
        If _FileNr = -1 Then Exit Sub
        ' Clearing the cached flag makes the next opened file have its own channel-2 flag read
        ' instead of reusing this file's value.
        _ReadChannel2Flag_Initialized = False
        FileClose(_FileNr)
        _FileNr = -1
        Try
        Catch ex As Exception
        End Try
        _TempFullFilename = Nothing
    End Sub
    Public ReadOnly Property IsOpend() As Boolean Implements Ii12Reader.IsOpend
        Get
            ' Reports False if the file was deleted after opening, even though the file number is
            ' still held.
            If _FileNr = -1 Then Return False
            If Not IO.File.Exists(_TempFullFilename) Then Return False
            Return True
        End Get
    End Property

#End Region 'Properties

#Region "Read & Write"

    ' ******************************************************************************************
    ' ** Read Header
    ' **
    ' ******************************************************************************************
    Public Function ReadHeader() As i12HeaderData Implements Ii12Reader.ReadHeader
        Return New i12HeaderData(Me)
    End Function
    Public Function ReadDevicesNrs() As String Implements Ii12Reader.ReadDevicesNrs
        ' PI6000 files always report three channels, although IsPI6000 makes their records store
        ' only two devices.
        If IsPI6000() Then
            Return 3
        Else
            ' The device count is stored as one text character at offset 1. Callers convert this
            ' string to an Integer, so a digit is expected there.
            Dim result As String = Space(1)
            Seek(_FileNr, 1)
            FileGet(_FileNr, result)
            Return result
        End If
    End Function
    ''' <summary>
    ''' Reads the Int16 at offset 77 once per opened file and caches it. This offset falls inside
    ''' the second device's 30-byte settings block, which runs from 52 to 81.
    ''' </summary>
    Public Function ReadChannel2Flag() As Enums.i12Channel2Flag Implements Ii12Reader.ReadChannel2Flag
        Dim oValue As Enums.i12Channel2Flag
        If _ReadChannel2Flag_Initialized Then Return _ReadChannel2Flag
        Dim i16Value As Int16
        Seek(_FileNr, 77)
        FileGet(_FileNr, i16Value)
        Try
            ' Keeps -1 to -4 and anything below -5 as they are, and maps every value of 0 or more
            ' to 0. For example, a stored 7 becomes 0 and a stored -9 stays -9.
            Select Case i16Value
                Case -1
                    oValue = -1
                Case -2
                    oValue = -2
                Case -3
                    oValue = -3
                Case -4
                    oValue = -4
                Case Is <= -5
                    oValue = i16Value
                Case Else
                    oValue = 0
            End Select
        Finally
            _ReadChannel2Flag = oValue
            _ReadChannel2Flag_Initialized = True
        End Try
        Return oValue
    End Function

    ' ******************************************************************************************
    ' ** Read Count
    ' **
    ' ******************************************************************************************
    Public Function ReadCount() As Integer Implements Ii12Reader.ReadCount
        ' The stored count can be higher than the number of records actually present in the file.
        ' This function walks back from the stored value to the last measurement whose records can
        ' all be read.
        Dim intCount As Integer
        Seek(_FileNr, 2)
        FileGet(_FileNr, intCount)
        Dim _DevicesNrs As Integer = ReadDevicesNrs()
        ' For each candidate count, every device's record is read. Any exception lowers the count
        ' by one and tries again. The loop returns the first count that reads cleanly, or 0 if
        ' none does.
        While intCount > 0
            ' letzter gültiger messvorgang
            Try
                For dev = 1 To _DevicesNrs
                    ReadSample(_DevicesNrs, dev, intCount)
                Next
            Catch ex As Exception
                intCount -= 1
                Continue While
            End Try
            Exit While
        End While
        Return intCount
    End Function

    ' ******************************************************************************************
    ' ** Read StartDate / EndDate
    ' **
    ' ******************************************************************************************
    Public Function ReadStartDate() As Date Implements Ii12Reader.ReadStartDate
        ' Offset 6 holds an 8-byte Date, which ends just before the end date at offset 14.
        Seek(_FileNr, 6)
        Dim Result As Date
        FileGet(_FileNr, Result)
        Return Result
    End Function
    Public Function ReadEndDate() As Date Implements Ii12Reader.ReadEndDate
        Seek(_FileNr, 14)
        Dim Result As Date
        FileGet(_FileNr, Result)
        Return Result
    End Function

    ' ******************************************************************************************
    ' ** Read i12Format
    ' **
    ' ******************************************************************************************
    Public Function Readi12Format(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As FileFormat Implements Ii12Reader.Readi12Format
        ' devicesNrs is passed ByRef, so for PI6000 files it becomes 2 before the position is
        ' computed, matching the two devices that are actually stored.
        Call IsPI6000(devicesNrs)
        Dim versionString As String = Space(6)
        ' Computes the byte right after the last sample record. For 2 devices and 100 measurements
        ' this is 100 + 2*11*99 + 11 = 2289, plus 11 gives 2300, and the records fill bytes 100 to
        ' 2299.
        Dim pos As Long = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        pos += 11
        Seek(_FileNr, pos)
        FileGet(_FileNr, versionString)
        versionString = Trim(versionString)
        ' The field is 6 characters wide: the first device name, written at +6, cuts the
        ' writer's format name to "Format" for Format5.
        If versionString = Left(FileFormat.Format5.ToString, 6) Then
            Return FileFormat.Format5
        Else
            Return FileFormat.Noformat
        End If
    End Function

    ' ******************************************************************************************
    ' ** Read Address / Maximum / Minimum
    ' **
    ' ******************************************************************************************
    Public Function ReadAddress(ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadAddress
        ' On PI6000 files channel 3 has no settings block, so it returns Nothing. Every other
        ' device reads the Int16 at 47 + 30*(deviceNr-1).
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            Return Nothing
        Else
            Dim DevNr As Int16
            Seek(_FileNr, 47 + 30 * (deviceNr - 1))
            FileGet(_FileNr, DevNr)
            ' A negative value is returned as decimal text. A value of &HC0 (192) or more is
            ' returned as hex and passed with 2 to StringEx.InsertZeroToString, so 200 goes in as
            ' "C8". Any other value becomes two decimal digits, so 5 gives "05".
            Select Case DevNr
                Case Is < 0
                    Return CStr(DevNr)
                Case Is >= &HC0
                    Return StringEx.InsertZeroToString(Hex(DevNr), 2)
                Case Else
                    Return Format(DevNr, "00")
            End Select
        End If
    End Function
    Public Function ReadMaximum(ByVal deviceNr As Integer) As Single Implements Ii12Reader.ReadMaximum
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            ' Channel 3 of PI6000 files has no stored settings. Its range is 0 to 10000.
            Return 10000
        Else
            Dim oValue As Single
            ' The maximum is a Single at offset 22 of each 30-byte device block, so device 2 reads
            ' from offset 52.
            Seek(_FileNr, 22 + 30 * (deviceNr - 1))
            FileGet(_FileNr, oValue)
            Return oValue
        End If
    End Function
    Public Function ReadMinimum(ByVal deviceNr As Integer) As Single Implements Ii12Reader.ReadMinimum
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            Return 0
        Else
            Dim oValue As Single
            ' The minimum is the Single right after the maximum, at offset 26 of the device block.
            Seek(_FileNr, 26 + 30 * (deviceNr - 1))
            FileGet(_FileNr, oValue)
            Return oValue
        End If
    End Function

    ' ******************************************************************************************
    ' ** Read Name / SerialNr / T90 / TCL / Unit
    ' **
    ' ******************************************************************************************
    Public Function ReadName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadName
        Dim Result As String
        Dim lngPos As Long
        ' Names exist only in the Format5 trailer, so a file without one returns Nothing.
        If Readi12Format(devicesNrs, measurementCount) = FileFormat.Noformat Then Return Nothing
        ' VB's And evaluates both sides, so IsPI6000 runs for every device number. On PI6000 files
        ' devicesNrs becomes 2 before the trailer position is computed.
        If deviceNr = 3 And IsPI6000(devicesNrs) Then Return Nothing
        Result = Space(16)
        ' Device names are 16 characters each and start 6 bytes after the format field. For 2
        ' devices and 100 measurements, device 2's name starts at 2300 + 6 + 16 = 2322.
        lngPos = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        lngPos += 11
        lngPos += 6
        lngPos += 16 * (deviceNr - 1)
        Seek(_FileNr, lngPos)
        FileGet(_FileNr, Result)
        ' A name field holding only "E" is treated as having no name.
        If Trim(Result) = "E" Then
            Result = ""
        End If
        Result = Trim(Result)
        Return Result
    End Function
    Public Function ReadSerialNr(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadSerialNr
        Dim Result As String
        Dim lngPos As Long
        If Readi12Format(devicesNrs, measurementCount) = FileFormat.Noformat Then Return Nothing
        If deviceNr = 3 And IsPI6000(devicesNrs) Then Return Nothing
        Result = Space(5)
        lngPos = 100 + (devicesNrs * 11 * (measurementCount - 1)) + ((devicesNrs - 1) * 11)
        lngPos += 11
        lngPos += 6
        ' Serial numbers are 5 characters each and start after all devicesNrs names. With 2
        ' devices they begin at trailer + 6 + 32, so device 2's serial number is at trailer + 43.
        ' The text is returned without trimming.
        lngPos += 16 * devicesNrs
        lngPos += 5 * (deviceNr - 1)
        Seek(_FileNr, lngPos)
        FileGet(_FileNr, Result)
        Return Result
    End Function
    Public Function ReadT90(ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadT90
        Dim strValue As String
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            Return Nothing
        Else
            ' T90 is a 7-character text at offset 30 of the device block. Text that contains "s"
            ' is passed through Basics.ccComma before it is returned.
            strValue = Space(7)
            Seek(_FileNr, 30 + 30 * (deviceNr - 1))
            FileGet(_FileNr, strValue)
            If strValue.IndexOf("s") <> -1 Then
                strValue = Basics.ccComma(strValue)
            End If
            Return strValue
        End If
    End Function
    Public Function ReadTCL(ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadTCL
        Dim strValue As String
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            Return Nothing
        Else
            strValue = Space(7)
            ' TCL has the same 7-character layout, at offset 38, which leaves one unread byte
            ' after the T90 field.
            Seek(_FileNr, 38 + 30 * (deviceNr - 1))
            FileGet(_FileNr, strValue)
            If strValue.IndexOf("s") <> -1 Then
                strValue = Basics.ccComma(strValue)
            End If
            Return strValue
        End If
    End Function
    Public Function ReadUnit(ByVal deviceNr As Integer) As String Implements Ii12Reader.ReadUnit
        Dim ccPI6000 As Integer
        If deviceNr = 3 Then
            If IsPI6000() Then
                ccPI6000 = 1
            Else
                ccPI6000 = 0
            End If
        Else
            ccPI6000 = 0
        End If
        If ccPI6000 Then
            Return Nothing
        Else
            Dim strValue As String = Space(1)
            ' The unit is a single character at offset 46, just before the 2-byte address at 47.
            Seek(_FileNr, 46 + 30 * (deviceNr - 1))
            FileGet(_FileNr, strValue)
            Return strValue
        End If
    End Function

    ' ******************************************************************************************
    ' ** ReadSample(devicesNrs, deviceNr)
    ' **
    ' ******************************************************************************************
    Public Function ReadSample(ByVal devicesNrs As Integer, _
                               ByVal deviceNr As Integer, _
                               ByVal measuringNr As Double, _
                               Optional ByVal ccPI6000 As Boolean = True _
                              ) As i12SampleData Implements Ii12Reader.ReadSample
        Dim ptr As Int16
        Dim iLngPos As Long
        Dim strValue As String
        Dim ccAsc As Integer

        Dim HiResTemperature As Single
        Dim nDevNrOrg As Integer
        nDevNrOrg = deviceNr
        ' Both arguments go in ByRef. On PI6000 files devicesNrs becomes 2 and device 3 becomes 2,
        ' so channel 3 reads the second device's record. nDevNrOrg keeps the channel number that
        ' was asked for.
        Dim ccPI6000fRC As Boolean = IsPI6000(devicesNrs, deviceNr)
        ' Each record is 11 bytes: a status character (1), a Single temperature (4), an Integer
        ' date value (4) and an Int16 (2). For 2 devices, measurement 3, device 2, the position is
        ' 100 + 2*11*2 + 11 = 155.
        iLngPos = CLng(100 + (devicesNrs * 11 * (measuringNr - 1)) + ((deviceNr - 1) * 11))
        Seek(_FileNr, iLngPos)
        strValue = Space(1)
        FileGet(_FileNr, strValue)
        ' A status of "E" is stored as "0", so its Asc code is 48.
        If strValue = "E" Then
            strValue = "0"
        End If
        ' The following FileGet calls read on from the current position without a Seek, so the
        ' order temperature, date, Int16 must match the record layout.
        FileGet(_FileNr, HiResTemperature)
        Dim xDate As Integer
        FileGet(_FileNr, xDate)
        FileGet(_FileNr, ptr)
        ccAsc = Asc(strValue)
        ' SaveAs passes False to copy records unchanged. The viewer's default True rebuilds the
        ' PI6000 channels from the shared second record.
        If ccPI6000 Then
            If ccPI6000fRC Then
                Dim Channel1 As Boolean = (nDevNrOrg = 1)
                Dim Channel2 As Boolean = (nDevNrOrg = 2)
                Dim Channel3 As Boolean = (nDevNrOrg = 3)
                If Channel1 Then
                ElseIf Channel2 Then
                    ' Channel 2 keeps the record's temperature, and its Int16 is replaced by -2.
                    ptr = -2
                ElseIf Channel3 Then
                    ' Channel 3 takes its value from the Int16 in tenths, so a stored 8500 becomes
                    ' 850.0, and its Int16 is then set to -2.
                    HiResTemperature = (ptr / 10)
                    ptr = -2
                Else
                End If
            End If
        End If
        Return New i12SampleData(HiResTemperature, ccAsc, xDate, ptr)
    End Function

#End Region 'Read & Write

#Region "Overrides"

    Public Function ReadSampleArray() As i12SampleData()() Implements Ii12Reader.ReadSampleArray
        Return ReadSampleArray(ReadHeader)
    End Function
    Public Function ReadSampleArray(ByVal header As i12HeaderData) As i12SampleData()() Implements Ii12Reader.ReadSampleArray
        Return ReadSampleArray(header.DevicesNrs, header.Count)
    End Function
    Public Function ReadSampleArray(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As i12SampleData()() Implements Ii12Reader.ReadSampleArray
        Dim sampleDatas As New List(Of i12SampleData())
        ' The progress maximum is the number of measurements, and SetValue below is called once
        ' per channel with the 1-based measurement number.
        _ProgressData.SetMaximum(measurementCount)
        For measurementIndex = 0 To measurementCount - 1
            For channelIndex = 1 To devicesNrs
                ' Each channel's array is created the first time the loop reaches that channel and
                ' is sized for all measurements at once. The result is indexed
                ' [channel-1][measurement-1].
                If channelIndex > sampleDatas.Count Then
                    sampleDatas.Add(New i12SampleData() {})
                    Array.Resize(sampleDatas(channelIndex - 1), measurementCount)
                End If
                sampleDatas(channelIndex - 1)(measurementIndex) = ReadSample(devicesNrs, channelIndex, measurementIndex + 1)
                _ProgressData.SetValue(measurementIndex + 1, New i12ProgressData(channelIndex, sampleDatas(channelIndex - 1)(measurementIndex)))
            Next
        Next
        ReadSampleArray = sampleDatas.ToArray
        sampleDatas = Nothing
    End Function
    Public Function FormMeasuringTimeToShortTime(ByVal measuringTime As Integer) As String Implements Ii12Reader.FormMeasuringTimeToShortTime
        ' measuringTime is in milliseconds. Whole seconds divided by 86400 give a day fraction,
        ' which FromOADate turns into a time of day. For example, 3,723,500 ms becomes 3723 s and
        ' then 01:02:03.
        Return Date.FromOADate(Int(measuringTime / 1000) / 86400).ToLongTimeString
    End Function
    Public Function FormMeasuringTimeToShortDate(ByVal relativeDate As Integer) As String Implements Ii12Reader.FormMeasuringTimeToShortDate
        ' relativeDate counts whole days after the header start date, so 2 with a start of the 1st
        ' gives the 3rd.
        Return ReadStartDate.AddDays(relativeDate).ToShortDateString
    End Function
    Public Function FormMeasuringTimeToShortString(ByVal measuringTime As Integer) As String Implements Ii12Reader.FormMeasuringTimeToShortString
        ' Milliseconds become seconds with three decimals, so 1234 becomes "1.234", using the
        ' current culture's decimal separator.
        Return (measuringTime / 1000).ToString("0.000")
    End Function
    Public Function FormTemperatureToShortString(ByVal temperature As Single, ByVal unit As String) As String Implements Ii12Reader.FormTemperatureToShortString
        Return Pyrometry.Temperature.FromTemperatureToText(CStr(temperature), unit, "###0.00")
    End Function
    Public Function FormEmissivityToShortString(ByVal emissivity As Short) As String Implements Ii12Reader.FormEmissivityToShortString
        Return Pyrometry.Emissivity.FromEmissivityToText(emissivity)
    End Function

#End Region 'Overrides

#Region "Methods"

    ' ******************************************************************************************
    ' ** IsPI6000(intDeviceNr)
    ' **
    ' ******************************************************************************************
    Private Function IsPI6000(Optional ByRef devicesNrs As Integer = 0, Optional ByRef deviceNr As Integer = 0) As Boolean
        ' This check drives the channel folding in the Read methods: on PI6000 files the ByRef
        ' arguments are rewritten so that callers address only two stored devices.
        Dim Flag As Enums.i12Channel2Flag = ReadChannel2Flag()
        If Flag <> i12Channel2Flag.ccPI6000 Then
            Return False
        Else
            devicesNrs = 2
            If deviceNr = 3 Then deviceNr = 2
            Return True
        End If
    End Function

#End Region 'Methods

    ''' <summary>
    ''' Cached channel-2 flag of the open file. It is valid only while _ReadChannel2Flag_Initialized
    ''' is True, and Close clears that.
    ''' </summary>
    Dim _ReadChannel2Flag As Enums.i12Channel2Flag
    Dim _ReadChannel2Flag_Initialized As Boolean


    Public Function FromMeasuringtimeToDate(ByVal i12Header As i12HeaderData, ByVal i12SampleData As i12SampleData) As Date Implements Ii12Reader.FromMeasuringtimeToDate
        Return FromMeasuringtimeToDate(i12Header.StartDate, i12SampleData.MeasuringTime, i12SampleData.RelativeDate)
    End Function
    ''' <summary>
    ''' measuringTime is taken as milliseconds since midnight of the sample's day, counted relative
    ''' to startDate. The sample date is startDate plus relativeDate days plus the difference
    ''' between that time and the start time of day.
    ''' </summary>
    Public Function FromMeasuringtimeToDate(ByVal startDate As Date, ByVal measuringTime As Integer, ByVal relativeDate As Integer) As Date Implements Ii12Reader.FromMeasuringtimeToDate
        Dim Result As Date = startDate
        ' For a start of 10:00:00.000 this is 36,000,000 ms. A sample with relativeDate 0 and
        ' measuringTime 36,005,000 then lands 5 s after the start. A sample with relativeDate 1
        ' and measuringTime 1000 lands at 00:00:01 on the next day.
        Dim msecMeasuringStart As Integer = ((startDate.Hour * 60 * 60) + (startDate.Minute * 60) + startDate.Second) * 1000 + startDate.Millisecond
        msecMeasuringStart = measuringTime - msecMeasuringStart
        Result = Result.AddDays(relativeDate)
        Result = Result.AddMilliseconds(msecMeasuringStart)
        Return Result
    End Function

    ' ******************************************************************************************
    ' ** Save
    ' **
    ' ******************************************************************************************
    Public Sub SaveAs(ByVal fullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer) Implements Ii12Reader.SaveAs
        ' Works on the currently open file. The header built for the range is written first, and
        ' the measurements are then renumbered from 1 in the new file.
        If Not IsOpend Then Throw New System.Exception(String.Format("{0} failed because {1} is closed", MethodInfo.GetCurrentMethod.Name, GetType(i12Reader).Name))
        Using fileWriter As New Classes.i12Writer(fullFilename)
            Dim headerData = New i12HeaderData(Me, startSampleNr, endSampleNr)

            fileWriter.WriteHeader(headerData)
            _ProgressData.SetMaximum(headerData.Count)
            For measurementNr = startSampleNr To endSampleNr
                _ProgressData.SetValue(measurementNr - startSampleNr + 1)
                For channelNr = 1 To headerData.DevicesNrs
                    ' False keeps PI6000 records as stored, without the viewer's channel rebuild,
                    ' so the copied file keeps the original layout.
                    fileWriter.WriteSample(headerData.DevicesNrs, channelNr, measurementNr - startSampleNr + 1, ReadSample(headerData.DevicesNrs, channelNr, measurementNr, False))
                Next
            Next
        End Using
    End Sub
    Public Sub SaveAs(ByVal fullFilename As String) Implements Ii12Reader.SaveAs
        If Not IsOpend Then Throw New System.Exception(String.Format("{0} failed because {1} is closed", MethodInfo.GetCurrentMethod.Name, GetType(i12Reader).Name))
        ' CopyFile without overwrite throws if the target already exists.
        My.Computer.FileSystem.CopyFile(_TempFullFilename, fullFilename)
    End Sub

#Region "IPointStreamReader"

    ''' <summary>
    ''' Shared by ReadSampleArray and SaveAs for progress reporting. SaveStreamAsFile swaps it out
    ''' for a caller's instance for the duration of one save.
    ''' </summary>
    Private _ProgressData As New ProgressData
    ReadOnly Property ProgressData As ProgressData Implements Ii12Reader.ProgressData
        Get
            Return _ProgressData
        End Get
    End Property
    Private Sub OpenStreamReader(ByVal sender As IOsiControl, ByVal fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        Open(fullFilename)
    End Sub
    Private Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        Close()
    End Sub
    Private Sub ReadStreamHeader(sender As IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader
        ' ReadHeader must come first because GetStateUnique and ReadStreamSample later read
        ' _Viewer_i12Header.
        _Viewer_i12Header = ReadHeader()
        If _Viewer_i12Header Is Nothing Then Exit Sub
        With _Viewer_i12Header
            channelCount = .DevicesNrs
            samplesCount = .Count
            Dim first = ReadSample(.DevicesNrs, 1, 1)
            Dim last = ReadSample(.DevicesNrs, .DevicesNrs, .Count)
            startDate = .StartDate
            ' The end date comes from the last record's measuring time, not from the stored end
            ' date at offset 14.
            endDate = last.MeasuringTimeToSamplingDate(.StartDate)
            Dim rangeY() As RangeF = Nothing
            Array.Resize(rangeY, .DevicesNrs)
            Dim rangeYUnit() As String = Nothing
            Array.Resize(rangeYUnit, .DevicesNrs)
            Dim rangeYName() As String = Nothing
            Array.Resize(rangeYName, .DevicesNrs)
            Dim uniqueStates() As UniqueState = Nothing
            Array.Resize(uniqueStates, .DevicesNrs)
            ' Array.Resize on Nothing creates a new array, so the ranges of the previous file are
            ' replaced and not merged.
            _RangeArray = Nothing
            Array.Resize(_RangeArray, .DevicesNrs)
            For deviceNr = 1 To .DevicesNrs
                Dim range As Structures.RangeF
                range.Max = .Maximum(deviceNr)
                range.Min = .Minimum(deviceNr)
                ' The unspread limits are stored before spreading, so the grid shows the stored
                ' Min and Max while the plot range gets a margin.
                _RangeArray(deviceNr - 1) = range
                ' A zero span, as for equal stored limits, is spread by a fixed 5. Otherwise the
                ' spread is 10% of the span, so 0..1000 is spread by 100. _RangeArray keeps
                ' the unspread values for the grid.
                If range.Diff = 0 Then
                    range = range.Spread(5)
                Else
                    range = range.Spread(range.Diff * 0.1)
                End If
                rangeY(deviceNr - 1).Min = range.Min
                rangeY(deviceNr - 1).Max = range.Max
                rangeYUnit(deviceNr - 1) = .Unit(deviceNr)
                rangeYName(deviceNr - 1) = .Name(deviceNr)
                uniqueStates(deviceNr - 1) = CInt(GetStateUnique(deviceNr))
            Next
            rangeYarray = rangeY
            rangeYunitArray = rangeYUnit
            rangeYnameArray = rangeYName

            ' Each channel gets a new empty list. ReadStreamSample appends to these lists, so this
            ' header call must come before any sample is read.
            Array.Resize(_SampleCollection, channelCount)
            For ixChannel = 0 To channelCount - 1
                _SampleCollection(ixChannel) = New List(Of i12SampleData)
            Next

            uniqueArray = uniqueStates
            Dim flags As New List(Of OsiFlagData())
            For deviceNr = 1 To channelCount
                ' Every channel gets its own array copied from Pyrometry.Temperature.FlagData.
                flags.Add(CType(Pyrometry.Temperature.FlagData, List(Of OsiFlagData)).ToArray)
            Next
            flagArray = flags.ToArray
        End With
    End Sub
    Protected Overridable Function GetStateUnique(ByVal deviceNr As Integer) As Boolean
        ' Channel 1 is never marked unique. For AVR and SLU files every channel from 2 up is
        ' unique, and for PI6000 files only channel 3 is.
        If deviceNr <= 1 Then Return False
        Select Case CInt(_Viewer_i12Header.Channel2Flag)
            Case i12Channel2Flag.ccAVR, i12Channel2Flag.ccSLU
                Return True
            Case i12Channel2Flag.ccPI6000
                Return (deviceNr = 3)
            Case Else
                Return False
        End Select
    End Function

    Private _SampleCollection() As List(Of i12SampleData)
    Private _Viewer_i12Header As i12HeaderData
    Private _Viewer_i12Sample As i12SampleData
    Private Sub ReadStreamSample(sender As IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        ' Reads with the PI6000 rebuild, so channel 3 of those files shows the value derived from
        ' the Int16.
        _Viewer_i12Sample = ReadSample(_Viewer_i12Header.DevicesNrs, channelNr, sampleNr, True)
        If _Viewer_i12Sample Is Nothing Then Exit Sub
        sampleDate = _Viewer_i12Sample.MeasuringTimeToSamplingDate(_Viewer_i12Header.StartDate)
        sampleValue = _Viewer_i12Sample.Temperature
        ' The sample goes into its channel's list at the next position. SetStateDataGridViewCells
        ' looks samples up by SampleNr-1, so samples must be read in order from 1 with no gaps for
        ' those indices to match.
        _SampleCollection(channelNr - 1).Add(_Viewer_i12Sample)
    End Sub

    Protected Overridable ReadOnly Property FileExtention As String Implements IPointStreamReader.FileExtention
        Get
            Return ".i12"
        End Get
    End Property
    Protected Overridable ReadOnly Property FileExtentionDescription As String Implements IPointStreamReader.FileExtentionDescription
        Get
            Return "InfraWin file"
        End Get
    End Property

    ' The i12 reader writes files only through SaveStreamAsFile (a range of an open file).
    Private Sub OpenStreamWriter(ByVal sender As IOsiControl, ByVal fullFilename As String) Implements IPointStreamWriter.OpenStreamWriter
        Throw New NotSupportedException
    End Sub
    Private Sub CloseStreamWriter() Implements IPointStreamWriter.CloseStreamWriter
        Throw New NotSupportedException
    End Sub
    Private Sub WriteStreamHeader(ByVal sender As IOsiControl, ByVal openData As OsiOpenData, ByVal samplesCount As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
        Throw New NotSupportedException
    End Sub
    Private Sub WriteStreamHeader(ByVal sender As IOsiControl, ByVal channelCount As Integer, ByVal samplesCount As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal rangeYarray() As RangeF, ByVal rangeYunitArray() As String, ByVal rangeYnameArray() As String, ByVal penArray() As Pen, ByVal uniqueArray() As UniqueState, ByVal flagArray()() As OsiFlagData, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
        Throw New NotSupportedException
    End Sub
    Private Sub WriteStreamSample(ByVal sender As IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Integer, ByVal sampleValue As Single, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamSample
        Throw New NotSupportedException
    End Sub
    Private Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As ProgressData) Implements IPointStreamWriter.SaveStreamAsFile
        ' Opens and closes the source only if nothing is open yet. An already open reader saves
        ' from its current file, whatever sourceFullFilename says.
        Dim wasOpend = IsOpend
        Dim myProgressData = _ProgressData
        Try
            _ProgressData = progressData
            If Not wasOpend Then Open(sourceFullFilename)
            SaveAs(targetFullFilename, startSampleNr, endSampleNr)
        Finally
            If Not wasOpend Then Close()
            ' The Finally restores the reader's own progress data and open state even if SaveAs
            ' throws.
            _ProgressData = myProgressData
        End Try
    End Sub

#End Region

#Region "Interface IPointStreamInfo"

    Public Sub SetStateDataGridViewColumns(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal language As ILanguage) Implements IPointStreamInfo.SetStateDataGridViewColumns
        Dim myColumnIndex As Integer
        Dim MaxText As String = "Max", MinText As String = "Min", EmiText As String = "Emi"
        If Not language Is Nothing Then
            MaxText = language.Get(Enums.Translate.ccMax, MaxText)
            MinText = language.Get(Enums.Translate.ccMin, MinText)
            EmiText = language.Get(Enums.Translate.ccEmissivity, EmiText)
        End If
        With dataGridView.Columns
            ' insert min/max values
            myColumnIndex = .IndexOf(.Item(specialColumnName.SampleValue))
            If myColumnIndex > -1 Then
                myColumnIndex += 1
                Dim column As New DataGridViewColumn(New DataGridViewTextBoxCell)
                column.Name = "Max"
                column.HeaderText = MaxText
                .Insert(myColumnIndex, column)
                column = New DataGridViewColumn(New DataGridViewTextBoxCell)
                column.Name = "Min"
                column.HeaderText = MinText
                .Insert(myColumnIndex, column)
            End If
            ' append Emi
            .Add("Emi", EmiText)
            ' Widths are set only for columns that were actually added, because Item("Min") is
            ' valid only after the insert.
            If myColumnIndex > -1 Then
                .Item("Min").Width = 60
                .Item("Max").Width = 60
            End If
            .Item("Emi").Width = 60
        End With
    End Sub

    Dim _RangeArray() As RangeF
    Public Sub SetStateDataGridViewRows(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData) Implements IPointStreamInfo.SetStateDataGridViewRows
        ' init datagridview channels
        Dim ccChannel As Integer = 0
        For Each channelRow As DataGridViewRow In dataGridView.Rows
            ' Clears the extra cells of every row. Min and Max are touched only if
            ' SetStateDataGridViewColumns added them.
            channelRow.Cells("Emi").Value = ""
            If dataGridView.Columns.Contains("Min") Then channelRow.Cells("Min").Value = ""
            If dataGridView.Columns.Contains("Max") Then channelRow.Cells("Max").Value = ""
            ccChannel += 1
        Next
    End Sub
    Public Sub SetStateDataGridViewCells(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal channelRow As DataGridViewRow, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData, ByVal samplePresented As Boolean, ByVal sampleData As Structures.PointStreamReaderSampleData) Implements IPointStreamInfo.SetStateDataGridViewCells
        If channelRow Is Nothing Then Exit Sub
        If Not samplePresented Then
            ' A "-" marks a row with no sample at the current position.
            channelRow.Cells("Emi").Value = "-"
            If dataGridView.Columns.Contains("Min") Then channelRow.Cells("Min").Value = "-"
            If dataGridView.Columns.Contains("Max") Then channelRow.Cells("Max").Value = "-"
        Else
            ' Uses the sample that ReadStreamSample cached at position SampleNr-1 of the channel's
            ' list, and the unspread limits that ReadStreamHeader kept in _RangeArray, formatted
            ' with two decimals.
            With _SampleCollection(sampleData.ChannelNr - 1)(sampleData.SampleNr - 1)
                channelRow.Cells("Emi").Value = .EmissivityText
                If dataGridView.Columns.Contains("Min") Then channelRow.Cells("Min").Value = _RangeArray(sampleData.ChannelNr - 1).Min.ToString("0.00")
                If dataGridView.Columns.Contains("Max") Then channelRow.Cells("Max").Value = _RangeArray(sampleData.ChannelNr - 1).Max.ToString("0.00")
            End With
        End If
    End Sub

#End Region

End Class
