' Reads a temperature log text file for a point-stream viewer. ReadStreamHeader scans the whole
' file once: bracketed sample lines become two channels, and every other line is kept. It then
' reopens the file so ReadStreamSample can walk the samples from the start. Channel 1 advances the
' reader and fills the shared SampleData, which channel 2 then reuses, so calls go header first,
' then channel 1 before channel 2 for each sample. Selected kept lines become a text block that
' PrePaint draws under the plot and reserves space for, and the derived class only changes the
' expected file extension.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Helper
Imports System.Windows.Forms

Public Class SchmiedeReader
    Implements IDisposableEx
    Implements IPointStreamReader
    Implements IPointStreamViewerPaint

    ''' <summary>
    ''' Open reader over the current file; replaced on each OpenStreamReader and set to Nothing by
    ''' CloseStreamReader.
    ''' </summary>
    Friend _streamReader As IO.StreamReader
    ''' <summary>
    ''' Kept so ReadStreamHeader can reopen the same file after its full scan.
    ''' </summary>
    Private _fullFilename As String
    ''' <summary>
    ''' Every line of the file that did not parse as a sample, filled by ReadStreamHeader.
    ''' </summary>
    Friend _Lines As List(Of String)
    ''' <summary>
    ''' Info text built from kept lines; PrePaint draws nothing while it is empty.
    ''' </summary>
    Friend _SchmiedeText As String


#Region "IDisposableEX"
    Private _IsDisposed As Boolean

    ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Cleanup is managed only: it closes the reader and drops the file name and kept lines, and
    ''' the disposed flag is set on every call, including with disposing False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
                CloseStreamReader()
                _fullFilename = Nothing
                _Lines = Nothing
            End If
        End If
        _IsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "IPointStreamViewerPaint"
    Public Sub PostPaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PostPaint
    End Sub

    ''' <summary>
    ''' Runs before each paint; the padding is reset to zero first so a control with no text never
    ''' keeps space reserved by an earlier paint.
    ''' </summary>
    Public Sub PrePaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PrePaint
        'set padding so that other controls are showing correctly
        sender.SetCarSysPadding(New Padding(0))

        If String.IsNullOrEmpty(_SchmiedeText) Then
            Return
        End If

        If True Then
            sender.SetCarSysPadding(New Padding(0))
            Dim rec As Rectangle
            ' The cast assumes the IOsiControl is also a Windows Forms control; the strip spans
            ' its full width.
            rec.Width = CType(sender, System.Windows.Forms.Control).Width
            Dim textSize As Size = TextRenderer.MeasureText(_SchmiedeText, sender.Font)
            rec.Height = textSize.Height + 0
            ' The strip sits at x 5, one text height tall, with its bottom on the bottom of
            ' CarSysBounds.
            rec.Location = New Point(5, sender.CarSysBounds.Bottom - rec.Height)
            If rec = Constants.EmptyRectangle Then
                Return
            End If

            Using br As New System.Drawing.SolidBrush(CType(sender, System.Windows.Forms.Control).BackColor)
                e.Graphics.FillRectangle(br, rec)
            End Using
            If (Not String.IsNullOrEmpty(_SchmiedeText)) Then
                e.Graphics.DrawString(_SchmiedeText, sender.Font, Brushes.Gray, rec)
            End If

            ' Reserves the strip height plus 5 at the bottom, e.g. text 30 pixels high gives
            ' bottom padding 35, so the plot area leaves room for the strip.
            sender.SetCarSysPadding(New Padding(0, 0, 0, rec.Height + 5))
        End If

    End Sub
#End Region


#Region "IPointStreamReader"
    Public Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        ' Closing first means a repeated open never leaves the earlier reader open.
        CloseStreamReader()
        _streamReader = New IO.StreamReader(fullFilename)
        _fullFilename = fullFilename
    End Sub

    Public Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        If _streamReader Is Nothing Then
            Return
        End If
        _streamReader.Close()
        _streamReader = Nothing
    End Sub


    ''' <summary>
    ''' Scans to the end of the stream, where each line either updates the count, the dates and both
    ''' ranges or is kept in _Lines; the outputs then describe two fixed channels.
    ''' </summary>
    Public Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, _
                                ByRef startDate As Date, ByRef endDate As Date, _
                                ByRef rangeYarray() As RangeF, _
                                ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, _
                                ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, _
                                ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader

        ' Lines from an earlier header read are cleared so repeated calls do not accumulate.
        If _Lines Is Nothing Then
            _Lines = New List(Of String)
        Else
            _Lines.Clear()
        End If

        'reset ranges
        Dim rangeYa As New RangeF(Integer.MaxValue, Integer.MinValue)
        Dim rangeYb As New RangeF(Integer.MaxValue, Integer.MinValue)
        ' Both ranges start with Min at Integer.MaxValue and Max at Integer.MinValue so the first
        ' sample sets them.
        Do Until _streamReader.EndOfStream
            Dim textLine As String = _streamReader.ReadLine
            Dim lineSample As SchmiedeSampleData = getData(textLine)
            If Not lineSample.SampleDate = Constants.EmptyDate Then
                ' samplesCount takes the last parsed sample number rather than counting lines, and
                ' startDate is set only by the sample numbered 1.
                samplesCount = lineSample.SampleNr
                If samplesCount = 1 Then
                    startDate = lineSample.SampleDate
                End If
                endDate = lineSample.SampleDate
                If lineSample.Temp1 < rangeYa.Min Then rangeYa.Min = lineSample.Temp1
                If lineSample.Temp1 > rangeYa.Max Then rangeYa.Max = lineSample.Temp1
                If lineSample.Temp2 < rangeYb.Min Then rangeYb.Min = lineSample.Temp2
                If lineSample.Temp2 > rangeYb.Max Then rangeYb.Max = lineSample.Temp2
            Else
                'save text
                textLine = textLine.Replace("�", "_")
                _Lines.Add(textLine)
            End If
        Loop

        channelCount = 2
        ReDim Preserve rangeYarray(1)

        ' A zero span, e.g. every Temp1 equal, gives a fixed range of -10 to 10; otherwise Spread
        ' gets a tenth of the span, e.g. Min 20 and Max 120 pass 10.
        If rangeYa.Diff = 0 Then
            rangeYa.Max = 10
            rangeYa.Min = -10
        Else
            rangeYa = rangeYa.Spread(rangeYa.Diff * 0.1)
        End If

        If rangeYb.Diff = 0 Then
            rangeYb.Max = 10
            rangeYb.Min = -10
        Else
            rangeYb = rangeYb.Spread(rangeYb.Diff * 0.1)
        End If

        rangeYarray(0) = rangeYa
        rangeYarray(1) = rangeYb

        ReDim Preserve uniqueArray(1)
        uniqueArray(0) = Enums.UniqueState.UniqueYBox
        uniqueArray(1) = CType(-1, Enums.UniqueState)

        ReDim Preserve rangeYnameArray(1)
        rangeYnameArray(0) = "Temp 1"
        rangeYnameArray(1) = "Temp 2"

        ReDim Preserve rangeYunitArray(1)
        rangeYunitArray(0) = "°"
        rangeYunitArray(1) = "°"

        'reset file
        CloseStreamReader()
        ' Reopening puts the reader back at the first line, where ReadStreamSample expects to
        ' start.
        OpenStreamReader(Nothing, _fullFilename)

        'output information in viewer
        If sender Is Nothing Then
            Return
        End If
        Dim count As Integer = 0
        ' The info text is cleared and rebuilt only when a sender is given; a header read without
        ' one keeps the previous text.
        _SchmiedeText = Nothing
        For Each line As String In _Lines
            ' Only lines containing "auftrag", "artikel" or "maschine", in any letter case, are
            ' trimmed and joined with new lines into the info text.
            If line.ToLower.IndexOf("auftrag") > -1 OrElse line.ToLower.IndexOf("artikel") > -1 OrElse line.ToLower.IndexOf("maschine") > -1 Then
                line = LTrim(line)
                line = RTrim(line)
                If Not String.IsNullOrEmpty(_SchmiedeText) Then
                    _SchmiedeText &= vbNewLine
                End If
                _SchmiedeText &= line
                count += 1
            End If
        Next
    End Sub

#Region "Samples"
    Public Structure SchmiedeSampleData
        Public SampleDate As Date
        Public SampleNr As Integer
        Public Temp1 As Single
        Public Temp2 As Single
    End Structure
    ''' <summary>
    ''' Last sample read by channel 1, shared with the channel 2 call for the same sample.
    ''' </summary>
    Private SampleData As SchmiedeSampleData

    ''' <summary>
    ''' Parses a sample line "[dd.mm.yyyy] [hh:mm:ss] [nr] = t1 = t2" (fields separated by spaces
    ''' and one of = < > ?); any other line gives a SampleDate of Constants.EmptyDate.
    ''' </summary>
    Private Function getData(ByVal readLine As String) As SchmiedeSampleData
        ' A null line, as at end of stream, and a line without any of = < > ? both return the
        ' default structure.
        If readLine Is Nothing Then Return Nothing
        If readLine.Contains("=") = False AndAlso readLine.Contains("<") = False _
            AndAlso readLine.Contains(">") = False AndAlso readLine.Contains("?") = False Then Return Nothing

        ' Runs of spaces, longest first, become one "#".
        For max As Integer = 20 To 1 Step -1
            ' Going from 20 spaces down to 1 turns each run of up to 20 spaces into one "#", so
            ' the Split below sees one separator per gap.
            If readLine.Contains(Space(max)) Then readLine = readLine.Replace(Space(max), "#")
        Next
        Dim lst As New List(Of String)
        For Each field As String In readLine.Split("#"c)
            field = field.Replace("[", Nothing).Replace("]", Nothing)
            ' Brackets are stripped and empty or operator-only fields dropped, e.g. "[01.02.2020]
            ' [10:00:05] [3] = 21,5 = 22,0" leaves 01.02.2020, 10:00:05, 3, 21,5 and 22,0.
            If field <> "" AndAlso field <> "=" AndAlso field <> "<" AndAlso field <> ">" AndAlso field <> "?" Then lst.Add(field)
        Next
        ' Any other field count is treated as a non-sample line.
        If lst.Count <> 5 Then Return Nothing

        Dim datSplit As String() = lst(0).Split("."c)
        Dim timeSplit As String() = lst(1).Split(":"c)
        Dim data As New SchmiedeSampleData
        ' The date is read as day.month.year; a non-numeric or out-of-range part throws instead of
        ' marking the line as non-sample.
        data.SampleDate = New Date(CInt(datSplit(2)), CInt(datSplit(1)), CInt(datSplit(0)), CInt(timeSplit(0)), CInt(timeSplit(1)), CInt(timeSplit(2)))
        data.SampleNr = CInt(lst(2))
        ' "," and "." both become the current decimal mark.
        Dim commaString As String = StringEx.GetCommaString()
        data.Temp1 = Single.Parse(lst(3).Replace(",", commaString).Replace(".", commaString))
        data.Temp2 = Single.Parse(lst(4).Replace(",", commaString).Replace(".", commaString))
        Return data
    End Function

#End Region

    Public Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        'only first channel is checked for new samples at file
        Dim Line As String
        ' Only channel 1 reads from the file, skipping non-sample lines until it reaches the next
        ' sample.
        If channelNr = 1 Then
            Do
                Line = _streamReader.ReadLine
                SampleData = getData(Line)
            Loop While SampleData.SampleDate = Constants.EmptyDate
        End If

        ' The requested sample number must equal the number parsed from the file, so samples are
        ' read in file order with the file's own numbering; a mismatch throws.
        If Not sampleNr = SampleData.SampleNr Then
            Throw New Exception("error programming")
        End If
        sampleDate = SampleData.SampleDate

        ' Channels other than 1 and 2 still get the date but leave sampleValue unchanged.
        Select Case channelNr
            Case 1
                sampleValue = SampleData.Temp1
            Case 2
                sampleValue = SampleData.Temp2
        End Select
    End Sub

    ''' <summary>
    ''' Overridable so a derived reader can prefix the base extension.
    ''' </summary>
    Public Overridable ReadOnly Property FileExtention() As String Implements IPointStreamReader.FileExtention
        Get
            Return ".txt"
        End Get
    End Property

    Public ReadOnly Property FileExtentionDescription() As String Implements IPointStreamReader.FileExtentionDescription
        Get
            Return "Schmiede Offline Analyser"
        End Get
    End Property
#End Region

End Class

''' <summary>
''' Same reader, offered for files with the combined extension ".schmiede.txt".
''' </summary>
Public Class SchmiedeReader_schmiede_txt_Extended
    Inherits SchmiedeReader

    Public Overrides ReadOnly Property FileExtention() As String
        Get
            Return ".schmiede" & MyBase.FileExtention
        End Get
    End Property
End Class
