' Declares the writing counterpart of Ii12Reader. A caller opens a target file, writes the header
' at once or field by field, writes samples one at a time, then closes the file. Most field
' writers take the same arguments as their reader twin plus the value to store.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Namespace INTERFACEs
    Public Interface Ii12Writer

        Sub Open(ByVal fullFilename As String)
        Sub Close()
        ReadOnly Property IsOpend() As Boolean

        'Methods
        Sub WriteHeader(ByVal header As i12HeaderData)

        ''' <summary>
        ''' Device numbers and the channel-2 flag are written in one call, while Ii12Reader reads
        ''' them separately; the flag written is read back through Channel2Flag.
        ''' </summary>
        Sub WriteDevicesNrs(ByVal devicesNrs As String, ByVal channel2Flag As i12Channel2Flag)
        ReadOnly Property Channel2Flag() As i12Channel2Flag
        Sub WriteCount(ByVal count As Integer)
        Sub WriteStartDate(ByVal startDate As Date)
        Sub WriteEndDate(ByVal endDate As Date)
        Sub Writei12Format(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal i12Format As FileFormat)
        Sub WriteT90(ByVal deviceNr As Integer, ByVal t90 As String)
        Sub WriteTCL(ByVal deviceNr As Integer, ByVal tCL As String)
        Sub WriteUnit(ByVal deviceNr As Integer, ByVal unit As String)
        Sub WriteName(ByVal devicesNrs As Integer, ByVal measurementCount As Integer, ByVal deviceNr As Integer, ByVal name As String)
        Sub WriteSerialNr(ByVal devicesNrs As Integer, ByVal MeasurementCount As Integer, ByVal deviceNr As Integer, ByVal serialNr As String)
        Sub WriteAddress(ByVal deviceNr As Integer, ByVal address As String)
        Sub WriteMaximum(ByVal deviceNr As Integer, ByVal maximum As Single)
        Sub WriteMinimum(ByVal deviceNr As Integer, ByVal minimum As Single)

        ''' <summary>
        ''' Unlike ReadSample it has no cc flag, and the whole sample is passed as i12SampleData.
        ''' </summary>
        Sub WriteSample(ByVal devicesNrs As Integer, ByVal deviceNr As Integer, ByVal measuringNr As Double, ByVal sampleData As i12SampleData)
    End Interface
End Namespace
