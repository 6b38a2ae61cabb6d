' Declares the write side of a point-stream file, shaped like IPointStreamReader. A writer is
' opened for a calling control and a path, a header is written, samples are written one channel
' and sample number at a time, and then it is closed. SaveStreamAsFile takes source and target
' paths, start and end sample numbers and a ProgressData object.
Namespace INTERFACEs

    Public Interface IPointStreamWriter
        'Write:
        Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As Classes.ProgressData)

        'sub SaveToFileAsync begin
        'On this layer exists e.g. a devide setting with a bitmap with openning the file!

        Sub OpenStreamWriter(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String)

        Sub CloseStreamWriter()

        ''' <summary>
        ''' This overload takes the header channel layout as one OsiOpenData object. The next
        ''' overload takes it as the same separate arrays that IPointStreamReader.ReadStreamHeader
        ''' returns.
        ''' </summary>
        Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal openData As Classes.OsiOpenData, _
                              ByVal samplesCount As Integer, _
                              ByVal startDate As Date, _
                              ByVal endDate As Date, _
                              ByVal ParamArray attachedValueArray() As Object)

        ''' <summary>
        ''' Here every argument is ByVal, unlike the ByRef arguments of the reader's header call.
        ''' </summary>
        Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal channelCount As Integer, _
                             ByVal samplesCount As Integer, _
                             ByVal startDate As Date, _
                             ByVal endDate As Date, _
                             ByVal rangeYarray() As Structures.RangeF, _
                             ByVal rangeYunitArray() As String, _
                             ByVal rangeYnameArray() As String, _
                             ByVal penArray() As Drawing.Pen, _
                             ByVal uniqueArray() As Enums.UniqueState, _
                             ByVal flagArray()() As Classes.OsiFlagData, _
                             ByVal ParamArray attachedValueArray() As Object)


        ''' <summary>
        ''' attachedValueArray is a ParamArray, so callers may pass extra values inline or none.
        ''' With none, the implementer receives an empty array.
        ''' </summary>
        Sub WriteStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Integer, ByVal sampleValue As Single, ByVal ParamArray attachedValueArray() As Object)

        'Sub SaveToFileAsync end
        'On this layer exists e.g. a devide setting with a bitmap with closing the file!

    End Interface

End Namespace
