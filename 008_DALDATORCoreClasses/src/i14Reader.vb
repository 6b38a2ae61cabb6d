' Serves generated test data from memory instead of a file. ReadStreamHeader fills ten channels of
' ten points from a repeating value table, and ReadStreamSample returns stored points by 1-based
' channel and sample number, so the header must be read first. The reader members are private and
' reachable only through the interfaces. Open and close do nothing, and every writer member throws
' NotImplementedException.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Helper

Public Class i14Reader
    Implements IPointStreamReader, IPointStreamWriter
    ''' <summary>
    ''' Range reported for each channel, added once per channel to the header's range array.
    ''' </summary>
    Private _Range As RangeF
    ''' <summary>
    ''' One list of points per channel, indexed by channelNr - 1, with each list indexed by sampleNr
    ''' - 1.
    ''' </summary>
    Private _measurementPoints() As List(Of measurementPoint)

#Region "IPointStreamReader"
    Private Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        Return
    End Sub

    Private Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        Return
    End Sub

    Private Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, _
                                 ByRef startDate As Date, ByRef endDate As Date, _
                                 ByRef rangeYarray() As RangeF, _
                                 ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, _
                                 ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, _
                                 ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader
        channelCount = 10
        samplesCount = 10

        ' Taken before any point is generated, so it is earlier than the first point's time.
        startDate = Now

        ' A fresh array drops any lists filled by an earlier call, so each read starts empty.
        ReDim _measurementPoints(channelCount - 1)
        Dim testData() As Single = {-100, -50, 0, 50, 100, 0}
        Dim testDataIndex As Integer = 0
        Dim rangeYs As New List(Of RangeF)
        ' Each sample gives every channel a point, so values run across channels: sample 1 gives
        ' channels 1 to 6 the values -100, -50, 0, 50, 100, 0, and channel 7 starts again at -100.
        For sampleIndex As Integer = 1 To samplesCount
            For channelIndex As Integer = 1 To channelCount
                ' A list is created only on the first sample pass, which is also when that
                ' channel's range is added, giving ten ranges.
                If _measurementPoints(channelIndex - 1) Is Nothing Then
                    _measurementPoints(channelIndex - 1) = New List(Of measurementPoint)
                    rangeYs.Add(_Range)
                End If
                _measurementPoints(channelIndex - 1).Add(New measurementPoint(testData(testDataIndex), Now))
                testDataIndex += 1
                ' The index wraps back to 0 when it reaches the table length of 6.
                If testDataIndex + 1 > testData.Length Then
                    testDataIndex = 0
                End If
                ' The 10 ms pause gives each point a later timestamp than the one before, so
                ' endDate, taken from the last channel's last point, is the latest point
                ' generated.
                Threading.Thread.Sleep(10)
            Next
        Next

        'ranges 
        endDate = _measurementPoints(channelCount - 1)(samplesCount - 1).Date
        rangeYarray = rangeYs.ToArray

    End Sub

    Private Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        Dim measurePoint As measurementPoint
        ' Both numbers are 1-based; a number outside 1 to 10, or a call before the header read,
        ' throws.
        measurePoint = _measurementPoints(channelNr - 1)(sampleNr - 1)
        sampleValue = measurePoint.Value
        sampleDate = measurePoint.Date
    End Sub
#End Region

#Region "IPointStreamWriter"
    Private Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As ProgressData) Implements IPointStreamWriter.SaveStreamAsFile
        Throw New NotImplementedException
    End Sub

    Public Sub CloseStreamWriter() Implements IPointStreamWriter.CloseStreamWriter
        Throw New NotImplementedException
    End Sub

    Public Sub OpenStreamWriter(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements IPointStreamWriter.OpenStreamWriter
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' The attribute makes the debugger step over this member.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub WriteStreamHeader(ByVal sender As IOsiControl, ByVal openData As OsiOpenData, ByVal samplesCount As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
        Throw New NotImplementedException()
    End Sub

    Public Sub WriteStreamHeader(ByVal sender As IOsiControl, ByVal channelCount As Integer, ByVal samplesCount As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal rangeYarray() As RangeF, ByVal rangeYunitArray() As String, ByVal rangeYnameArray() As String, ByVal penArray() As System.Drawing.Pen, ByVal uniqueArray() As Enums.UniqueState, ByVal flagArray()() As OsiFlagData, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
        Throw New NotImplementedException()
    End Sub

    Public Sub WriteStreamSample(ByVal sender As IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Integer, ByVal sampleValue As Single, ByVal ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamSample
        Throw New NotImplementedException()
    End Sub

    Private ReadOnly Property FileExtention() As String Implements IPointStreamReader.FileExtention
        Get
            Return ".i14"
        End Get
    End Property

    Private ReadOnly Property FileExtentionDescription() As String Implements IPointStreamReader.FileExtentionDescription
        Get
            Return "InfraWin new binary file"
        End Get
    End Property

#End Region

End Class
