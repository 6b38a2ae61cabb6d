' Reads a tab-separated thermal record as a point stream for a viewer, with one row per sample and
' one column per channel after three leading time columns. OpenStreamReader only stores the path.
' ReadStreamHeader then validates the first line, scans every row once to count samples, find the
' first and last timestamps and the value ranges, and reopens the file just past the header. After
' that, ReadStreamSample reads one row forward each time the sample number rises, and it caches
' the date and all channel values so the other channels of the same sample come from the cache.
' The header columns kept in _HeaderInfoSavedArray fix the channel count that every parse step
' checks against.
Partial Class RoiDReader
    Implements INTERFACEs.IDisposableEx
    Implements INTERFACEs.IPointStreamReader, INTERFACEs.IPointStreamViewerPaint

#Region "viewer PAINT interface"

    ''' <summary>
    ''' Records when painting starts; PostPaint records the end time in its own field.
    ''' </summary>
    Public Sub PrePaint(sender As INTERFACEs.IOsiControl, e As PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PrePaint

        _PrePaintDate = Now

    End Sub

    Public Sub PostPaint(sender As INTERFACEs.IOsiControl, e As PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PostPaint
        _PostPaintDate = Now
    End Sub

#End Region 'Implements INTERFACEs.IPointStreamViewerPaint

#Region "read interface"

    ''' <summary>
    ''' Only the path is kept here. ReadStreamHeader opens the file, so it must be called before any
    ''' sample is read.
    ''' </summary>
    Private Sub OpenStreamReader(sender As INTERFACEs.IOsiControl, fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader
        _FullFilename = fullFilename
    End Sub

    Private Sub CloseStreamReader() Implements INTERFACEs.IPointStreamReader.CloseStreamReader
        If _StreamReader IsNot Nothing Then
            _StreamReader.Close()
            _StreamReader.Dispose()
            _StreamReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the header outputs from a full pass over the file. For example, a first line "Date,
    ''' Time, Sec after 00:00, Pyrometer, T2" gives channelCount 2 and the names Pyrometer and T2.
    ''' samplesCount is only added to, so the caller must pass it in as zero. Any format problem
    ''' throws NotSupportedException.
    ''' </summary>
    Private Sub ReadStreamHeader(sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer,
                                 ByRef startDate As Date, ByRef endDate As Date,
                                 ByRef rangeYarray() As Structures.RangeF,
                                 ByRef rangeYunitArray() As String,
                                 ByRef rangeYnameArray() As String,
                                 ByRef penArray() As Pen,
                                 ByRef uniqueArray() As Enums.UniqueState,
                                 ByRef flagArray As OsiFlagData()(),
                                 ByRef attachedValueArray As Object()) Implements INTERFACEs.IPointStreamReader.ReadStreamHeader

        ' Closing first lets the header be read again on a reader that is already open, without
        ' leaving the previous stream open.
        Me.CloseStreamReader()
        _StreamReader = New IO.StreamReader(_FullFilename)

        'check file format
        Me.analyseReadLine_checkSupported()

        'look for needed objects in the file (startdate, datachannel names)
        Me.analyseReadLine_Header(channelCount, samplesCount, startDate, endDate, rangeYarray, rangeYnameArray)

        'reload the from start
        _StreamReader.Close()
        ' The scan left the reader at the end of the file, so the file is reopened and its header
        ' line skipped. With _SampleNr reset to -1, the first request for sample 0 or higher then
        ' reads the first data row.
        _StreamReader = New IO.StreamReader(_FullFilename)
        _StreamReader.ReadLine()

        'reset saved Samplenr
        _SampleNr = -1

        'never saved with a temp ... so no change in uniqueness
        If rangeYnameArray IsNot Nothing AndAlso rangeYnameArray.Length > 1 Then

            ' The name is matched case-insensitively. A first channel named "Pyrometer" marks
            ' channel 0 as None and every other channel as Unknown; for any other name,
            ' uniqueArray is left as passed in.
            If rangeYnameArray(0).ToLower IsNot Nothing AndAlso rangeYnameArray(0).ToLower = "pyrometer" Then 'DE kann wieder pyromter sein oder abweichend ..wird als 2d pyrmeter interpretiert
                Array.Resize(uniqueArray, rangeYnameArray.Length)
                For index = 0 To uniqueArray.Length - 1

                    If index = 0 Then
                        uniqueArray(index) = Enums.UniqueState.None
                    Else
                        uniqueArray(index) = Enums.UniqueState.Unknown
                    End If
                Next
            End If
        End If


        Dim resultFlagList As New List(Of OsiFlagData())

        ' Each channel from 1 to channelCount gets its own array built by ToArray from
        ' OsiFlagCollection.TemperaturFlags.
        For cnt = 1 To channelCount
            resultFlagList.Add(OsiFlagCollection.TemperaturFlags.ToArray)
        Next

        flagArray = resultFlagList.ToArray


    End Sub

    Private _SampleNr As Integer
    Private _SampleDate As DateTime
    Private _SampleValueArray As Single()

    ''' <summary>
    ''' channelNr is 1-based. A row is read only when sampleNr is greater than the last one read,
    ''' and only one row per such call. Samples must therefore be requested in ascending steps of
    ''' one for each number to match its row. A request for a lower or equal number returns the
    ''' cached row.
    ''' </summary>
    Private Sub ReadStreamSample(sender As INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer,
                                 ByRef [date] As Date, ByRef value As Single, ByRef attachedValueArray As Object()) Implements INTERFACEs.IPointStreamReader.ReadStreamSample

        If _SampleValueArray Is Nothing Then
            ' Sized to the channel count, for example 5 header columns minus 3 gives 2. This
            ' relies on the header already read by ReadStreamHeader.
            Array.Resize(_SampleValueArray, _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length)
        End If

        If sampleNr > _SampleNr Then
            _SampleNr = sampleNr

            Me.analyseReadLine_Sample(_StreamReader.ReadLine, _SampleDate, _SampleValueArray)

        Else

            'OCCURS WHEN GO TO NEXT CHANNEL IN THE SCOPE

        End If

        [date] = _SampleDate
        value = _SampleValueArray(channelNr - 1)

    End Sub

#End Region 'Implements INTERFACEs.IPointStreamReader

#Region "defined by reader"

    Protected Overridable ReadOnly Property FileExtention As String Implements INTERFACEs.IPointStreamReader.FileExtention
        Get
            Return ".RoiD"
        End Get
    End Property

    Protected Overridable ReadOnly Property FileExtentionDescription As String Implements INTERFACEs.IPointStreamReader.FileExtentionDescription
        Get
            Return "Thermal imaging record"
        End Get
    End Property

#End Region 'Implements INTERFACEs.IPointStreamReader

#Region "privates"

    ''' <summary>
    ''' These are the fixed leading columns every supported file must start with. Their count is the
    ''' offset from a column index to its channel index.
    ''' </summary>
    Private _HeaderInfoConst As String() = {"Date", "Time", "Sec after 00:00"}

    Private Sub analyseReadLine_checkSupported()


        ' The split header line becomes the reference length that every later row is checked
        ' against.
        _HeaderInfoReadLine = _StreamReader.ReadLine

        If String.IsNullOrEmpty(_HeaderInfoReadLine) Then Throw New NotSupportedException

        _HeaderInfoSavedArray = _HeaderInfoReadLine.Split(vbTab)

        If _HeaderInfoSavedArray Is Nothing OrElse _HeaderInfoSavedArray.Length < _HeaderInfoConst.Length Then Throw New NotSupportedException

        For i = 0 To _HeaderInfoConst.Length - 1

            ' Names are compared exactly and in order, so a different spelling or letter case
            ' rejects the file.
            If _HeaderInfoSavedArray(i) <> _HeaderInfoConst(i) Then Throw New NotSupportedException
        Next
    End Sub


    Private Sub analyseReadLine_Header(ByRef channelCount As Integer, ByRef samplesCount As Integer,
                                   ByRef startDate As DateTime, ByRef endDate As DateTime, ByRef rangeYarray() As Structures.RangeF, ByRef rangeYnameArray() As String)

        channelCount = _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length

        Me.analyseReadLine_header_Name(rangeYnameArray)

        Dim endReadline As String = Nothing

        ' Starting at Integer.MaxValue and Integer.MinValue lets the first value set both bounds.
        ' The first channel has its own range and all other channels share one. For example, rows
        ' with values 800 and 20, then 900 and 25, give main 800..900 and side 20..25 before
        ' spreading.
        Dim rangeYmain As New Structures.RangeF(Integer.MaxValue, Integer.MinValue)
        Dim rangeYSide As New Structures.RangeF(Integer.MaxValue, Integer.MinValue)

        Dim sampleValueArray As Single() = Nothing
        Array.Resize(sampleValueArray, channelCount)

        While _StreamReader.EndOfStream = False

            ' Each row counts as one sample; a blank row throws in analyseReadLine_Sample.
            samplesCount += 1
            endReadline = _StreamReader.ReadLine

            If samplesCount = 1 Then
                'START READLINE
                Me.analyseReadLine_Sample(endReadline, startDate, sampleValueArray)
                ' With only one data line, endDate is set equal to startDate.
                If _StreamReader.EndOfStream Then endDate = startDate
            Else
                ' The last line sets endDate.
                If _StreamReader.EndOfStream Then
                    'END READLINE
                    Me.analyseReadLine_Sample(endReadline, endDate, sampleValueArray)
                Else
                    'RANDOM READLINE
                    Me.analyseReadLine_Sample(endReadline, Nothing, sampleValueArray)
                End If
            End If


            For x = 1 To sampleValueArray.Length
                If x = 1 Then
                    Me.FindMxMin(sampleValueArray(x - 1), rangeYmain)
                Else
                    Me.FindMxMin(sampleValueArray(x - 1), rangeYSide)
                End If
            Next


        End While

        'resize range to enhance viewing

        rangeYmain = rangeYmain.Spread(100)
        rangeYSide = rangeYSide.Spread(100)

        Dim rangeYlist As New List(Of Structures.RangeF)
        rangeYlist.Add(rangeYmain)
        ' Only the first channel gets the main range; each other channel gets the shared side
        ' range.
        For i = 1 To channelCount - 1
            rangeYlist.Add(rangeYSide)
        Next

        rangeYarray = rangeYlist.ToArray
    End Sub

    Private Sub FindMxMin(value As Single, ByRef range As Structures.RangeF)
        If value > range.Max Then range.Max = value
        If value < range.Min Then range.Min = value
    End Sub

    Private Sub analyseReadLine_Sample(readLine As String, ByRef sampleDate As Date, ByRef sampleValueArray As Single())

        If String.IsNullOrEmpty(readLine) Then Throw New NotSupportedException


        Dim lineItemArray As String() = readLine.Split(vbTab)

        lineItemArray = readLine.Split(vbTab)


        ' This check allows extra columns, but analyseReadLine_Vlue then requires an exact match,
        ' so a row's column count must equal the header's.
        If lineItemArray Is Nothing OrElse lineItemArray.Length < _HeaderInfoSavedArray.Length Then Throw New NotSupportedException

        Me.analyseReadLine_Date(New String() {lineItemArray(0), lineItemArray(1), lineItemArray(2)}, sampleDate)

        Me.analyseReadLine_Vlue(lineItemArray, sampleValueArray)
    End Sub

    Private Sub analyseReadLine_Date(itemArray As String(), ByRef [date] As Date)

        If itemArray Is Nothing OrElse itemArray.Length <> 3 Then Throw New NotSupportedException

        [date] = DateTime.Parse(String.Format("{0} {1}", itemArray(0), itemArray(1)))
        ' Mid is 1-based, so characters 6 to 8 of the third column become milliseconds, e.g.
        ' "36000250" adds 250 ms. A shorter column yields "", and CDbl then throws.
        [date] = [date].AddMilliseconds(CDbl(Mid(itemArray(2), 6, 3)))

    End Sub

    Private Sub analyseReadLine_Vlue(lineItemArray As String(), ByRef sampleValueArray As Single())

        If lineItemArray Is Nothing OrElse lineItemArray.Length <> _HeaderInfoSavedArray.Length Then Throw New NotSupportedException
        ' The same array is reused across rows, so an empty cell keeps the previous row's value
        ' for that channel, or 0 in a newly sized array.
        Array.Resize(sampleValueArray, _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length)

        Dim i = _HeaderInfoConst.Length
        For index = i To lineItemArray.Length - 1
            If String.IsNullOrEmpty(lineItemArray(index)) = False Then
                ' The text is converted implicitly to Single, so non-numeric text throws.
                sampleValueArray(index - _HeaderInfoConst.Length) = lineItemArray(index)
            End If

        Next

    End Sub

    Private Sub analyseReadLine_header_Name(ByRef rangeYnameArray() As String)

        ' One name per channel, taken from the header columns after the three fixed ones.
        Array.Resize(rangeYnameArray, _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length)

        Dim i = _HeaderInfoConst.Length
        For index = i To _HeaderInfoSavedArray.Length - 1


            rangeYnameArray(index - _HeaderInfoConst.Length) = _HeaderInfoSavedArray(index)


        Next
    End Sub

#End Region 'privates

#Region "IDisposable Support"

    Private _IsDisposed As Boolean

    Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The stream is closed only when called from Dispose(). The flag is set on every call, so a
    ''' second call does nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then Me.CloseStreamReader()
        End If
        _IsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
