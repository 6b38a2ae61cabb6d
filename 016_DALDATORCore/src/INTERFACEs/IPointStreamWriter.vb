' Writes point streams. SaveStreamAsFile copies a sample range from a source file to a target file
' and reports through ProgressData. The other members open and close a stream writer for a control
' and write a header and samples to it.
Namespace INTERFACEs
Public Interface IPointStreamWriter

    Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As Classes.ProgressData)

    Sub OpenStreamWriter(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String)
    Sub CloseStreamWriter()

    Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal openData As Classes.OsiOpenData, ByVal samplesCount As Integer, ByVal startDate As DateTime, endDate As DateTime, ByVal ParamArray attachedValueArray() As Object)
    ''' <summary>
    ''' This header overload gives per-channel arrays for Y range, unit, name, pen, unique state and
    ''' flags, where the other overload takes an OsiOpenData instead. Both accept trailing attached
    ''' values.
    ''' </summary>
    Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal channelCount As Integer, ByVal samplesCount As Integer, ByVal startDate As DateTime, endDate As DateTime, ByVal rangeYarray() As Structures.RangeF, ByVal rangeYunitArray() As String, ByVal rangeYnameArray() As String, ByVal penArray() As Pen, ByVal uniqueArray() As Enums.UniqueState, ByVal flagArray()() As Classes.OsiFlagData, ByVal ParamArray attachedValueArray() As Object)
    ''' <summary>
    ''' Each sample is addressed by channel and sample number, with its date as Int32 and its value
    ''' as Single.
    ''' </summary>
    Sub WriteStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Int32, ByVal sampleValue As Single, ByVal ParamArray attachedValueArray() As Object)
End Interface
End Namespace
