' Reads a tab-separated measurement file for a point-stream viewer. The header row must begin with
' the columns Date, Time and "Sec after 00:00", followed by one column per channel.
' OpenStreamReader only stores the path. ReadStreamHeader then opens the file, checks the header,
' and scans every data line once to get the sample count, first and last timestamps, channel names
' and value ranges; it then reopens the file so the reader sits on the first data line.
' ReadStreamSample then moves forward one line per new sample number and serves every channel of
' that sample from a cached array.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.HELPERs
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Public Class RoiDReader
    Implements IDisposableEx, IPointStreamReader, IPointStreamViewerPaint

    Private _FullFilename As String
    Private _StreamReader As StreamReader
    ''' <summary>
    ''' No file is opened here, so ReadStreamHeader must follow before any sample is read.
    ''' </summary>
    Private Sub IPointStreamReader_OpenStreamReader(sender As IOsiControl, fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        _FullFilename = fullFilename
    End Sub
    Private Sub IPointStreamReader_CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        ' Returns at once when no reader is open, so calling it again or disposing after a close
        ' does nothing.
        If (_StreamReader Is Nothing) Then Exit Sub
        _StreamReader.Close()
        _StreamReader.Dispose()
        _StreamReader = Nothing
    End Sub
    Private Sub IPointStreamReader_ReadStreamHeader(sender As IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As Pen, ByRef uniqueArray() As UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader

        Me._StreamReader = New StreamReader(Me._FullFilename)
        analyseReadLine_checkSupported()
        analyseReadLine_Header(channelCount, samplesCount, startDate, endDate, rangeYarray, rangeYnameArray)

        ' The header scan reads to the end of the stream, so the file is closed and opened again
        ' for the sample pass.
        IPointStreamReader_CloseStreamReader()
        Me._StreamReader = New StreamReader(Me._FullFilename)
        ' Discards the header row so the next ReadLine returns the first data line.
        Me._StreamReader.ReadLine()
        ' Starts at -1 so that a first request for sample 0 is greater and triggers a read.
        _SampleNr = -1

        'satu kanäle pyrometer
        If (rangeYnameArray IsNot Nothing AndAlso rangeYnameArray.Length > 1) AndAlso _
            (rangeYnameArray(0).ToLower IsNot Nothing AndAlso rangeYnameArray(0).ToLower = "pyrometer") Then

            ' Only when the first channel is named "pyrometer" in any casing and there are at
            ' least two channels is uniqueArray sized to the channel count, with channel 0 marked
            ' IsTrue and the rest UnInitialisiert; otherwise it is returned as passed.
            Array.Resize(uniqueArray, rangeYnameArray.Length)
            For i As Integer = 0 To uniqueArray.Length - 1
                If i = 0 _
                    Then uniqueArray(i) = UniqueState.IsTrue _
                    Else uniqueArray(i) = UniqueState.UnInitialisiert
            Next

        End If

        ' One flag array per channel, each from its own call to TemperaturFlags.ToArray().
        Dim tmp_list As New List(Of OsiFlagData())
        For a As Integer = 1 To channelCount
            tmp_list.Add(OsiFlagCollection.TemperaturFlags.ToArray())
        Next
        flagArray = tmp_list.ToArray()

    End Sub

    ''' <summary>
    ''' Number of the last sample line read; ReadStreamSample compares each request against it.
    ''' </summary>
    Dim _SampleNr As Integer

    Dim _SampleDate As DateTime
    ''' <summary>
    ''' Values of the current line; channel n sits at index n - 1.
    ''' </summary>
    Dim _SampleValueArray() As Single
    Private Sub IPointStreamReader_ReadStreamSample(sender As IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef [date] As Date, ByRef value As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample

        ' Sized to the channel count on the first call, which relies on the header columns already
        ' being saved.
        If _SampleValueArray Is Nothing Then
            Array.Resize(_SampleValueArray, _HeaderInfoSavedArray.Length - _HeaderInfoConst.Length)
        End If

        ' The number is not used to seek. Channels 1 to 3 of sample 5 read one line and reuse it,
        ' a jump from 5 to 9 reads only the next line, and a lower number returns the cached line.
        If (sampleNr > _SampleNr) Then
            _SampleNr = sampleNr
            analyseReadLine_Sample(_StreamReader.ReadLine(), _SampleDate, _SampleValueArray)
        End If
        [date] = _SampleDate
        ' channelNr is 1-based; 0 or a number above the channel count throws
        ' IndexOutOfRangeException.
        value = _SampleValueArray(channelNr - 1)

    End Sub
    Protected Overridable ReadOnly Property FileExtention As String
        Get
            Return ".RoiD"
        End Get
    End Property
    Protected Overridable ReadOnly Property FileExtentionDescription() As String
        Get
            Return "Thermal imaging record"
        End Get
    End Property

    Private _HeaderInfoReadLine As String
    Private _HeaderInfoSavedArray() As String

    ''' <summary>
    ''' The first line must split on tabs into at least three columns, and the first three must
    ''' equal _HeaderInfoConst exactly and case-sensitively; anything else raises
    ''' NotSupportedException. The saved columns then give the column count that later steps check
    ''' against.
    ''' </summary>
    Private Sub analyseReadLine_checkSupported()
        Me._HeaderInfoReadLine = Me._StreamReader.ReadLine()
        If String.IsNullOrEmpty(Me._HeaderInfoReadLine) Then Throw New NotSupportedException()
        Me._HeaderInfoSavedArray = Me._HeaderInfoReadLine.Split(Chr(9))
        If (Me._HeaderInfoSavedArray Is Nothing) OrElse (Me._HeaderInfoSavedArray.Length < Me._HeaderInfoConst.Length) Then
            Throw New NotSupportedException()
        Else
            For i As Integer = 0 To Me._HeaderInfoConst.Length - 1
                If Me._HeaderInfoSavedArray(i) <> Me._HeaderInfoConst(i) Then
                    Throw New NotSupportedException()
                End If
            Next
        End If
    End Sub

    Private Sub analyseReadLine_Header(ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As RangeF, ByRef rangeYnameArray() As String)

        ' Example: the header "Date, Time, Sec after 00:00, A, B" has 5 columns, and 5 - 3 gives 2
        ' channels.
        channelCount = Me._HeaderInfoSavedArray.Length - Me._HeaderInfoConst.Length
        analyseReadLine_header_Name(rangeYnameArray)

        Dim readLine As String = Nothing
        ' Channel 1 gets its own range, and all other channels share one combined range.
        Dim rangeYArray1 As New RangeF(Int32.MaxValue, Int32.MinValue)
        Dim rangeYArray2 As New RangeF(Int32.MaxValue, Int32.MinValue)

        Dim sampleValueArray() As Single = Nothing
        Array.Resize(sampleValueArray, channelCount)
        ' Starts after the header row and increments samplesCount once per remaining line.
        While Not Me._StreamReader.EndOfStream
            samplesCount += 1
            readLine = Me._StreamReader.ReadLine()

            ' The first line gives startDate and the last gives endDate. Middle dates are
            ' discarded. With a single sample line, endDate is set to startDate.
            If samplesCount = 1 Then
                analyseReadLine_Sample(readLine, startDate, sampleValueArray)
                If Me._StreamReader.EndOfStream Then endDate = startDate
            ElseIf Me._StreamReader.EndOfStream Then
                analyseReadLine_Sample(readLine, endDate, sampleValueArray)
            Else
                analyseReadLine_Sample(readLine, Nothing, sampleValueArray)
            End If
            For i As Integer = 1 To sampleValueArray.Length
                If (i = 1) Then
                    Me.FindMxMin(sampleValueArray(i - 1), rangeYArray1)
                Else
                    Me.FindMxMin(sampleValueArray(i - 1), rangeYArray2)
                End If
            Next
        End While

        rangeYArray1 = rangeYArray1.Spread(100)
        rangeYArray2 = rangeYArray2.Spread(100)

        ' The first entry is channel 1's range, followed by channelCount - 1 copies of the shared
        ' range; with one channel only the first is present.
        Dim tmp_list As New List(Of RangeF)
        tmp_list.Add(rangeYArray1)
        For a As Integer = 1 To channelCount - 1
            tmp_list.Add(rangeYArray2)
        Next
        rangeYarray = tmp_list.ToArray()

    End Sub

    ''' <summary>
    ''' Takes the range ByRef so the widened bounds reach the caller's variable.
    ''' </summary>
    Private Sub FindMxMin(value As Single, ByRef range As RangeF)

        If (value > range.Max) Then range.Max = value
        If (value < range.Min) Then range.Min = value

    End Sub

    Private Sub analyseReadLine_Sample(readLine As String, ByRef sampleDate As Date, ByRef sampleValueArray() As Single)

        If String.IsNullOrEmpty(readLine) Then Throw New NotSupportedException()
        Dim lineItemArray() As String = readLine.Split(Chr(9))
        lineItemArray = readLine.Split(Chr(9))
        ' This check accepts surplus columns, but analyseReadLine_Vlue then requires exactly the
        ' header's column count.
        If (lineItemArray Is Nothing) OrElse (lineItemArray.Length < Me._HeaderInfoSavedArray.Length) Then
            Throw New NotSupportedException()
        End If
        ' The first three columns hold the date, the time and the seconds field.
        analyseReadLine_Date(
                        New String() {lineItemArray(0), lineItemArray(1), lineItemArray(2)},
                        sampleDate)
        analyseReadLine_Vlue(lineItemArray, sampleValueArray)
    End Sub

    Private Sub analyseReadLine_Date(itemArray() As String, ByRef [date] As Date)

        If (itemArray Is Nothing) OrElse (itemArray.Length <> 3) Then Throw New NotSupportedException()

        ' Date.Parse uses the current culture, so the date and time text must match it.
        [date] = Date.Parse(String.Format("{0} {1}",
                                         itemArray(0),
                                         itemArray(1)
                                              )
            )
        'datum formatieren
        [date] = [date].AddMilliseconds(Mid(itemArray(2), 6, 3))
    End Sub

    Private Sub analyseReadLine_Vlue(lineItemArray() As String, ByRef sampleValueArray() As Single)

        If (lineItemArray Is Nothing) OrElse (lineItemArray.Length <> Me._HeaderInfoSavedArray.Length) Then Throw New NotSupportedException()
        ' Array.Resize keeps existing elements, so an empty cell leaves that channel's value from
        ' the previous line, or 0 on the first line.
        Array.Resize(sampleValueArray, Me._HeaderInfoSavedArray.Length - Me._HeaderInfoConst.Length)
        For i As Integer = Me._HeaderInfoConst.Length To lineItemArray.Length - 1
            If Not String.IsNullOrEmpty(lineItemArray(i)) Then
                ' The implicit String-to-Single conversion follows the current culture and throws
                ' on non-numeric text.
                sampleValueArray(i - Me._HeaderInfoConst.Length) = lineItemArray(i)
            End If
        Next

    End Sub

    Private Sub analyseReadLine_header_Name(ByRef rangeYnameArray() As String)

        ' Channel names are the header columns after the three fixed ones.
        Array.Resize(rangeYnameArray, Me._HeaderInfoSavedArray.Length - Me._HeaderInfoConst.Length)
        For i As Integer = Me._HeaderInfoConst.Length To Me._HeaderInfoSavedArray.Length - 1
            rangeYnameArray(i - Me._HeaderInfoConst.Length) = Me._HeaderInfoSavedArray(i)
        Next

    End Sub

    ''' <summary>
    ''' The length of this array, 3, is the offset between a file column and its channel index.
    ''' </summary>
    Private ReadOnly _HeaderInfoConst As String() = New String() {"Date", "Time", "Sec after 00:00"}
#Region " IDisposableEx "

    Public Sub New()
    End Sub

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        <DebuggerNonUserCode()> Get
            Return _IsDisposed
        End Get
    End Property

    Dim _IsDisposed As Boolean
    ''' <summary>
    ''' The reader is closed only when disposing is True, but the flag is set in every case, so a
    ''' second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._IsDisposed Then
            If disposing Then IPointStreamReader_CloseStreamReader()
        End If
        Me._IsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposableEx.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Private _PrePaintDate As Date
    ''' <summary>
    ''' Records the time at which painting starts.
    ''' </summary>
    Public Sub PrePaint(sender As IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PrePaint
        Me._PrePaintDate = Now
    End Sub

    Private _PostPaintDate As Date
    ''' <summary>
    ''' Records the time at which painting ends.
    ''' </summary>
    Public Sub PostPaint(sender As IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PostPaint
        Me._PostPaintDate = Now
    End Sub

End Class
