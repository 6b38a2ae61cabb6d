' Reads tab-separated point-stream logs whose first line names the columns Date, Time and Sec
' after 00:00, followed by one column per channel. OpenStreamReader only records the path.
' ReadStreamHeader opens the file and checks that first line. It then scans every data line once
' to count samples, take the first and last timestamps and gather value ranges, and reopens the
' file just past the header. ReadStreamSample consumes one line per new sample number and caches
' its date and values in fields shared by all channels of that sample, so samples must be
' requested in ascending order.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Public Class RoiDReader
  Implements IDisposableEx, IPointStreamReader, IPointStreamViewerPaint

#Region "CTOR"
  Public Sub New()

  End Sub
#End Region

#Region "PROPS"
  Private _IsDisposed As Boolean

  ''' <summary>
  ''' Opened by ReadStreamHeader and kept open for ReadStreamSample; Nothing before that and after
  ''' CloseStreamReader.
  ''' </summary>
  Protected _StreamReader As System.IO.StreamReader = Nothing

  ''' <summary>Only analysed once, cause all properties have to be set in the "ReadStreamHeader"-method and this changes shouldn't be regarded anymore</summary>
  Protected _HeaderInfoSavedArray() As String


  Private _HeaderInfoReadLine As String

  ''' <summary>Nothing is allowed to be changed to the keys in this array</summary>
  Private _HeaderInfoConst As String() = {"Date", "Time", "Sec after 00:00"}

  ''' <summary>
  ''' Set by OpenStreamReader and used by both passes of ReadStreamHeader, since the file is opened
  ''' twice.
  ''' </summary>
  Private _FullFilename As String

''' <summary>
''' Number of the sample whose line was read last; it is reset to -1 after the header pass so that
''' sample 0 triggers the first read.
''' </summary>
Private _SampleNr As Integer

''' <summary>Is allways reflecting the actual date of the actual sample</summary>
Protected _SampleDate As Date
''' <summary>Is allways reflecting the actual value-collection of the actual sample</summary>
Protected _SampleValueArray() As Single
#End Region

#Region "METHODS"

  ''' <summary>
  ''' Opening is deferred to ReadStreamHeader, so this must be called before it.
  ''' </summary>
  Private Sub IPointStreamReader_OpenStreamReader(sender As IOsiControl, fullFilename As String) Implements IPointStreamReader.OpenStreamReader
    _FullFilename = fullFilename

    'nothing to do here
  End Sub

  Private Sub IPointStreamReader_CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
    ' Returns at once when no stream is open, so ReadStreamHeader and Dispose can call it whether
    ' or not a stream exists.
    If _StreamReader Is Nothing Then Return
    _StreamReader.Close()
    _StreamReader.Dispose()
    _StreamReader = Nothing
  End Sub

  Private Sub IPointStreamReader_ReadStreamHeader(sender As IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray As RangeF(), ByRef rangeYunitArray As String(), ByRef rangeYnameArray As String(), ByRef penArray As Pen(), ByRef uniqueArray As Enums.UniqueState(), ByRef flagArray As DALDATOR.Core.Classes.OsiFlagData()(), ByRef attachedValueArray As Object()) Implements IPointStreamReader.ReadStreamHeader

    'read first line and check supported
    IPointStreamReader_CloseStreamReader()
    ' Any earlier stream is closed first, so a repeated header read starts again at the top of the
    ' file.
    _StreamReader = New System.IO.StreamReader(_FullFilename)
    analyseReadLine_checkSupported()

    'analyse header by doing the first iteration through the file
    'and retrieve min and max
    analyseReadLine_Header(channelCount, samplesCount, startDate, endDate, rangeYarray, rangeYnameArray)

    ' The header pass has read to the end of the file, so it is reopened and its column line
    ' skipped, leaving the reader on the first data line.
    _StreamReader.Dispose()
    _StreamReader = New System.IO.StreamReader(_FullFilename)
    _StreamReader.ReadLine() 'Header Info
    _SampleNr = -1

    If Not rangeYnameArray Is Nothing Then
      If rangeYnameArray.Length > 1 Then
        ' When there are at least two channels and the first is named pyrometer in any case, the
        ' first channel is marked not unique and all others unique; other names leave uniqueArray
        ' untouched.
        Select Case rangeYnameArray(0).ToLower
          Case "pyrometer"
            ReDim Preserve uniqueArray(rangeYnameArray.Length - 1)
            For i As Integer = 0 To uniqueArray.Length - 1
              If i = 0 Then 'Temperatur-Channel
                uniqueArray(i) = Enums.UniqueState.False
              Else 'Emis-Channel
                uniqueArray(i) = Enums.UniqueState.True
              End If
            Next
        End Select
      End If
    End If

    'set flag Array
    Dim _FlagArrayTemp As New Generic.List(Of OsiFlagData())
    ' Each channel receives its own TemperaturFlags.ToArray result, giving channelCount entries.
    For i As Integer = 1 To channelCount
		_FlagArrayTemp.Add(OsiFlagCollection.TemperaturFlags.ToArray)
    Next
    flagArray = _FlagArrayTemp.ToArray

  End Sub

  Private Sub IPointStreamReader_ReadStreamSample(sender As IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef [date] As Date, ByRef value As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample

	' Allocated on the first call with one slot per channel.
	If _SampleValueArray Is Nothing Then ReDim Preserve _SampleValueArray(_HeaderInfoSavedArray.Length - _HeaderInfoConst.Length - 1)

	' A line is read only for a sampleNr above the last one read, so all channels of one sample
	' share it; a lower number returns cached values without moving the stream.
	If sampleNr > _SampleNr Then
      _SampleNr = sampleNr
      analyseReadLine_Sample(_StreamReader.ReadLine, _SampleDate, _SampleValueArray)
	End If
	[date] = _SampleDate

  	' channelNr is 1-based: channel 1 reads slot 0.
  	value = _SampleValueArray(channelNr - 1)
  End Sub

  Protected Overridable ReadOnly Property FileExtention() As String Implements IPointStreamReader.FileExtention
    Get
      Return ".RoiD"
    End Get
  End Property

  Protected Overridable ReadOnly Property FileExtentionDescription() As String Implements IPointStreamReader.FileExtentionDescription
    Get
      Return "Thermal imaging record"
    End Get
  End Property

  Private Sub analyseReadLine_checkSupported()
    _HeaderInfoReadLine = _StreamReader.ReadLine()
    ' An empty or missing first line marks the file as unsupported.
    If String.IsNullOrEmpty(_HeaderInfoReadLine) Then Throw New NotSupportedException
    _HeaderInfoSavedArray = _HeaderInfoReadLine.Split(vbTab)
    If _HeaderInfoSavedArray Is Nothing OrElse _HeaderInfoSavedArray.Length < _HeaderInfoConst.Length Then Throw New NotSupportedException


    ' The first three column names must match _HeaderInfoConst in order; any further columns
    ' become channel names.
    For i As Integer = 0 To _HeaderInfoConst.Length - 1
      If _HeaderInfoSavedArray(i) <> _HeaderInfoConst(i) Then Throw New NotSupportedException
    Next
  End Sub

  Private Sub analyseReadLine_Header(ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As RangeF, ByRef rangeYnameArray() As String)

    ' Every column after the three fixed ones is a channel, so the columns Date, Time, Sec after
    ' 00:00, A, B give 2.
    channelCount = _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length

    analyseReadLine_header_Name(rangeYnameArray)

    Dim _Line As String = Nothing

    ' Seeded with Int32.MaxValue and Int32.MinValue so that the first value compared replaces both
    ' bounds.
    Dim myRangeMin As New RangeF(Int32.MaxValue, Int32.MinValue)
    Dim myRangeMax As New RangeF(Int32.MaxValue, Int32.MinValue)

	Dim valueArray() As Single = Nothing
	' Reused for every line, so an empty cell keeps the value from the previous line.
	ReDim Preserve valueArray(channelCount - 1)
    Do Until _StreamReader.EndOfStream

      ' Counts up from whatever value the caller passed in.
      samplesCount += 1

		_Line = _StreamReader.ReadLine
		' With a single sample line, endDate is set equal to startDate.
		If samplesCount = 1 Then
			analyseReadLine_Sample(_Line, startDate, valueArray)
			If _StreamReader.EndOfStream Then endDate = startDate

		ElseIf _StreamReader.EndOfStream Then
			analyseReadLine_Sample(_Line, endDate, valueArray)

		Else
			' Lines in the middle are parsed for their values only; their date goes to a discarded
			' temporary.
			analyseReadLine_Sample(_Line, Nothing, valueArray)
		End If

      ' The first channel widens myRangeMin, and every other channel shares myRangeMax.
      For i As Integer = 1 To valueArray.Length
        If i = 1 Then
          FindMxMin(valueArray(i - 1), myRangeMin)
        Else
          FindMxMin(valueArray(i - 1), myRangeMax)
        End If
      Next
    Loop
    'spread
    myRangeMin = myRangeMin.Spread(100)
    myRangeMax = myRangeMax.Spread(100)

    'set rangeYarray
    Dim _RangeYarray As New Generic.List(Of RangeF)
    ' The first channel gets its own range, and the remaining channelCount - 1 channels all
    ' receive the same shared range.
    _RangeYarray.Add(myRangeMin)

    For i As Integer = 1 To channelCount - 1
      _RangeYarray.Add(myRangeMax)
    Next
    rangeYarray = _RangeYarray.ToArray
  End Sub

  Private Sub FindMxMin(value As Single, ByRef range As RangeF)
    If value > range.Max Then range.Max = value
    If value < range.Min Then range.Min = value
  End Sub

  Private Sub analyseReadLine_Sample(readLine As String, ByRef sampleDate As Date, ByRef sampleValueArray() As Single)
	If String.IsNullOrEmpty(readLine) Then Throw New NotSupportedException

    Dim _LineArray() As String = readLine.Split(vbTab)
    _LineArray = readLine.Split(vbTab)
	' Lines shorter than the header are rejected here; analyseReadLine_Vlue then also rejects
	' longer ones.
	If _LineArray Is Nothing OrElse _LineArray.Length < _HeaderInfoSavedArray.Length Then Throw New NotSupportedException

	analyseReadLine_Date(New String() {_LineArray(0), _LineArray(1), _LineArray(2)}, sampleDate)

    analyseReadLine_Vlue(_LineArray, sampleValueArray)

  End Sub

Private Sub analyseReadLine_Date(itemArray() As String, ByRef [date] As Date)
    If IsNothing(itemArray) OrElse Not itemArray.Length = 3 Then Throw New NotSupportedException
    ' Date and Time are joined with a space and parsed by Date.Parse using the current culture.
    [date] = Date.Parse(String.Format("{0} {1}", itemArray(0), itemArray(1)))
    ' Three characters starting at position 6 of the third cell are converted by CDbl and added as
    ' milliseconds.
    [date] = [date].AddMilliseconds(CDbl(Mid(itemArray(2), 6, 3)))
  End Sub

  Private Sub analyseReadLine_Vlue(lineItemArray() As String, ByRef sampleValueArray() As Single)
    If IsNothing(lineItemArray) OrElse lineItemArray.Length <> _HeaderInfoSavedArray.Length Then Throw New NotSupportedException

	ReDim Preserve sampleValueArray(_HeaderInfoSavedArray.Length - _HeaderInfoConst.Length - 1)

	For i As Integer = _HeaderInfoConst.Length To lineItemArray.Length - 1
      ' Empty cells are skipped and keep the slot's previous value; other text is converted
      ' implicitly to Single.
      If Not String.IsNullOrEmpty(lineItemArray(i)) Then sampleValueArray(i - _HeaderInfoConst.Length) = lineItemArray(i)
    Next

  End Sub

  Private Sub analyseReadLine_header_Name(ByRef rangeYnameArray() As String)
    ReDim Preserve rangeYnameArray(_HeaderInfoSavedArray.Length - _HeaderInfoConst.Length - 1)
    For i As Integer = _HeaderInfoConst.Length To _HeaderInfoSavedArray.Length - 1
      rangeYnameArray(i - _HeaderInfoConst.Length) = _HeaderInfoSavedArray(i)
    Next
  End Sub

#Region "  IDisposableEx"

  Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
    <Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _IsDisposed
    End Get
  End Property

  Protected Overridable Shadows Sub Dispose(ByVal disposing As Boolean)
    ' The stream is closed only on the first disposal with disposing True, while IsDisposed is set
    ' on every call.
    If Not Me.IsDisposed Then
      If disposing Then
        IPointStreamReader_CloseStreamReader()
      End If
    End If
    ' Releases the stream if it is still open.
    Me._IsDisposed = True
  End Sub

  Public Shadows Sub Dispose() Implements IDisposableEx.Dispose
    ' Do not change this code.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

  Private _PrePaintDate As DateTime
  Private _PostPaintDate As DateTime

  ''' <summary>
  ''' Stores the time painting starts; PostPaint stores the time it ends.
  ''' </summary>
  Public Sub PrePaint(sender As IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PrePaint
    _PrePaintDate = Now
  End Sub

  Public Sub PostPaint(sender As IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PostPaint
    _PostPaintDate = Now
  End Sub

#End Region

End Class
