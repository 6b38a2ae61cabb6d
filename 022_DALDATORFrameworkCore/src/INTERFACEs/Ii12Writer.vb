' Writer counterpart of Ii12Reader: open a file, write the header or its single fields, per-device
' settings and samples, then close it.
Namespace INTERFACEs

    Public Interface Ii12Writer

        Sub Open(ByVal fullFilename As String)
        Sub Close()
        ReadOnly Property IsOpend() As Boolean
        Sub WriteHeader(ByVal header As Classes.i12HeaderData)
        ''' <summary>
        ''' The device numbers and the channel-2 flag go in one call, and Channel2Flag exposes that
        ''' flag as a read-only property.
        ''' </summary>
        Sub WriteDevicesNrs(ByVal devicesNrs As String, ByVal channel2Flag As Enums.i12Channel2Flag)
        ReadOnly Property Channel2Flag() As Enums.i12Channel2Flag
        Sub WriteCount(ByVal count As Integer)
        Sub WriteStartDate(ByVal startDate As Date)
        Sub WriteEndDate(ByVal endDate As Date)
        Sub Writei12Format(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal i12Format As Enums.FileFormat)
        Sub WriteT90(ByVal deviceNr As Integer, ByVal t90 As String)
        Sub WriteTCL(ByVal deviceNr As Integer, ByVal tCL As String)
        Sub WriteUnit(ByVal deviceNr As Integer, ByVal unit As String)
        ''' <summary>
        ''' As in the reader, the name and serial number writes take the device and measurement
        ''' counts as well as the device number, and so does Writei12Format.
        ''' </summary>
        Sub WriteName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer, ByVal name As String)
        Sub WriteSerialNr(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal deviceNr As Integer, ByVal serialNr As String)
        Sub WriteAddress(ByVal deviceNr As Integer, ByVal address As String)
        Sub WriteMaximum(ByVal deviceNr As Integer, ByVal maximum As Single)
        Sub WriteMinimum(ByVal deviceNr As Integer, ByVal minimum As Single)
        ''' <summary>
        ''' Sample writes use the same devicesNrs, deviceNr and Double measuringNr arguments as
        ''' ReadSample.
        ''' </summary>
        Sub WriteSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, ByVal sampleData As Classes.i12SampleData)

    End Interface

End Namespace
