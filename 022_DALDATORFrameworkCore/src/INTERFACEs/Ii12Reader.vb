' Reader for i12 measurement files. It opens a file, reads header values and per-device fields,
' and reads single samples or the whole sample set. It also formats times, temperatures and
' emissivity as short strings, converts measuring times to dates, and saves the whole file or a
' sample range to another file.
Namespace INTERFACEs

    Public Interface Ii12Reader

        Sub Open(ByVal fullFilename As String)
        Sub Close()
        ''' <summary>
        ''' IsOpend lets callers check state between Open and Close before using the read members.
        ''' </summary>
        ReadOnly Property IsOpend() As Boolean
        Function ReadHeader() As Classes.i12HeaderData
        Function ReadDevicesNrs() As String
        Function ReadChannel2Flag() As Enums.i12Channel2Flag
        Function ReadCount() As Integer
        Function ReadStartDate() As Date
        Function ReadEndDate() As Date
        ''' <summary>
        ''' The format, name and serial number reads take the device count and measurement count.
        ''' T90, TCL, unit, address, maximum and minimum take only the device number.
        ''' </summary>
        Function Readi12Format(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer) As Enums.FileFormat
        Function ReadT90(ByVal deviceNr As Integer) As String
        Function ReadTCL(ByVal deviceNr As Integer) As String
        Function ReadUnit(ByVal deviceNr As Integer) As String
        Function ReadName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String
        Function ReadSerialNr(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal deviceNr As Integer) As String
        Function ReadAddress(ByVal deviceNr As Integer) As String
        Function ReadMaximum(ByVal deviceNr As Integer) As Single
        Function ReadMinimum(ByVal deviceNr As Integer) As Single
        ''' <summary>
        ''' measuringNr is a Double even though the counts are Integer; cc is optional and defaults
        ''' to True.
        ''' </summary>
        Function ReadSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, Optional ByVal cc As Boolean = True) As Classes.i12SampleData
        ''' <summary>
        ''' Sample arrays are jagged, one inner array per outer index. The overloads take nothing, a
        ''' header, or explicit device and measurement counts.
        ''' </summary>
        Function ReadSampleArray() As Classes.i12SampleData()()
        Function ReadSampleArray(ByVal header As Classes.i12HeaderData) As Classes.i12SampleData()()
        Function ReadSampleArray(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As Classes.i12SampleData()()
        Function FormMeasuringTimeToShortTime(ByVal measuringTime As Integer) As String
        Function FormMeasuringTimeToShortDate(ByVal relativeDate As Integer) As String
        Function FormMeasuringTimeToShortString(ByVal measuringTime As Integer) As String
        Function FormTemperatureToShortString(ByVal temperature As Single, ByVal Unit As String) As String
        Function FormEmissivityToShortString(ByVal emissivity As Short) As String
        Function FromMeasuringtimeToDate(ByVal startDate As Date, ByVal measuringTime As Integer, ByVal relativeDate As Integer) As Date
        Function FromMeasuringtimeToDate(ByVal i12Header As Classes.i12HeaderData, ByVal i12SampleData As Classes.i12SampleData) As Date
        Sub SaveAs(ByVal fullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer)
        Sub SaveAs(ByVal fullFilename As String)
        ReadOnly Property ProgressData() As Classes.ProgressData

    End Interface

End Namespace
