' Reads and writes data logger stream files for the point stream viewer by handing line handling
' to a DataLoggerReader and a DataLoggerWriter, each created by its Open method and released by
' its Close method. The header is passed as an array of string blocks: scalar counts and tick
' dates, per-channel ranges, units, names, pen colours and unique states, attached values, and
' four flag blocks. ReadStreamHeader must run before ReadStreamSample, because it stores the start
' date that each sample's millisecond offset is added to. SaveStreamAsFile combines both sides to
' copy a sample range from one file into another, renumbering samples and rebasing dates.
Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

''' <summary>
''' Each side holds one reader or writer object, created per open call and set back to Nothing on
''' close, and its Is...Open property reports whether that object is set.
''' </summary>
Public Class PointStreamViewerDataLogger
    Implements IPointStreamWriter
    Implements IPointStreamReader
    Implements IPointStreamDataLogger

    ''' <summary>
    ''' Separates the flags of one channel inside a single header entry; finding it in the last
    ''' header blocks is also how ReadStreamHeader recognises flag blocks.
    ''' </summary>
    Friend Const _splittChar As String = ";"
    Friend Const _writeSampleformat As String = "{0};{1};{2};{3}" '"sampleNr;channelNr; sampleDate; sampleValue"
    Friend _dataLoggerWriter As DataLoggerWriter
    ''' <summary>
    ''' Sample number from the latest WriteStreamSample call, not the number of calls made.
    ''' </summary>
    Friend _writerSampleCount As Integer
    Friend _dataLoggerReader As DataLoggerReader
    ''' <summary>
    ''' Start date from the last header read; ReadStreamSample adds each sample's millisecond offset
    ''' to it.
    ''' </summary>
    Friend _rangeXstartDate As Date
    ''' <summary>
    ''' Sample count from the last header read, reported by ReaderSampleCount.
    ''' </summary>
    Friend _readerSampleCount As Integer
#Region "IDisposable Support"

    Private _IsDisposed As Boolean ' To detect redundant calls


    Public ReadOnly Property IsOpen As Boolean Implements IPointStreamIO.IsOpen
        Get
            ' True while either the reader or the writer object is set.
            Return IsReaderOpen OrElse IsWriterOpen
        End Get
    End Property

    Public ReadOnly Property IsDisposed As Boolean Implements IPointStreamIO.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Dispose(True) closes both sides once; later calls only set the flag again.
        If Not Me._IsDisposed Then
            If disposing Then
                CloseStreamReader()
                CloseStreamWriter()
            End If
        End If
        Me._IsDisposed = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ''' <summary>
    ''' Each call creates a new writer for the file, and sender is not used; IsWriterOpen stays true
    ''' until CloseStreamWriter clears the field.
    ''' </summary>
    Public Sub OpenStreamWriter(sender As INTERFACEs.IOsiControl, fullFilename As String) Implements INTERFACEs.IPointStreamWriter.OpenStreamWriter
        _dataLoggerWriter = New DataLoggerWriter(fullFilename)
    End Sub

    Public Sub CloseStreamWriter() Implements INTERFACEs.IPointStreamWriter.CloseStreamWriter
        ' Does nothing when no writer exists, so Dispose and SaveStreamAsFile can call it without
        ' checking first.
        If _dataLoggerWriter IsNot Nothing Then
            _dataLoggerWriter.Close()
            _dataLoggerWriter.Dispose()
            _dataLoggerWriter = Nothing
        End If
    End Sub

    Public Sub WriteStreamHeader(sender As INTERFACEs.IOsiControl, openData As OsiOpenData, samplesCount As Integer, startDate As Date, endDate As Date, ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamHeader
        ' Unpacks the channel count and per-channel arrays of openData into the full overload.
        With openData
            WriteStreamHeader(sender, .ChannelCount, samplesCount, startDate, endDate, .RangeYarray, .RangeYunitarray, .RangeYnamearray, .PenArray, .UniqueArray, .FlagArray, attachedValueArray)
        End With
    End Sub

    Public Sub WriteStreamHeader(sender As INTERFACEs.IOsiControl, channelCount As Integer, samplesCount As Integer, startDate As Date, endDate As Date, rangeYarray() As RangeF, rangeYunitArray() As String, rangeYnameArray() As String, penArray() As Pen, uniqueArray() As UniqueState, flagArray()() As OsiFlagData, ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamHeader
        ' Scalar values become one-entry blocks; dates are stored as Ticks so ReadStreamHeader can
        ' rebuild them exactly with New Date(ticks).
        Dim channelCountArray As String() = {channelCount}
        Dim samplesCountArray As String() = {samplesCount}
        Dim startDateArray As String() = {startDate.Ticks}
        Dim endDateArray As String() = {endDate.Ticks}

        Dim rangeYminessageArray As String() = Nothing
        Dim rangeYmaxessageArray As String() = Nothing
        Dim rangeYunitMessageArray As String() = Nothing
        Dim rangeYnameMessageArray As String() = Nothing
        Dim penColorStringMessageArray As String() = Nothing
        Dim uniqueStringMessageArray As String() = Nothing
        Dim flagNameMessageArray As String() = Nothing
        Dim flagValueMessageArray As String() = Nothing
        Dim flagTextMessageArray As String() = Nothing
        Dim flagVisibleMessageArray As String() = Nothing

        Dim attachedStringArray As String() = Nothing

        ' Every per-channel block gets channelCount entries, so entry i of each block belongs to
        ' channel i.
        Array.Resize(rangeYminessageArray, channelCount)
        Array.Resize(rangeYmaxessageArray, channelCount)
        Array.Resize(rangeYunitMessageArray, channelCount)
        Array.Resize(rangeYnameMessageArray, channelCount)
        Array.Resize(penColorStringMessageArray, channelCount)
        Array.Resize(uniqueStringMessageArray, channelCount)
        Array.Resize(flagNameMessageArray, channelCount)
        Array.Resize(flagValueMessageArray, channelCount)
        Array.Resize(flagTextMessageArray, channelCount)
        Array.Resize(flagVisibleMessageArray, channelCount)
        ' The attached block holds one entry per attached value and is empty when none are passed.
        If attachedValueArray Is Nothing Then
            Array.Resize(attachedStringArray, 0)
        Else
            Array.Resize(attachedStringArray, attachedValueArray.Length)
        End If

        ' rangeYarray must hold an entry for every channel; the other arrays may be missing or
        ' shorter, and their absent entries are written as empty strings.
        For channelIndex As Integer = 0 To channelCount - 1
            rangeYminessageArray(channelIndex) = rangeYarray(channelIndex).Min
            rangeYmaxessageArray(channelIndex) = rangeYarray(channelIndex).Max
            If rangeYunitArray Is Nothing OrElse channelIndex >= rangeYunitArray.Length Then
                rangeYunitMessageArray(channelIndex) = ""
            Else
                rangeYunitMessageArray(channelIndex) = rangeYunitArray(channelIndex)
            End If
            If rangeYnameArray Is Nothing OrElse channelIndex >= rangeYnameArray.Length Then
                rangeYnameMessageArray(channelIndex) = ""
            Else
                rangeYnameMessageArray(channelIndex) = rangeYnameArray(channelIndex)
            End If
            If penArray Is Nothing OrElse channelIndex >= penArray.Length Then
                penColorStringMessageArray(channelIndex) = ""
            Else
                ' Only the colour is stored, as its ARGB integer; ReadStreamHeader builds a new
                ' Pen from that colour alone.
                penColorStringMessageArray(channelIndex) = penArray(channelIndex).Color.ToArgb()
            End If
            If uniqueArray Is Nothing OrElse channelIndex >= uniqueArray.Length Then
                uniqueStringMessageArray(channelIndex) = ""
            Else
                uniqueStringMessageArray(channelIndex) = uniqueArray(channelIndex)
            End If

            If uniqueArray Is Nothing OrElse channelIndex >= uniqueArray.Length Then
                uniqueStringMessageArray(channelIndex) = ""
            Else
                uniqueStringMessageArray(channelIndex) = uniqueArray(channelIndex)
            End If

            ' A channel without flags gets four empty entries, which ReadStreamHeader later
            ' replaces with the temperature flags.
            If flagArray Is Nothing OrElse channelIndex >= flagArray.Length OrElse flagArray(channelIndex) Is Nothing Then
                flagVisibleMessageArray(channelIndex) = ""
                flagNameMessageArray(channelIndex) = ""
                flagValueMessageArray(channelIndex) = ""
                flagTextMessageArray(channelIndex) = ""
            Else

                For flagIndex As Integer = 0 To flagArray(channelIndex).Length - 1
                    ' Entries start as Nothing after the resize, so the first flag is added
                    ' without a leading separator: flags A and B give "A;B" in the name block, and
                    ' the value, text and visibility blocks line up with it by position.
                    flagNameMessageArray(channelIndex) &= IIf(flagNameMessageArray(channelIndex) Is Nothing, "", ";") & flagArray(channelIndex)(flagIndex).Name
                    flagValueMessageArray(channelIndex) &= IIf(flagValueMessageArray(channelIndex) Is Nothing, "", ";") & flagArray(channelIndex)(flagIndex).Value
                    flagTextMessageArray(channelIndex) &= IIf(flagTextMessageArray(channelIndex) Is Nothing, "", ";") & flagArray(channelIndex)(flagIndex).Text
                    flagVisibleMessageArray(channelIndex) &= IIf(flagVisibleMessageArray(channelIndex) Is Nothing, "", ";") & flagArray(channelIndex)(flagIndex).OnlineBarVisible
                Next
            End If

            ' Attached values are matched to channels by index, and a Nothing value is written as
            ' an empty entry.
            If attachedValueArray IsNot Nothing AndAlso attachedValueArray.Length > 0 Then
                If attachedValueArray(channelIndex) Is Nothing Then
                    attachedStringArray(channelIndex) = ""
                Else
                    attachedStringArray(channelIndex) = attachedValueArray(channelIndex).ToString()
                End If

            End If
        Next

        ' This block order is what ReadStreamHeader indexes by: 0 to 3 scalars, 4 to 9 per-channel
        ' data, 10 attached values, 11 to 14 flags, which the reader locates from the end of the
        ' array.
        Me._dataLoggerWriter.WriteHeader(New String()() {channelCountArray, samplesCountArray, startDateArray, endDateArray, _
                               rangeYminessageArray, _
                               rangeYmaxessageArray, _
                               rangeYunitMessageArray, _
                               rangeYnameMessageArray, _
                               penColorStringMessageArray, _
                               uniqueStringMessageArray, _
                               attachedStringArray, _
                               flagNameMessageArray, _
                               flagValueMessageArray, _
                               flagTextMessageArray, _
                               flagVisibleMessageArray})
    End Sub

    ''' <summary>
    ''' sampleDate is the offset in milliseconds from the header start date; ReadStreamSample adds
    ''' it back to that date.
    ''' </summary>
    Public Sub WriteStreamSample(sender As INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer, sampleDate As Integer, sampleValue As Single, ParamArray attachedValueArray() As Object) Implements INTERFACEs.IPointStreamWriter.WriteStreamSample
        ' Keeps the last sample number, which WriterSampleCount reports.
        Me._writerSampleCount = sampleNr
        Dim values As New List(Of Object)
        ' The order sample number, channel number, date offset, value, then attached values is the
        ' order ReadStreamSample reads by position.
        values.Add(sampleNr)
        values.Add(channelNr)
        values.Add(sampleDate)
        values.Add(sampleValue)
        If attachedValueArray IsNot Nothing AndAlso attachedValueArray.Length > 0 Then
            values.AddRange(attachedValueArray)
        End If
        Me._dataLoggerWriter.WriteSample(values.ToArray)
        values.Clear()
        values = Nothing
    End Sub

    ''' <summary>
    ''' saves current opend stream as copy
    ''' </summary>
    ''' <param name="sourceFullFilename">source stream</param>
    ''' <param name="targetFullFilename">target stream</param>
    ''' <param name="startSampleNr">nr of first sample(start will be 1)</param>
    ''' <param name="endSampleNr">nr of last sample(max will be SampleCount)</param>
    Public Sub SaveStreamAsFile(sourceFullFilename As String, targetFullFilename As String, startSampleNr As Integer, endSampleNr As Integer, progressData As DALDATOR.Framework.Core.Classes.ProgressData) Implements IPointStreamWriter.SaveStreamAsFile
        ' Nothing is passed as sender to every stream call made here.
        Dim osiControl As INTERFACEs.IOsiControl = Nothing
        ' A reader or writer that is already open is reused and left open; only those opened here
        ' are closed in Finally.
        Dim viewerOfflineOpenedByMe As Boolean = False
        If Not Me.IsReaderOpen Then
            Me.OpenStreamReader(osiControl, sourceFullFilename)
            viewerOfflineOpenedByMe = True
        End If

        Dim writerOpenedByMe As Boolean = False

        Try
            If Not Me.IsWriterOpen Then
                Me.OpenStreamWriter(osiControl, targetFullFilename)
                writerOpenedByMe = True
            End If
            Dim channelCount As Integer
            Dim sampleCount As Integer
            Dim startDate As Date
            Dim endDate As Date
            Dim rangeYarray As RangeF()
            Dim rangeYunitArray As String()
            Dim rangeYnameArray As String()
            Dim penArray As Pen()
            Dim uniqueArray As UniqueState()
            Dim flagArray As OsiFlagData()()
            Dim attachedValueArray As Object()

            Dim sampleDateFromFile As Date
            Dim sampleValueFromFile As Single

            Dim rangeXfromFile As RangeF
            Dim rangeXcorrected As RangeF

            'read the header
            Me.ReadStreamHeader(osiControl, channelCount, sampleCount, startDate, endDate, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, flagArray, attachedValueArray)
            ' Valid sample numbers in the source run from 1 to its sample count.
            rangeXfromFile = New RangeF(1, sampleCount)
            'sampleValue must be between given start and end sample number
            rangeXcorrected = New RangeF(startSampleNr, endSampleNr)
            ' A reversed range is swapped, so start 10 and end 3 copy samples 3 to 10.
            If rangeXcorrected.Diff < 0 Then rangeXcorrected = rangeXcorrected.Reverse
            startSampleNr = CInt(rangeXcorrected.Min)
            endSampleNr = CInt(rangeXcorrected.Max)
            'since data logger data file contains not only data but time, a sample must exist(no real)
            If Not rangeXfromFile.Contains(startSampleNr) Then Throw New ArgumentOutOfRangeException("startSampleNr")
            'since data logger data file contains not only data but time, a sample must exist(no real)
            If Not rangeXfromFile.Contains(endSampleNr) Then Throw New ArgumentOutOfRangeException("endSampleNr")
            'write the header
            Me.WriteStreamHeader(osiControl, channelCount, sampleCount, startDate, endDate, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, flagArray, attachedValueArray)

            ' Progress counts source samples, since every source sample is read.
            progressData.SetMaximum(sampleCount)
            Dim targetSampleNr As Integer = 0

            Dim attachedValuesFromFileArray As Object() = Nothing
            ' Every sample and channel is read in file order, even outside the range, because the
            ' reader only returns its next line and ReadStreamSample checks the line's sample and
            ' channel numbers.
            For sourceSampleNr = 1 To sampleCount
                For channelNr = 1 To channelCount
                    attachedValuesFromFileArray = Nothing
                    Me.ReadStreamSample(osiControl, channelNr, sourceSampleNr, sampleDateFromFile, sampleValueFromFile, attachedValuesFromFileArray)
                    'copies only if sample is inside range
                    If sourceSampleNr >= startSampleNr AndAlso sourceSampleNr <= endSampleNr Then
                        ' Target samples are renumbered from 1, counted once per sample on channel
                        ' 1; copying source samples 3 to 5 writes samples 1 to 3.
                        If channelNr = 1 Then
                            targetSampleNr += 1
                        End If
                        ' The date of the first copied sample becomes the new start date, so its
                        ' offset is 0. If source sample 5 is at +2000 ms and 6 at +3000 ms, sample
                        ' 6 is written as 1000. When start and end are the same sample, both dates
                        ' are taken from that sample.
                        If sourceSampleNr = startSampleNr Then startDate = sampleDateFromFile
                        If sourceSampleNr = endSampleNr Then endDate = sampleDateFromFile
                        Me.WriteStreamSample(osiControl, channelNr, targetSampleNr, (sampleDateFromFile - startDate).TotalMilliseconds, sampleValueFromFile, attachedValuesFromFileArray)
                    End If
                Next
                progressData.SetValue(sourceSampleNr, New Classes.ProgressData)
            Next

            ' The header is written again with the copied sample count and the dates of the first
            ' and last copied samples.
            Me.WriteStreamHeader(osiControl, channelCount, targetSampleNr, startDate, endDate, rangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, flagArray, attachedValueArray)
        Finally
            'close reader which ist inside this methode opend
            If viewerOfflineOpenedByMe Then Me.CloseStreamReader()
            'close writer which ist inside this methode opend
            If writerOpenedByMe Then Me.CloseStreamWriter()
        End Try

    End Sub

#Region "reader"

#Region "writer"

    Public ReadOnly Property IsWriterOpen As Boolean Implements IPointStreamWriter.IsWriterOpen
        Get
            Return Me._dataLoggerWriter IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property WriterSampleCount As Integer Implements IPointStreamWriter.WriterSampleCount
        Get
            Return _writerSampleCount
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Creates a reader at the file start; ReadStreamHeader must be called before samples are read.
    ''' </summary>
    Public Sub OpenStreamReader(sender As INTERFACEs.IOsiControl, fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader
        _dataLoggerReader = New DataLoggerReader(fullFilename)
    End Sub

    Public Sub CloseStreamReader() Implements INTERFACEs.IPointStreamReader.CloseStreamReader
        ' Does nothing when no reader exists, so Dispose and SaveStreamAsFile can call it without
        ' checking first.
        If _dataLoggerReader IsNot Nothing Then
            _dataLoggerReader.Close()
            _dataLoggerReader.Dispose()
            _dataLoggerReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Parses the blocks in the order WriteStreamHeader writes them; the ByRef arrays are resized
    ''' to channelCount, which keeps entries a caller already placed in them.
    ''' </summary>
    Public Sub ReadStreamHeader(sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Core.Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, ByRef uniqueArray() As Core.Enums.UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamHeader
        Dim messageStringArray As String()() = _dataLoggerReader.ReadHeader()
        channelCount = CInt(messageStringArray(0)(0))
        samplesCount = CInt(messageStringArray(1)(0))
        ' Dates come back from the stored Ticks.
        startDate = New Date(CLng(messageStringArray(2)(0)))
        endDate = New Date(CLng(messageStringArray(3)(0)))
        Array.Resize(rangeYarray, channelCount)
        Array.Resize(rangeYunitArray, channelCount)
        Array.Resize(rangeYnameArray, channelCount)
        Array.Resize(penArray, channelCount)
        Array.Resize(uniqueArray, channelCount)

        For index As Integer = 0 To channelCount - 1
            rangeYarray(index).Min = CDbl(messageStringArray(4)(index))
            rangeYarray(index).Max = CDbl(messageStringArray(5)(index))
            rangeYunitArray(index) = messageStringArray(6)(index)
            rangeYnameArray(index) = messageStringArray(7)(index)
            ' An empty colour or unique entry leaves that pen or unique state as it was.
            If messageStringArray(8)(index) <> "" Then penArray(index) = New Pen(System.Drawing.Color.FromArgb(CInt(messageStringArray(8)(index))))
            If messageStringArray(9)(index) <> "" Then uniqueArray(index) = CType(CInt(messageStringArray(9)(index)), Enums.UniqueState)
        Next
        Me._rangeXstartDate = startDate

        Me._readerSampleCount = samplesCount

        ' Block 10 is read as attached values when all fifteen blocks are present, or when the last
        ' block's first entry holds no ';'.
        If messageStringArray.Length > 14 OrElse (messageStringArray.Length > 10 AndAlso messageStringArray(messageStringArray.Length - 1).Length > 0 AndAlso Not messageStringArray(messageStringArray.Length - 1)(0).Contains(_splittChar)) Then

            'attached
            Array.Resize(attachedValueArray, messageStringArray(10).Length)
            ' Attached values are returned as the strings read from the file.
            For attachedIndex As Integer = 0 To messageStringArray(10).Length - 1
                attachedValueArray(attachedIndex) = messageStringArray(10)(attachedIndex)
            Next
        End If

        ' Flag blocks are taken to be the last four blocks, recognised when at least the fourteen
        ' blocks the writer writes without attached values are present with a filled first flag
        ' entry, or by a ';' in their first entries. Names, values, texts and visibility are split
        ' per channel and paired by position.
        If (messageStringArray.Length > 13 AndAlso messageStringArray(messageStringArray.Length - 1).Length > 0 AndAlso messageStringArray(messageStringArray.Length - 1)(0) <> "") OrElse (messageStringArray.Length > 3 AndAlso messageStringArray(messageStringArray.Length - 1).Length > 0 AndAlso messageStringArray(messageStringArray.Length - 1)(0).Contains(_splittChar) AndAlso messageStringArray(messageStringArray.Length - 2).Length > 0 AndAlso messageStringArray(messageStringArray.Length - 2)(0).Contains(_splittChar) AndAlso messageStringArray(messageStringArray.Length - 3).Length > 0 AndAlso messageStringArray(messageStringArray.Length - 3)(0).Contains(_splittChar) AndAlso messageStringArray(messageStringArray.Length - 3).Length > 0 AndAlso messageStringArray(messageStringArray.Length - 4)(0).Contains(_splittChar)) Then
            'flags
            Dim flagList As New List(Of OsiFlagData())
            For channelIndex As Integer = 0 To channelCount - 1
                ' Each channel's entry in the four flag blocks is split at the separator, and the
                ' parts are paired by index.
                Dim flagNameArray As String() = messageStringArray(messageStringArray.Length - 4)(channelIndex).Split(_splittChar)
                Dim flagValueArray As String() = messageStringArray(messageStringArray.Length - 3)(channelIndex).Split(_splittChar)
                Dim flagTextArray As String() = messageStringArray(messageStringArray.Length - 2)(channelIndex).Split(_splittChar)
                Dim flagVisibleArray As String() = messageStringArray(messageStringArray.Length - 1)(channelIndex).Split(_splittChar)
                Dim flagList2 As New List(Of OsiFlagData)
                ' A channel stored without flags gets the temperature flags.
                If flagNameArray.Length > 1 OrElse flagNameArray(0) <> "" Then
                    For flagIndex As Integer = 0 To flagNameArray.Length - 1
                        ' Values are parsed with CSng and visibility with CBool; rebuilt flags
                        ' carry no bitmap and OsiFlagParam.All.
                        flagList2.Add(New OsiFlagData(flagNameArray(flagIndex), CSng(flagValueArray(flagIndex)), flagTextArray(flagIndex), CType(Nothing, Bitmap), CBool(flagVisibleArray(flagIndex)), Enums.OsiFlagParam.All))
                    Next
                Else
                    flagList2.AddRange(OsiFlagCollection.TemperaturFlags.ToArray)
                End If
                flagList.Add(flagList2.ToArray)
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

    Public Sub ReadStreamSample(sender As INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamSample
        ' The reader returns its next line whatever numbers are asked for, so a mismatch in sample
        ' or channel number means samples were not read in file order.
        Dim sampleStringArray As String() = _dataLoggerReader.ReadSample(sampleNr, channelNr)
        If CDbl(sampleStringArray(0)) <> sampleNr Then Throw New Exception(String.Format("current sample number from file ={0} is not equal current viewer read sample ={1} @channel ={2}", sampleStringArray(0), sampleNr, channelNr))
        If CDbl(sampleStringArray(1)) <> channelNr Then Throw New Exception(String.Format("current channel number from file ={0} is not equal current viewer read channel ={1} @sample ={2}", sampleStringArray(1), channelNr, sampleNr))
        ' With a header start date of 10:00:00 and a stored offset of 1500, the sample date
        ' becomes 10:00:01.5.
        sampleDate = Me._rangeXstartDate
        sampleDate = sampleDate.AddMilliseconds(CDbl(sampleStringArray(2)))
        sampleValue = CSng(sampleStringArray(3))
        ' Fields after the fourth are attached values; when there are none, attachedValueArray
        ' keeps what was passed in.
        If sampleStringArray.Length > 4 Then
            Array.Resize(attachedValueArray, sampleStringArray.Length - 4)
            For index As Integer = 0 To sampleStringArray.Length - 4 - 1
                attachedValueArray(index) = sampleStringArray(4 + index)
            Next
        End If

        sampleStringArray = Nothing
    End Sub

#End Region

    Public ReadOnly Property FileExtention As String Implements IPointStreamDataLogger.FileExtention
        Get
            ' Extension used for data logger files.
            Return ".dl.txt"
        End Get
    End Property
    Public ReadOnly Property FileExtentionDescription As String Implements IPointStreamDataLogger.FileExtentionDescription
        Get
            Return "data logger file"
        End Get
    End Property

#Region "reader"

    Public ReadOnly Property IsReaderOpen As Boolean Implements IPointStreamReader.IsReaderOpen
        Get
            Return Me._dataLoggerReader IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ReaderSampleCount As Integer Implements IPointStreamReader.ReaderSampleCount
        Get
            Return _readerSampleCount
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Adds no members and behaves as PointStreamViewerDataLogger.
''' </summary>
Public Class DataLogger
    Inherits PointStreamViewerDataLogger

End Class
