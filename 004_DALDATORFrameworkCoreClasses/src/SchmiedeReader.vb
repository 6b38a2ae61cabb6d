' Reads a two-channel temperature log from a text file in two passes. ReadStreamHeader scans every
' line once. Lines that getData parses into a dated sample feed the sample count, the start and
' end dates and the Y ranges, and all other lines are kept in _Lines. It then reopens the file so
' ReadStreamSample can walk the samples again from the top. It also joins the text lines holding
' "auftrag", "artikel" or "maschine" into _SchmiedeText, which PrePaint draws in a band at the
' bottom of CarSysBounds. OpenStreamReader must be called first, since both read methods use
' _streamReader.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports System.IO
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper

Public Class SchmiedeReader
    Implements IDisposableEx
    Implements IPointStreamReader
    Implements IPointStreamViewerPaint

    Friend _streamReader As StreamReader
    Private _fullFilename As String
    ''' <summary>
    ''' Non-sample lines from the latest header pass, with each "°" replaced by "_". Dispose sets it
    ''' to Nothing.
    ''' </summary>
    Friend _Lines As List(Of String)

    ''' <summary>
    ''' Keyword lines joined with vbCrLf. When it is Nothing or empty, PrePaint draws no text band.
    ''' </summary>
    Friend _SchmiedeText As String

    Private _IsDisposed As Boolean
    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property
    ''' <summary>
    ''' Only the managed reader and references are released, and only when disposing is True on a
    ''' first call. The flag is set in either case, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
                CloseStreamReader()
                _fullFilename = Nothing
                _Lines = Nothing
            End If
        End If
        _IsDisposed = True
    End Sub
    Public Sub Dispose() Implements IDisposableEx.Dispose, IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub PostPaint(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PostPaint

    End Sub

    Public Sub PrePaint(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, e As System.Windows.Forms.PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PrePaint
        ' Padding returns to zero on every paint, so the band vanishes once _SchmiedeText is
        ' empty; otherwise the bottom padding is set again below.
        sender.SetCarSysPadding(New Padding(0))

        Dim tRect As Rectangle

        '----------------------------------------------------------------
        If String.IsNullOrEmpty(_SchmiedeText) = False Then
            sender.SetCarSysPadding(New Padding(0))
            ' The band is as wide as the control and as high as the measured text, so two keyword
            ' lines give about two line heights. Its bottom edge sits on CarSysBounds.Bottom and
            ' it is indented 5 pixels.
            tRect.Width = DirectCast(sender, Control).Width
            tRect.Height = TextRenderer.MeasureText(_SchmiedeText, sender.Font).Height
            tRect.Location = New Point(5, sender.CarSysBounds.Bottom - tRect.Height)

            If tRect <> Constants.EmptyRectangle Then
                ' Fills the band with the control's back colour before the gray text is drawn into
                ' it.
                Using b As New SolidBrush(DirectCast(sender, Control).BackColor)
                    e.Graphics.FillRectangle(b, tRect)
                End Using
                If String.IsNullOrEmpty(_SchmiedeText) = False Then e.Graphics.DrawString(_SchmiedeText, sender.Font, Brushes.Gray, tRect)
                ' Bottom padding becomes the band height plus 5 pixels, e.g. a text 13 pixels high
                ' gives 18.
                sender.SetCarSysPadding(New Padding(0, 0, 0, tRect.Height + 5))
            End If
        End If
    End Sub
    Public Sub OpenStreamReader(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader
        ' Closes any earlier reader first. The file name is kept so ReadStreamHeader can reopen
        ' the same file.
        CloseStreamReader()
        _streamReader = New StreamReader(fullFilename)
        _fullFilename = fullFilename
    End Sub

    Public Sub CloseStreamReader() Implements INTERFACEs.IPointStreamReader.CloseStreamReader
        If _streamReader IsNot Nothing Then
            _streamReader.Close()
            _streamReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Needs an open reader. samplesCount becomes the SampleNr of the last sample line, not a
    ''' count of lines. startDate is set only if some sample has number 1. An existing _Lines is
    ''' cleared, so a repeated call keeps only this file's text lines.
    ''' </summary>
    Public Sub ReadStreamHeader(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, ByRef uniqueArray() As UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamHeader
        If _Lines Is Nothing Then _Lines = New List(Of String) Else _Lines.Clear()

        Dim data As SchmiedeSampleData

        ' Min starts at Integer.MaxValue and Max at Integer.MinValue, so the first sample sets
        ' both bounds.
        Dim tmpRangeYTemp1 As New RangeF(Integer.MaxValue, Integer.MinValue)
        Dim tmpRangeYTemp2 As New RangeF(Integer.MaxValue, Integer.MinValue)


        Dim line As String
        Do Until _streamReader.EndOfStream
            line = _streamReader.ReadLine

            data = getData(line)

            If data.SampleDate <> Constants.EmptyDate Then
                samplesCount = data.SampleNr

                If samplesCount = 1 Then startDate = data.SampleDate
                endDate = data.SampleDate

                If data.Temp1 < tmpRangeYTemp1.Min Then tmpRangeYTemp1.Min = data.Temp1
                If data.Temp1 > tmpRangeYTemp1.Max Then tmpRangeYTemp1.Max = data.Temp1

                If data.Temp2 < tmpRangeYTemp2.Min Then tmpRangeYTemp2.Min = data.Temp2
                If data.Temp2 > tmpRangeYTemp2.Max Then tmpRangeYTemp2.Max = data.Temp2
            Else
                ' Stored text lines carry "_" in place of the degree sign, and the keyword search
                ' below sees that form.
                line = line.Replace("°", "_")
                _Lines.Add(line)
            End If

        Loop

        ' There are always exactly two channels. ReDim Preserve sizes the caller's arrays to two
        ' entries and keeps existing values. penArray, flagArray and attachedValueArray are left
        ' as passed.
        channelCount = 2
        ReDim Preserve rangeYarray(channelCount - 1)


        ' A channel whose Diff is zero gets the fixed range -10 to 10. Otherwise Spread widens it
        ' by a tenth of Diff, e.g. a range of 20 to 120 has Diff 100 and passes 10.
        If tmpRangeYTemp1.Diff = 0.0R Then
            tmpRangeYTemp1.Max = 10
            tmpRangeYTemp1.Min = -10
        Else
            tmpRangeYTemp1 = tmpRangeYTemp1.Spread(0.1 * tmpRangeYTemp1.Diff)
        End If
        If tmpRangeYTemp2.Diff = 0.0R Then
            tmpRangeYTemp2.Max = 10
            tmpRangeYTemp2.Min = -10
        Else
            tmpRangeYTemp2 = tmpRangeYTemp2.Spread(0.1 * tmpRangeYTemp2.Diff)
        End If


        rangeYarray(0) = tmpRangeYTemp1
        rangeYarray(1) = tmpRangeYTemp2

        ReDim Preserve uniqueArray(channelCount - 1)
        ' Only channel 1 is marked UniqueState.Yes.
        uniqueArray(0) = UniqueState.Yes
        uniqueArray(1) = UniqueState.No

        ReDim Preserve rangeYnameArray(channelCount - 1)
        rangeYnameArray(0) = "Temp 1"
        rangeYnameArray(1) = "Temp 2"

        ReDim Preserve rangeYunitArray(channelCount - 1)
        rangeYunitArray(0) = "°"
        rangeYunitArray(1) = "°"

        ' The scan left the reader at end of stream, so reopening rewinds it to the first line for
        ' ReadStreamSample. The sender is passed as Nothing because OpenStreamReader does not use
        ' it.
        CloseStreamReader()
        OpenStreamReader(Nothing, _fullFilename)

        ' Without a sender, the earlier _SchmiedeText stays as it was.
        If sender IsNot Nothing Then
            Dim CommentCount As Integer = 0


            _SchmiedeText = Nothing
            For Each l In _Lines
                ' Each line is lowercased for the test, so keyword case does not matter. Matching
                ' lines are trimmed at both ends and appended in file order.
                If l.ToLower.IndexOf("auftrag") > -1 OrElse _
                    l.ToLower.IndexOf("artikel") > -1 OrElse _
                    l.ToLower.IndexOf("maschine") > -1 Then
                    l = LTrim(l)
                    l = RTrim(l)
                    If String.IsNullOrEmpty(_SchmiedeText) = False Then _SchmiedeText &= vbCrLf
                    _SchmiedeText &= l
                    CommentCount += 1

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Holds the sample fetched by the latest channel-1 call. Channel 2 reads its Temp2 from here,
    ''' so each sample must be requested for channel 1 before channel 2.
    ''' </summary>
    Private _currentSample As SchmiedeSampleData

    Public Sub ReadStreamSample(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamSample
        Dim line As String

        If channelNr = 1 Then
            ' Channel 1 advances the reader past any text lines to the next line that parses as a
            ' sample.
            Do
                line = _streamReader.ReadLine : _currentSample = getData(line)
            Loop While _currentSample.SampleDate = Constants.EmptyDate
        End If

        ' The requested number must equal the parsed SampleNr, so samples have to be read in file
        ' order. Skipping or repeating one throws.
        If sampleNr <> _currentSample.SampleNr Then Throw New Exception("error programming")


        sampleDate = _currentSample.SampleDate


        ' Channel numbers other than 1 and 2 leave sampleValue unchanged.
        Select Case channelNr
            Case 1 : sampleValue = _currentSample.Temp1
            Case 2 : sampleValue = _currentSample.Temp2
        End Select

    End Sub

    ''' <summary>
    ''' One parsed sample line: timestamp, sample number and the two temperatures.
    ''' </summary>
    Public Structure SchmiedeSampleData
        Public SampleDate As DateTime
        Public SampleNr As Integer

        Public Temp1 As Single
        Public Temp2 As Single
    End Structure

    Private Function getData(readLine As String) As SchmiedeSampleData
        ' Returns the default structure in three cases: a Nothing line, a line with none of "=",
        ' "<", ">" or "?", and a line that does not split into exactly five fields.
        If readLine Is Nothing Then Return Nothing
        If readLine.Contains("=") = False _
            AndAlso readLine.Contains("<") = False _
            AndAlso readLine.Contains(">") = False _
            AndAlso readLine.Contains("?") = False Then Return Nothing

        ' Replacing runs of 20 spaces, then 19, down to 1 with "#" turns every space into a
        ' separator. For example, 21 spaces become "##", and the empty field this leaves is
        ' removed after the split.
        Dim max As Integer = 20
        Do
            If readLine.Contains(Space(max)) Then
                readLine = readLine.Replace(Space(max), "#")
            End If
            max -= 1
        Loop Until max < 1

        Dim arr As String() = readLine.Split("#")

        Dim lst As New List(Of String)
        lst.AddRange(arr)
        ' Brackets are stripped from each field. Empty fields and fields that are just one marker
        ' character are then dropped.
        For a = 0 To lst.Count - 1
            lst(a) = lst(a).Replace("[", Nothing).Replace("]", Nothing)
        Next
        Do Until lst.Contains("") = False
            lst.Remove("")
        Loop

        Do Until lst.Contains("=") = False
            lst.Remove("=")
        Loop
        Do Until lst.Contains("<") = False
            lst.Remove("<")
        Loop
        Do Until lst.Contains(">") = False
            lst.Remove(">")
        Loop
        Do Until lst.Contains("?") = False
            lst.Remove("?")
        Loop
        Do Until lst.Contains("[") = False
            lst.Remove("[")
        Loop
        Do Until lst.Contains("]") = False
            lst.Remove("]")
        Loop

        ' A sample keeps five fields: date as day.month.year, time as hours:minutes:seconds,
        ' sample number, Temp1 and Temp2.
        If lst.Count <> 5 Then Return Nothing


        Dim datSplit As String() = lst(0).Split(".")
        Dim timeSplit As String() = lst(1).Split(":")

        Dim data As New SchmiedeSampleData
        ' The string parts are converted implicitly, so a non-numeric part throws here rather than
        ' yielding the default structure.
        data.SampleDate = New Date(datSplit(2), datSplit(1), datSplit(0), timeSplit(0), timeSplit(1), timeSplit(2))
        data.SampleNr = lst(2)

        Dim commaString As String = GetCommaString()
        ' Both "," and "." are replaced by the GetCommaString result before Single.Parse, which
        ' reads with the current culture.
        data.Temp1 = Single.Parse(lst(3).Replace(",", commaString).Replace(".", commaString))
        data.Temp2 = Single.Parse(lst(4).Replace(",", commaString).Replace(".", commaString))

        datSplit = Nothing
        timeSplit = Nothing
        lst = Nothing
        arr = Nothing

        Return data
    End Function

    Public Overridable ReadOnly Property FileExtention As String Implements INTERFACEs.IPointStreamReader.FileExtention
        Get
            Return ".txt"
        End Get
    End Property
    Public ReadOnly Property FileExtentionDescription As String Implements INTERFACEs.IPointStreamReader.FileExtentionDescription
        Get
            Return "Schmiede Offline Analyser"
        End Get
    End Property


End Class
