' Stores a multi-channel sample stream in a line-based text file: a header of counted sections,
' with every line padded to one width, followed by one ';'-separated line per sample and channel.
' PointStreamViewerDataLogger turns the viewer's ranges, pens, unique states, flags and dates into
' header strings and back. It delegates the file access to DataLoggerReader and DataLoggerWriter,
' and keeps the start date and sample counts that the header and sample calls share. The reader
' reads samples strictly in file order, so callers open, read the header, then request samples
' sample by sample and channel by channel. The writer writes its header before the samples to
' reserve space and may rewrite it in place afterwards, which SaveStreamAsFile uses to copy a
' sample range into a new file. DataLoggerWriter_ repeats the writer's logic but opens its file
' through a FileStream.
Imports System.Runtime.Serialization

Partial Public Class PointStreamViewerDataLogger
    Implements INTERFACEs.IPointStreamWriter
    Implements INTERFACEs.IPointStreamReader
    Implements INTERFACEs.IPointStreamDataLogger

    'READ
    Friend _dataLoggerReader As DataLoggerReader

    ''' <summary>
    ''' Start date of the header last read; ReadStreamSample adds each sample's millisecond offset
    ''' to it.
    ''' </summary>
    Friend _rangeXstartDate As DateTime

    ''' <summary>
    ''' Samples count from the header last read; stays 0 until ReadStreamHeader has run.
    ''' </summary>
    Friend _readerSampleCount As Integer

    ''' <summary>
    ''' Separator between the fields of a sample line and between the flags packed into one header
    ''' entry.
    ''' </summary>
    Friend Const _splittChar As String = ";"
    Friend Const _writeSampleformat As String = "{0};{1};{2};{3}"

#Region "IPointStreamViewerDataLoggerReader"
    ''' <summary>
    ''' Opening the file at once positions the reader at the first line; sender is not used.
    ''' </summary>
    Public Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader
        ' Any reader already held is replaced without being closed.
        _dataLoggerReader = New DataLoggerReader(fullFilename)
    End Sub

    ''' <summary>
    ''' Does nothing when no reader is open, so it can be called again after the reader is closed.
    ''' </summary>
    Public Sub CloseStreamReader() Implements INTERFACEs.IPointStreamReader.CloseStreamReader
        If _dataLoggerReader Is Nothing Then
            Exit Sub
        End If
        _dataLoggerReader.Close()
        _dataLoggerReader.Dispose()
        _dataLoggerReader = Nothing
    End Sub

    ''' <summary>
    ''' Reads the header sections back in the order WriteStreamHeader writes them and keeps the
    ''' start date that turns sample offsets into dates; must run before ReadStreamSample.
    ''' </summary>
    Public Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamHeader
        ' Each element is one section's entries in write order: 0 channel count, 1 samples count,
        ' 2 start ticks, 3 end ticks, 4 and 5 range min and max, 6 unit, 7 name, 8 pen ARGB, 9
        ' unique state, then optional attached values and four flag sections. The writer leaves
        ' out sections with no entries, so later indices can shift.
        Dim header As String()() = _dataLoggerReader.ReadHeader()
        channelCount = CInt(header(0)(0))
        samplesCount = CInt(header(1)(0))
        ' Dates are stored as Ticks, so they come back exact to the tick.
        startDate = New Date(CLng(header(2)(0)))
        endDate = New Date(CLng(header(3)(0)))
        ' Array.Resize accepts Nothing and keeps existing elements, so the caller may pass empty
        ' or preset arrays.
        Array.Resize(rangeYarray, channelCount)
        Array.Resize(rangeYunitArray, channelCount)
        Array.Resize(rangeYnameArray, channelCount)
        Array.Resize(penArray, channelCount)
        Array.Resize(uniqueArray, channelCount)
        For index As Integer = 0 To channelCount - 1
            rangeYarray(index) = New Structures.RangeF(CDbl(header(4)(index)), CDbl(header(5)(index)))
            rangeYunitArray(index) = header(6)(index)
            rangeYnameArray(index) = header(7)(index)
            ' An empty pen or unique entry leaves that element as it was, which is Nothing or the
            ' default value for elements added by the resize.
            If header(8)(index) <> "" Then penArray(index) = New Pen(Color.FromArgb(CInt(header(8)(index))))
            If header(9)(index) <> "" Then uniqueArray(index) = CType(CInt(header(9)(index)), Enums.UniqueState)
        Next
        ' Kept so that each later ReadStreamSample can turn its millisecond offset into a date.
        _rangeXstartDate = startDate
        _readerSampleCount = samplesCount

        ' Index of the final section; the flag sections are found counting back from it, whether
        ' or not the attached-value section is present.
        Dim last As Integer = header.Length - 1
        ' Section 10 holds attached values when all fifteen sections are present, or when the
        ' last section's first entry has no ';'.
        If header.Length > 14 OrElse (header.Length > 10 AndAlso header(last).Length > 0 AndAlso Not header(last)(0).Contains(_splittChar)) Then
            Array.Resize(attachedValueArray, header(10).Length)
            For index As Integer = 0 To header(10).Length - 1
                attachedValueArray(index) = header(10)(index)
            Next
        End If

        ' The last four sections are the flags (names, values, texts, bar visible), joined by ';'
        ' per channel; recognised when at least the fourteen sections written without attached
        ' values are present with a filled first flag entry, or by a ';' in their first entries.
        If (header.Length > 13 AndAlso header(last).Length > 0 AndAlso header(last)(0) <> "") OrElse (header.Length > 3 AndAlso header(last).Length > 0 AndAlso header(last)(0).Contains(_splittChar) AndAlso header(last - 1).Length > 0 AndAlso header(last - 1)(0).Contains(_splittChar) AndAlso header(last - 2).Length > 0 AndAlso header(last - 2)(0).Contains(_splittChar) AndAlso header(last - 3).Length > 0 AndAlso header(last - 3)(0).Contains(_splittChar)) Then
            ' One array of flags per channel, indexed in the same order as the other per-channel
            ' arrays.
            Dim flagList As New List(Of OsiFlagData())
            For channelIndex As Integer = 0 To channelCount - 1
                ' The i-th entries of the four sections describe the same flag, so "A;B" with
                ' values "1;2" gives flag A with 1 and flag B with 2.
                Dim names As String() = header(last - 3)(channelIndex).Split(_splittChar)
                Dim values As String() = header(last - 2)(channelIndex).Split(_splittChar)
                Dim texts As String() = header(last - 1)(channelIndex).Split(_splittChar)
                Dim visibles As String() = header(last)(channelIndex).Split(_splittChar)
                Dim flags As New List(Of OsiFlagData)
                ' A channel stored without flags gets the temperature flags.
                If names.Length > 1 OrElse names(0) <> "" Then
                    For flagIndex As Integer = 0 To names.Length - 1
                        ' Values and visibility are parsed with CSng and CBool, matching the text
                        ' the writer produced by concatenating a Single and a Boolean.
                        flags.Add(New OsiFlagData(names(flagIndex), CSng(values(flagIndex)), texts(flagIndex), Nothing, CBool(visibles(flagIndex)), Enums.OsiFlagParam.All))
                    Next
                Else
                    flags.AddRange(OsiFlagCollection.TemperaturFlags.ToArray)
                End If
                flagList.Add(flags.ToArray)
            Next
            flagArray = flagList.ToArray
        ElseIf flagArray Is Nothing OrElse flagArray.Length = 0 Then
            Dim flagList As New List(Of OsiFlagData())
            For channelIndex As Integer = 1 To channelCount
                flagList.Add(OsiFlagCollection.TemperaturFlags.ToArray)
            Next
            flagArray = flagList.ToArray
        End If
    End Sub

    ''' <summary>
    ''' Channel and sample numbers start at 1 and must be requested in the order they were written,
    ''' because the reader only moves forward line by line.
    ''' </summary>
    Public Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamSample
        ' The arguments don't select a line; the next line is read and then checked against them.
        Dim result As String() = _dataLoggerReader.ReadSample(sampleNr, channelNr)
        ' A mismatch here means samples were requested out of file order.
        If result(0) <> sampleNr Then Throw New Exception(String.Format("current sample number from file ={0} is not equal current viewer read sample ={1} @channel ={2}", result(0), sampleNr, channelNr))
        If result(1) <> channelNr Then Throw New Exception(String.Format("current channel number from file ={0} is not equal current viewer read channel ={1} @sample ={2}", result(1), channelNr, sampleNr))

        ' With a start date of 10:00:00 and a stored offset of 1500, the sample date is
        ' 10:00:01.5.
        sampleDate = _rangeXstartDate
        sampleDate = sampleDate.AddMilliseconds(result(2))
        sampleValue = CSng(result(3))
        ' Fields after the fourth are the attached values; the caller's array is changed only when
        ' some exist.
        If result.Length > 4 Then
            Array.Resize(attachedValueArray, result.Length - 4)
            For index As Integer = 0 To result.Length - 4 - 1
                attachedValueArray(index) = result(4 + index)
            Next
        End If
        result = Nothing
    End Sub

    Public ReadOnly Property FileExtention() As String Implements INTERFACEs.IPointStreamReader.FileExtention
        Get
            Return ".dl.txt"
        End Get
    End Property
    Public ReadOnly Property FileExtentionDescription() As String Implements INTERFACEs.IPointStreamReader.FileExtentionDescription
        Get
            Return "data logger file"
        End Get
    End Property
    ''' <summary>
    ''' True between OpenStreamReader and CloseStreamReader.
    ''' </summary>
    Public ReadOnly Property IsReaderOpen() As Boolean Implements INTERFACEs.IPointStreamDataLogger.IsReaderOpen
        Get
            Return _dataLoggerReader IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Comes from the header, not from counting lines, so it is only as correct as the header last
    ''' written.
    ''' </summary>
    Public ReadOnly Property ReaderSampleCount() As Integer Implements INTERFACEs.IPointStreamDataLogger.ReaderSampleCount
        Get
            Return _readerSampleCount
        End Get
    End Property
#End Region

    'WRITE
    Friend _dataLoggerWriter As DataLoggerWriter

    ''' <summary>
    ''' Sample number passed to the last WriteStreamSample call, not the number of lines written.
    ''' </summary>
    Friend _writerSampleCount As Integer

#Region "IPointStreamViewerDataLoggerWriter"
    ''' <summary>
    ''' DataLoggerWriter opens the file with a StreamWriter on the path, which creates the file or
    ''' overwrites an existing one.
    ''' </summary>
    Public Sub OpenStreamWriter(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements INTERFACEs.IPointStreamWriter.OpenStreamWriter
        _dataLoggerWriter = New DataLoggerWriter(fullFilename)
    End Sub

    Public Sub CloseStreamWriter() Implements INTERFACEs.IPointStreamWriter.CloseStreamWriter
        If _dataLoggerWriter Is Nothing Then Exit Sub
        _dataLoggerWriter.Close()
        _dataLoggerWriter.Dispose()
        _dataLoggerWriter = Nothing
    End Sub

    ''' <summary>
    ''' Unpacks the per-channel arrays from openData and forwards them unchanged to the full
    ''' overload.
    ''' </summary>
    Public Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal openData As OsiOpenData, ByVal samplesCount As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamHeader
        With openData
            WriteStreamHeader(sender, _
                              .ChannelCount, _
                              samplesCount, _
                              startDate, _
                              endDate, _
                              .RangeYarray, _
                              .RangeYunitarray, _
                              .RangeYnamearray, _
                              .PenArray, _
                              .UniqueArray, _
                              .FlagArray, _
                              attachedValueArray)
        End With
    End Sub

    ''' <summary>
    ''' Converts everything to per-section string arrays and hands them to
    ''' DataLoggerWriter.WriteHeader, whose section order ReadStreamHeader depends on.
    ''' </summary>
    Public Sub WriteStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByVal channelCount As Integer, ByVal samplesCount As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal rangeYarray() As Structures.RangeF, ByVal rangeYunitArray() As String, ByVal rangeYnameArray() As String, ByVal penArray() As Pen, ByVal uniqueArray() As Enums.UniqueState, ByVal flagArray()() As OsiFlagData, ByVal ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamHeader

        ' The numbers give each array's section index in the file; the attached values take index
        ' 10 when they are written.
        Dim strChannelCount As String() '0
        Dim strSamplesCount As String() '1
        Dim strStartDate As String() '2
        Dim strEndDate As String() '3
        Dim strRangeYalarmMin() As String '4
        Dim strRangeYalarmMax() As String '5
        Dim strRangeYunitArray() As String '6
        Dim strRangeYnameArray() As String '7
        Dim strPenArray() As String '8
        Dim strUniqueArray() As String '9
        Dim strFlagName() As String '11
        Dim strFlagValue() As String '12
        Dim strFlagText() As String '13
        Dim strFlagOnlineBarVisible() As String '14

        Dim strAttachedValue() As String

        ' Each scalar goes into a one-entry section; the Integer and Long values become text
        ' through implicit conversion.
        strChannelCount = New String() {channelCount}
        strSamplesCount = New String() {samplesCount}
        strStartDate = New String() {startDate.Ticks}
        strEndDate = New String() {endDate.Ticks}

        strRangeYalarmMin = Nothing
        strRangeYalarmMax = Nothing
        strRangeYunitArray = Nothing
        strRangeYnameArray = Nothing
        strPenArray = Nothing
        strUniqueArray = Nothing
        strFlagName = Nothing
        strFlagValue = Nothing
        strFlagText = Nothing
        strFlagOnlineBarVisible = Nothing
        strAttachedValue = Nothing

        ' Resizing Nothing creates arrays of channelCount Nothing entries, and WriteHeader later
        ' writes each Nothing entry as an empty line.
        Array.Resize(strRangeYalarmMin, channelCount)
        Array.Resize(strRangeYalarmMax, channelCount)
        Array.Resize(strRangeYunitArray, channelCount)
        Array.Resize(strRangeYnameArray, channelCount)
        Array.Resize(strPenArray, channelCount)
        Array.Resize(strUniqueArray, channelCount)
        Array.Resize(strFlagName, channelCount)
        Array.Resize(strFlagValue, channelCount)
        Array.Resize(strFlagText, channelCount)
        Array.Resize(strFlagOnlineBarVisible, channelCount)
        ' A ParamArray with no arguments arrives as an empty array, so this branch runs only when
        ' Nothing is passed explicitly.
        If attachedValueArray Is Nothing Then
            Array.Resize(strAttachedValue, 0)
        Else
            Array.Resize(strAttachedValue, attachedValueArray.Length)
        End If

        ' Per-channel arrays that are missing or shorter than channelCount give empty entries,
        ' which the reader reads back as 'not set'.
        For index As Integer = 0 To channelCount - 1
            ' rangeYarray has no such check, so it must hold an entry for every channel.
            strRangeYalarmMin(index) = rangeYarray(index).Min
            strRangeYalarmMax(index) = rangeYarray(index).Max
            If rangeYunitArray IsNot Nothing AndAlso index < rangeYunitArray.Length Then
                strRangeYunitArray(index) = rangeYunitArray(index)
            Else
                strRangeYunitArray(index) = ""
            End If
            If rangeYnameArray IsNot Nothing AndAlso index < rangeYnameArray.Length Then
                strRangeYnameArray(index) = rangeYnameArray(index)
            Else
                strRangeYnameArray(index) = ""
            End If
            If penArray IsNot Nothing AndAlso index < penArray.Length Then
                ' The pen is kept only as its ARGB colour, so the reader rebuilds a pen of that
                ' colour and nothing else.
                strPenArray(index) = penArray(index).Color.ToArgb
            Else
                strPenArray(index) = ""
            End If
            If uniqueArray IsNot Nothing AndAlso index < uniqueArray.Length Then
                strUniqueArray(index) = uniqueArray(index)
            Else
                strUniqueArray(index) = ""
            End If
            If uniqueArray IsNot Nothing AndAlso index < uniqueArray.Length Then
                strUniqueArray(index) = uniqueArray(index)
            Else
                strUniqueArray(index) = ""
            End If
            ' A channel without flags writes empty strings in all four flag sections, and the
            ' reader turns that channel into the temperature flags.
            If flagArray Is Nothing OrElse index >= flagArray.Length OrElse flagArray(index) Is Nothing Then
                strFlagName(index) = ""
                strFlagValue(index) = ""
                strFlagText(index) = ""
                strFlagOnlineBarVisible(index) = ""
            Else
                For index1 As Integer = 0 To flagArray(index).Length - 1
                    ' The entry starts as Nothing, so the first flag is added without a separator;
                    ' flags A and B become "A;B".
                    strFlagName(index) &= IIf(strFlagName(index) Is Nothing, "", ";") & flagArray(index)(index1).Name
                    strFlagValue(index) &= IIf(strFlagValue(index) Is Nothing, "", ";") & flagArray(index)(index1).Value
                    strFlagText(index) &= IIf(strFlagText(index) Is Nothing, "", ";") & flagArray(index)(index1).Text
                    strFlagOnlineBarVisible(index) &= IIf(strFlagOnlineBarVisible(index) Is Nothing, "", ";") & flagArray(index)(index1).OnlineBarVisible
                Next
            End If

            ' Attached values are filled by channel index, so entry i holds the value at position
            ' i.
            If attachedValueArray IsNot Nothing AndAlso attachedValueArray.Length > 0 Then
                If attachedValueArray(index) Is Nothing Then
                    strAttachedValue(index) = ""
                Else
                    strAttachedValue(index) = attachedValueArray(index).ToString
                End If
            End If
        Next

        ' Attached values go before the flags, and an empty attached section isn't written, which
        ' leaves 15 or 14 sections for ReadStreamHeader to tell apart.
        With _dataLoggerWriter
            .WriteHeader(strChannelCount, _
                         strSamplesCount, _
                         strStartDate, _
                         strEndDate, _
                         strRangeYalarmMin, _
                         strRangeYalarmMax, _
                         strRangeYunitArray, _
                         strRangeYnameArray, _
                         strPenArray, _
                         strUniqueArray, _
                         strAttachedValue, _
                         strFlagName, _
                         strFlagValue, _
                         strFlagText, _
                         strFlagOnlineBarVisible)
        End With
    End Sub

    ''' <summary>
    ''' sampleDate is the offset in milliseconds from the header's start date, not an absolute date.
    ''' </summary>
    Public Sub WriteStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByVal sampleDate As Integer, ByVal sampleValue As Single, ByVal ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamSample
        _writerSampleCount = sampleNr
        Dim result As New List(Of Object)
        result.Add(sampleNr)
        result.Add(channelNr)
        result.Add(sampleDate)
        result.Add(sampleValue)
        If attachedValueArray IsNot Nothing AndAlso attachedValueArray.Length > 0 Then
            result.AddRange(attachedValueArray)
        End If
        ' Sample 3 of channel 2 at offset 200 with value 1.5 becomes the line "3;2;200;1.5",
        ' followed by any attached values.
        _dataLoggerWriter.WriteSample(result.ToArray)
        result.Clear()
        result = Nothing
    End Sub
#End Region

    'SaveAs File

    Public Sub SaveStreamAsFile(ByVal sourceFullFilename As String, ByVal targetFullFilename As String, ByVal startSampleNr As Integer, ByVal endSampleNr As Integer, ByVal progressData As ProgressData) Implements INTERFACEs.IPointStreamWriter.SaveStreamAsFile
        ' Nothing is passed because none of the methods called here read sender.
        Dim sender As INTERFACEs.IPointStreamViewerOffline = Nothing
        ' True when this call opened the reader itself, so the Finally block closes it again; a
        ' reader the caller opened stays open.
        Dim isPointStreamReaderClosed As Boolean = False
        If Not IsReaderOpen() Then
            OpenStreamReader(Nothing, sourceFullFilename)
            isPointStreamReaderClosed = True
        End If
        Dim isPointStreamWriterClosed As Boolean = False
        Try
            If Not IsWriterOpen() Then
                OpenStreamWriter(Nothing, targetFullFilename)
                isPointStreamWriterClosed = True
            End If
            Dim sourceChannelCount As Integer
            Dim sourceSamplesCount As Integer
            Dim sourceStartDate As Date
            Dim sourceEndDate As Date
            Dim sourceRangeYarray() As Structures.RangeF = Nothing
            Dim sourceRangeYunitarray() As String = Nothing
            Dim sourceRangeYnamearray() As String = Nothing
            Dim sourcePenArray() As Pen = Nothing
            Dim sourceUniqueArray() As Enums.UniqueState = Nothing
            Dim sourceFlagArray()() As OsiFlagData = Nothing
            Dim attachedValueArray() As Object = Nothing
            ' The source header supplies the channel layout and is copied unchanged except for the
            ' count and dates.
            ReadStreamHeader(sender, sourceChannelCount, sourceSamplesCount, sourceStartDate, sourceEndDate, sourceRangeYarray, sourceRangeYunitarray, sourceRangeYnamearray, sourcePenArray, sourceUniqueArray, sourceFlagArray, attachedValueArray)
            ' Valid sample numbers run from 1 to the source samples count.
            Dim sampleRange As New Structures.RangeF(1, sourceSamplesCount)
            Dim startEndRange As New Structures.RangeF(startSampleNr, endSampleNr)
            If startEndRange.Diff < 0 Then startEndRange = startEndRange.Reverse
            ' Swapping lets callers pass the range in either order.
            If startSampleNr > endSampleNr Then
                Dim swapSampleNr As Integer = startSampleNr
                startSampleNr = endSampleNr
                endSampleNr = swapSampleNr
            End If
            If Not sampleRange.Contains(startSampleNr) Then Throw New ArgumentOutOfRangeException("startSampleNr")
            If Not sampleRange.Contains(endSampleNr) Then Throw New ArgumentOutOfRangeException("endSampleNr")
            ' This first write reserves the header space at the start of the target, so the sample
            ' lines follow it.
            WriteStreamHeader(sender, _
                              sourceChannelCount, _
                              sourceSamplesCount, _
                              sourceStartDate, _
                              sourceEndDate, _
                              sourceRangeYarray, _
                              sourceRangeYunitarray, _
                              sourceRangeYnamearray, _
                              sourcePenArray, _
                              sourceUniqueArray, _
                              sourceFlagArray, _
                              attachedValueArray)
            progressData.SetMaximum(sourceSamplesCount)
            Dim writeSampleCount As Integer = 0
            Dim currentSampleDate As Date
            Dim currentSampleValue As Single
            Dim currentAttachedValueArray() As Object = Nothing
            ' Every sample is read, even those outside the range, because the reader can only move
            ' forward and checks each line's numbers.
            For currentSampleNr As Integer = 1 To sourceSamplesCount
                For currentChannelNr As Integer = 1 To sourceChannelCount
                    currentAttachedValueArray = Nothing
                    ReadStreamSample(sender, currentChannelNr, currentSampleNr, currentSampleDate, currentSampleValue, currentAttachedValueArray)
                    If currentSampleNr >= startSampleNr AndAlso currentSampleNr <= endSampleNr Then
                        ' Counting only on channel 1 renumbers the copied samples from 1, so
                        ' samples 5 to 7 of the source become 1 to 3.
                        If currentChannelNr = 1 Then writeSampleCount += 1
                        ' sourceStartDate is replaced before the first write of the start
                        ' sample, so that sample gets offset 0. Source offsets of 4000 and
                        ' 4100 ms become 0 and 100. When start and end are the same sample,
                        ' both dates are taken from that sample.
                        If currentSampleNr = startSampleNr Then sourceStartDate = currentSampleDate
                        If currentSampleNr = endSampleNr Then sourceEndDate = currentSampleDate
                        ' The millisecond difference goes into WriteStreamSample's Integer
                        ' parameter by implicit conversion.
                        WriteStreamSample(sender, currentChannelNr, writeSampleCount, (currentSampleDate - sourceStartDate).TotalMilliseconds, currentSampleValue, currentAttachedValueArray)
                    End If
                Next
                ' Progress is reported once per source sample, matching the maximum set from the
                ' source samples count.
                progressData.SetValue(currentSampleNr, New ProgressData())
            Next
            ' Rewrites the reserved header with the copied sample count and the trimmed dates. It
            ' must produce the same number of lines and the same line width as the first write, so
            ' that it overwrites those bytes exactly.
            WriteStreamHeader(sender, _
                              sourceChannelCount, _
                              writeSampleCount, _
                              sourceStartDate, _
                              sourceEndDate, _
                              sourceRangeYarray, _
                              sourceRangeYunitarray, _
                              sourceRangeYnamearray, _
                              sourcePenArray, _
                              sourceUniqueArray, _
                              sourceFlagArray, _
                              attachedValueArray)
        Finally
            ' Closing happens even when a range check or read throws, but only for streams this
            ' call opened.
            If isPointStreamReaderClosed Then CloseStreamReader()
            If isPointStreamWriterClosed Then CloseStreamWriter()
        End Try
    End Sub

    Public ReadOnly Property IsWriterOpen() As Boolean Implements INTERFACEs.IPointStreamDataLogger.IsWriterOpen
        Get
            Return _dataLoggerWriter IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property WriterSampleCount() As Integer Implements INTERFACEs.IPointStreamDataLogger.WriterSampleCount
        Get
            Return _writerSampleCount
        End Get
    End Property

    ''' <summary>
    ''' True while either direction has a stream open.
    ''' </summary>
    Public ReadOnly Property IsOpen() As Boolean Implements INTERFACEs.IPointStreamDataLogger.IsOpen
        Get
            Return IsReaderOpen OrElse IsWriterOpen
        End Get
    End Property

    'IDisposable
    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property
    Private _IsDisposed As Boolean
    ''' <summary>
    ''' Closes both streams only on the first explicit dispose; later calls just keep the flag set.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._IsDisposed Then
            If disposing Then
                CloseStreamReader()
                CloseStreamWriter()
            End If
        End If
        Me._IsDisposed = True
    End Sub
    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Reads a data logger file sequentially, line by line, and can reread the header without losing
''' the position reached among the samples.
''' </summary>
Public Class DataLoggerReader
    Implements IDisposable
    Private _streamReader As System.IO.StreamReader
    Private _isDisposed As Boolean
    ''' <summary>
    ''' Counts the lines read by one ReadHeader call so that it knows when the whole header is
    ''' consumed.
    ''' </summary>
    Private _headerLinecounter As Integer
    ''' <summary>
    ''' Lines consumed since the stream start; ReadHeader uses it to find its way back to the same
    ''' line.
    ''' </summary>
    Private _readLinecounter As Integer
    ''' <summary>
    ''' Leaves the reader closed; Open must be called before any read.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal fullFilename As String)
        Open(fullFilename)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                Close()
            End If
        End If
        Me._isDisposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Resets the line count because the new stream starts at its first line.
    ''' </summary>
    Public Sub Open(ByVal fullFilename As String)
        _streamReader = New System.IO.StreamReader(fullFilename)
        _readLinecounter = 0
    End Sub

    Public Sub Close()
        If _streamReader Is Nothing Then
            Exit Sub
        End If
        _streamReader.Close()
        _streamReader.Dispose()
        _streamReader = Nothing
    End Sub

    ''' <summary>
    ''' Returns one string array per written section, with the padding removed from every line.
    ''' </summary>
    Public Function ReadHeader() As String()()
        If Not IsOpen Then Throw New Exception("Reader closed")
        Dim previousLinecount As Integer = _readLinecounter
        ' StreamReader reads ahead, so moving the base stream needs the buffer discarded, or stale
        ' buffered text would be returned.
        _streamReader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        _streamReader.DiscardBufferedData()
        _readLinecounter = 0

        _headerLinecounter = 0 'one reset
        ' The first line holds the total number of header lines, including itself, not the number
        ' of sections.
        Dim sectionCount As Integer = readHeaderLine()
        Dim result As New List(Of String())
        Dim col As New List(Of String)
        ' The loop limit is the line count, which is higher than the section count; the check on
        ' the header line counter ends it.
        For sectionCurrent As Integer = 0 To sectionCount - 1
            Dim sectionElementCount As Integer = readHeaderLine()
            col.Clear()
            For sectionElementCurrent As Integer = 0 To sectionElementCount - 1
                col.Add(readHeaderLine())
            Next
            result.Add(col.ToArray())
            If _headerLinecounter = sectionCount Then Exit For
        Next
        ' After a fresh open the stream is left just past the header, ready for the first sample.
        ' Otherwise the stream is rewound and the earlier number of lines skipped, so sample
        ' reading resumes where it stopped.
        If Not previousLinecount = 0 Then
            _streamReader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            _streamReader.DiscardBufferedData()
            _readLinecounter = 0
            For lineCurrent As Integer = 1 To previousLinecount
                readLine()
            Next
        End If
        Return result.ToArray
    End Function

    ''' <summary>
    ''' Counts toward both the header lines and the total lines consumed.
    ''' </summary>
    Private Function readHeaderLine() As String
        _headerLinecounter += 1
        Return readLine()
    End Function

    Private Function readLine() As String
        _readLinecounter += 1
        ' Trim removes the padding spaces that make every header line the same width.
        Return Trim(_streamReader.ReadLine())
    End Function

    ''' <summary>
    ''' The arguments aren't used; the next line is returned and the caller compares its first two
    ''' fields.
    ''' </summary>
    Public Function ReadSample(ByVal sampleNr As Integer, ByVal channelNr As Integer) As String()
        If Not IsOpen Then Throw New Exception("Reader closed")
        Dim result As String = _streamReader.ReadLine()
        _readLinecounter += 1
        ' Running out of lines means the header's samples count is larger than the number of
        ' sample lines.
        If result Is Nothing Then Throw New Exception("Error programming: SampleCount has been wrong written by DataLoggerWriter")
        ' Fields come back as text in the order sample number, channel number, millisecond offset,
        ' value, then any attached values.
        Return result.Split(";")
    End Function

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return _streamReader IsNot Nothing
        End Get
    End Property
End Class

''' <summary>
''' Writes the data logger format: a fixed-width header that can be rewritten in place, followed by
''' appended sample lines.
''' </summary>
Public Class DataLoggerWriter
    Implements IDisposable
    Private _streamWriter As System.IO.StreamWriter
    ''' <summary>
    ''' Reused for each sample line and rebuilt from Nothing on every call.
    ''' </summary>
    Private _line As String
    Private _isDisposed As Boolean
    Public Sub New()
    End Sub
    Public Sub New(ByVal fullFilename As String)
        Open(fullFilename)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                Close()
            End If
        End If
        Me._isDisposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Open(ByVal fullFilename As String)
        _streamWriter = New System.IO.StreamWriter(fullFilename)
    End Sub

    Public Sub Close()
        If _streamWriter Is Nothing Then
            Exit Sub
        End If
        _streamWriter.Close()
        _streamWriter.Dispose()
        _streamWriter = Nothing
    End Sub

    ''' <summary>
    ''' Wraps each string in a one-entry section and forwards to the jagged overload.
    ''' </summary>
    Public Sub WriteHeader(ByVal ParamArray param() As String)
        If Not IsOpen Then Throw New Exception("Writer closed")
        Dim paramParam As New List(Of String())
        For index As Integer = 0 To param.Length - 1
            paramParam.Add(New String() {0})
            paramParam(index)(0) = param(index)
        Next
        WriteHeader(paramParam.ToArray)
    End Sub

    ''' <summary>
    ''' Every header line is padded to one width, which lets a later call overwrite the header in
    ''' place and lets the first line be filled in after the others are written.
    ''' </summary>
    Public Sub WriteHeader(ByVal ParamArray param()() As String)
        If Not IsOpen Then Throw New Exception("Writer closed")
        ' Width is at least 50. Any entry longer than the current width raises it to that length
        ' plus 50, so every entry fits its line.
        Dim preSpaceCount As Integer = 50
        Dim maxLineLength As Integer = preSpaceCount
        For Each _param As String() In param
            For Each param_String As String In _param
                If param_String IsNot Nothing AndAlso param_String.Length > maxLineLength Then maxLineLength = param_String.Length + preSpaceCount
            Next
        Next
        ' StreamWriter buffers its output, so it is flushed before the base stream's position is
        ' read or moved.
        _streamWriter.Flush()
        Dim baseStartPosition As Long = _streamWriter.BaseStream.Position()
        _streamWriter.Flush()
        _streamWriter.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        _streamWriter.Flush()
        Dim currentSection As Integer = 0
        ' The first line is written as a padded "0" placeholder, because the total line count is
        ' known only after every section is written.
        currentSection += writeHeaderLine(addPreSpace(currentSection, maxLineLength))
        For index As Integer = 0 To param.Length - 1
            ' Sections without entries are left out completely, not written with a count of zero.
            If param(index).Length > 0 Then
                currentSection += writeHeaderLine(addPreSpace(param(index).Length, maxLineLength))
                For index1 As Integer = 0 To param(index).Length - 1
                    currentSection += writeHeaderLine(addPreSpace(param(index)(index1), maxLineLength))
                Next
            End If
        Next
        'rest StreamWriter Pointer
        _streamWriter.Flush()
        ' On the first write into an empty file, sample lines must go after the header. On a
        ' rewrite, the position held before the rewrite is kept, which is the end of the samples.
        If baseStartPosition = 0 Then baseStartPosition = _streamWriter.BaseStream.Position()
        _streamWriter.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        ' Overwrites the placeholder with the total line count at the same width.
        _streamWriter.WriteLine(addPreSpace(currentSection, maxLineLength))
        _streamWriter.Flush()
        ' Moves back so that later WriteSample calls append after the header or the existing
        ' samples.
        _streamWriter.BaseStream.Seek(baseStartPosition, IO.SeekOrigin.Begin)
        _streamWriter.Flush()
    End Sub

    Private Function writeHeaderLine(ByVal s As String) As Integer
        _streamWriter.WriteLine(s)
        Return 1
    End Function

    ''' <summary>
    ''' Pads with spaces to exactly preSpaceCount characters; Nothing becomes an empty padded line,
    ''' and longer text throws.
    ''' </summary>
    Private Function addPreSpace(ByVal s As String, ByVal preSpaceCount As Integer) As String
        If s Is Nothing Then s = ""
        If s.Length > preSpaceCount Then Throw New ArgumentOutOfRangeException
        While s.Length < preSpaceCount
            s &= Space(1)
        End While
        Return s
    End Function

    ''' <summary>
    ''' Joins the values with ';' through implicit string conversion; a value that itself contains
    ''' ';' is read back as several fields.
    ''' </summary>
    Public Sub WriteSample(ByVal ParamArray param() As Object)
        _line = Nothing
        For index As Integer = 0 To param.Length - 1
            _line &= IIf(_line Is Nothing, "", ";") & param(index)
        Next
        _streamWriter.WriteLine(_line)
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return _streamWriter IsNot Nothing
        End Get
    End Property

End Class
''' <summary>
''' Same format and logic as DataLoggerWriter; only Open differs.
''' </summary>
Public Class DataLoggerWriter_
    Implements IDisposable
    Private _streamWriter As System.IO.StreamWriter
    Private _line As String
    Private _isDisposed As Boolean
    Public Sub New()
    End Sub
    Public Sub New(ByVal fullFilename As String)
        Open(fullFilename)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                Close()
            End If
        End If
        Me._isDisposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Open(ByVal fullFilename As String)
        ' FileMode.Create creates the file or truncates an existing one; the stream is write-only
        ' but can still seek, which WriteHeader needs.
        Dim stream As IO.Stream = New IO.FileStream(fullFilename, IO.FileMode.Create, IO.FileAccess.Write)
        _streamWriter = New System.IO.StreamWriter(stream)


        Dim formatter As IFormatter = New Formatters.Binary.BinaryFormatter
        Dim arg As New DALDATOR.Core.EventArgs.FileSerializationEventArgs(formatter, stream, fullFilename)

    End Sub

    Public Sub Close()
        If _streamWriter Is Nothing Then
            Exit Sub
        End If
        _streamWriter.Close()
        _streamWriter.Dispose()
        _streamWriter = Nothing
    End Sub

    ''' <summary>
    ''' Wraps each string in a one-entry section, as in DataLoggerWriter.
    ''' </summary>
    Public Sub WriteHeader(ByVal ParamArray param() As String)
        If Not IsOpen Then Throw New Exception("Writer closed")
        Dim paramParam As New List(Of String())
        For index As Integer = 0 To param.Length - 1
            paramParam.Add(New String() {0})
            paramParam(index)(0) = param(index)
        Next
        WriteHeader(paramParam.ToArray)
    End Sub

    ''' <summary>
    ''' Same fixed-width header layout as DataLoggerWriter.WriteHeader, including the placeholder
    ''' first line and the return to the earlier stream position.
    ''' </summary>
    Public Sub WriteHeader(ByVal ParamArray param()() As String)
        If Not IsOpen Then Throw New Exception("Writer closed")
        Dim preSpaceCount As Integer = 50
        Dim maxLineLength As Integer = preSpaceCount
        For Each _param As String() In param
            For Each param_String As String In _param
                If param_String IsNot Nothing AndAlso param_String.Length > maxLineLength Then maxLineLength = param_String.Length + preSpaceCount
            Next
        Next
        _streamWriter.Flush()
        Dim baseStartPosition As Long = _streamWriter.BaseStream.Position()
        _streamWriter.Flush()
        _streamWriter.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        _streamWriter.Flush()
        Dim currentSection As Integer = 0
        ' The padded "0" placeholder is overwritten with the total line count once every section
        ' is written.
        currentSection += writeHeaderLine(addPreSpace(currentSection, maxLineLength))
        For index As Integer = 0 To param.Length - 1
            If param(index).Length > 0 Then
                currentSection += writeHeaderLine(addPreSpace(param(index).Length, maxLineLength))
                For index1 As Integer = 0 To param(index).Length - 1
                    currentSection += writeHeaderLine(addPreSpace(param(index)(index1), maxLineLength))
                Next
            End If
        Next
        'rest StreamWriter Pointer
        _streamWriter.Flush()
        ' The first write into an empty file leaves the position after the header for the sample
        ' lines.
        If baseStartPosition = 0 Then baseStartPosition = _streamWriter.BaseStream.Position()
        _streamWriter.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        _streamWriter.WriteLine(addPreSpace(currentSection, maxLineLength))
        _streamWriter.Flush()
        _streamWriter.BaseStream.Seek(baseStartPosition, IO.SeekOrigin.Begin)
        _streamWriter.Flush()
    End Sub

    Private Function writeHeaderLine(ByVal s As String) As Integer
        _streamWriter.WriteLine(s)
        Return 1
    End Function

    ''' <summary>
    ''' Pads to the shared line width; Nothing becomes a blank line and longer text throws.
    ''' </summary>
    Private Function addPreSpace(ByVal s As String, ByVal preSpaceCount As Integer) As String
        If s Is Nothing Then s = ""
        If s.Length > preSpaceCount Then Throw New ArgumentOutOfRangeException
        While s.Length < preSpaceCount
            s &= Space(1)
        End While
        Return s
    End Function

    ''' <summary>
    ''' Builds one ';'-separated sample line from the values in the order given.
    ''' </summary>
    Public Sub WriteSample(ByVal ParamArray param() As Object)
        _line = Nothing
        For index As Integer = 0 To param.Length - 1
            _line &= IIf(_line Is Nothing, "", ";") & param(index)
        Next
        _streamWriter.WriteLine(_line)
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return _streamWriter IsNot Nothing
        End Get
    End Property

End Class
