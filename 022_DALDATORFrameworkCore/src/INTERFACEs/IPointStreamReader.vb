' Declares the read side of a point-stream file. A reader is opened for a calling control and a
' path, then the header is read, then single samples are read by channel and sample number, and
' then it is closed. FileExtention and its description name the file type the reader handles.
Namespace INTERFACEs

    Public Interface IPointStreamReader

        'Read:
        Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String)

        ''' <summary>
        ''' Every header value comes back through a ByRef argument. The per-channel arrays and the
        ''' jagged flag array can therefore be replaced by the implementer, not only filled.
        ''' </summary>
        Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, _
                             ByRef channelCount As Integer, _
                             ByRef samplesCount As Integer, _
                             ByRef startDate As Date, _
                             ByRef endDate As Date, _
                             ByRef rangeYarray() As Structures.RangeF, _
                             ByRef rangeYunitArray() As String, _
                             ByRef rangeYnameArray() As String, _
                             ByRef penArray() As Drawing.Pen, _
                             ByRef uniqueArray() As Enums.UniqueState, _
                             ByRef flagArray()() As Classes.OsiFlagData, _
                             ByRef attachedValueArray() As Object)

        ''' <summary>
        ''' One call yields one date and one value through ByRef. A pass over every sample takes
        ''' channelCount times samplesCount calls, for example 300 calls for 3 channels of 100
        ''' samples.
        ''' </summary>
        Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, _
                             ByVal channelNr As Integer, _
                             ByVal sampleNr As Integer, _
                             ByRef sampleDate As Date, _
                             ByRef sampleValue As Single, _
                             ByRef attachedValueArray() As Object)

        Sub CloseStreamReader()

        ReadOnly Property FileExtention() As String
        ReadOnly Property FileExtentionDescription() As String
    End Interface

End Namespace
