' Declares a reader for i12 measurement files. A caller opens a file, reads the header or single
' fields, reads samples one at a time or as a jagged i12SampleData array, converts measuring times
' into dates and short strings, saves all or part of the file under a new name, then closes it.
' ReadDevicesNrs returns a String while the later readers take devicesNrs as an Integer, so the
' caller converts between them.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Namespace INTERFACEs
    Public Interface Ii12Reader
        Sub Open(ByVal fullFilename As String)
        Sub Close()
        ReadOnly Property IsOpend() As Boolean

        Function ReadHeader() As i12HeaderData

        Function ReadDevicesNrs() As String
        Function ReadChannel2Flag() As i12Channel2Flag
        Function ReadCount() As Integer
        Function ReadStartDate() As Date
        Function ReadEndDate() As Date
        ''' <summary>
        ''' Readi12Format, ReadName and ReadSerialNr need both the device count and the measurement
        ''' count; the other per-device readers need only deviceNr.
        ''' </summary>
        Function Readi12Format(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer) As FileFormat
        Function ReadT90(ByVal deviceNr As Integer) As String
        Function ReadTCL(ByVal deviceNr As Integer) As String
        Function ReadUnit(ByVal deviceNr As Integer) As String
        Function ReadName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer) As String
        Function ReadSerialNr(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal deviceNr As Integer) As String
        Function ReadAddress(ByVal deviceNr As Integer) As String
        Function ReadMaximum(ByVal deviceNr As Integer) As Single
        Function ReadMinimum(ByVal deviceNr As Integer) As Single

        ''' <summary>
        ''' measuringNr is typed Double, unlike the Integer counts, and cc defaults to True.
        ''' </summary>
        Function ReadSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, Optional ByVal cc As Boolean = True) As i12SampleData

        'Methods
        Function ReadSampleArray() As i12SampleData()()
        ''' <summary>
        ''' Three overloads: no arguments, a header already read by ReadHeader, or explicit device
        ''' and measurement counts.
        ''' </summary>
        Function ReadSampleArray(ByVal header As i12HeaderData) As i12SampleData()()
        Function ReadSampleArray(ByVal devicesNrs As Integer, ByVal measurementCount As Integer) As i12SampleData()()

        'Format Methods()
        Function FormMeasuringTimeToShortTime(ByVal measuringTime As Integer) As String
        Function FormMeasuringTimeToShortDate(ByVal relativeDate As Integer) As String
        Function FormMeasuringTimeToShortString(ByVal measuringTime As Integer) As String
        Function FormTemperatureToShortString(ByVal temperature As Single, ByVal Unit As String) As String
        Function FormEmissivityToShortString(ByVal emissivity As Short) As String

        'Methods
        Function FromMeasuringtimeToDate(ByVal startDate As Date, ByVal measuringTime As Integer, ByVal relativeDate As Integer) As Date
        ''' <summary>
        ''' Takes the header and a sample in place of the separate start date, measuring time and
        ''' relative date of the first overload.
        ''' </summary>
        Function FromMeasuringtimeToDate(ByVal i12Header As i12HeaderData, ByVal i12SampleData As i12SampleData) As Date

        ''' <summary>
        ''' One overload takes start and end sample numbers; the other takes only the target file
        ''' name.
        ''' </summary>
        Sub SaveAs(ByVal fullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer)
        Sub SaveAs(ByVal fullFilename As String)

        ReadOnly Property ProgressData() As ProgressData
    End Interface
End Namespace
