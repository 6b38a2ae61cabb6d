' Supplies generated test data through the point-stream interfaces instead of reading a file.
' OpenStreamReader and CloseStreamReader do nothing, and ReadStreamHeader itself builds ten
' channels of ten points held in _measurementPoints. ReadStreamSample then returns those stored
' points by channel and sample number. The writer members have empty bodies, so nothing is
' written.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

Public Class i14Reader
    Implements INTERFACEs.IPointStreamReader
    Implements INTERFACEs.IPointStreamWriter

    ''' <summary>
    ''' Every channel receives this same Y range of -200 to 200.
    ''' </summary>
    Private _Range As New RangeF(-200, 200)

    Private _measurementPoints() As List(Of measurementPoint)

    ''' <summary>
    ''' Reader members are implemented as Private, so they can be reached only through an
    ''' IPointStreamReader reference.
    ''' </summary>
    Private Sub OpenStreamReader(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader

    End Sub
    Private Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader

    End Sub

    Private Sub ReadStreamHeader(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, ByRef uniqueArray() As UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader
        channelCount = 10
        samplesCount = 10
        startDate = Now
        ' Each call starts with fresh lists, so a repeated call rebuilds its points and ranges.
        ReDim _measurementPoints(channelCount - 1)

        Dim l_rangeYarray As New List(Of RangeF)

        ' Values cycle through these six entries in sample-major order. Sample 1 gives channels 1
        ' to 6 the values -100, -50, 0, 50, 100, 0, and channels 7 to 10 restart the cycle. The
        ' cycle carries on into the next sample, so sample 2, channel 1 gets 100.
        Dim x() As Single = {-100, -50, 0, 50, 100, 0}
        Dim n As Integer = 0

        For si As Integer = 1 To samplesCount ' > Samplescount
            For ci As Integer = 1 To channelCount '> Channelcount

                ' A channel's list and its range entry are created on first use, so rangeYarray
                ' ends with one entry per channel.
                If _measurementPoints(ci - 1) Is Nothing Then
                    _measurementPoints(ci - 1) = New List(Of measurementPoint)
                    l_rangeYarray.Add(_Range)
                End If

                _measurementPoints(ci - 1).Add(New measurementPoint(x(n), Now))

                n += 1
                If n + 1 > x.Length Then n = 0

                ' The 10 ms pause spaces out the Now timestamps, so building all 100 points takes
                ' at least about one second.
                Threading.Thread.Sleep(10)
            Next
        Next

        ' The last point created belongs to channel 10, sample 10, so its time is the end date.
        ' startDate was taken before any point.
        endDate = _measurementPoints(channelCount - 1)(samplesCount - 1).Date
        ' rangeYarray is replaced by a new array, and the other ByRef arrays are left untouched.
        rangeYarray = l_rangeYarray.ToArray
    End Sub
    Private Sub ReadStreamSample(sender As DALDATOR.Framework.Core.INTERFACEs.IOsiControl, channelNr As Integer, sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        ' Channel and sample numbers are 1-based, and a number outside 1 to 10 makes the indexing
        ' throw.
        Dim m As measurementPoint = _measurementPoints(channelNr - 1)(sampleNr - 1)
        sampleValue = m.Value
        sampleDate = m.Date
    End Sub



    ''' <summary>
    ''' Saving and every writer call have no body and therefore no effect.
    ''' </summary>
    Private Sub SaveStreamAsFile(sourceFullFilename As String, targetFullFilename As String, startSampleNr As Integer, endSampleNr As Integer, progressData As ProgressData) Implements IPointStreamWriter.SaveStreamAsFile
    End Sub
    Public Sub CloseStreamWriter() Implements IPointStreamWriter.CloseStreamWriter
    End Sub
    Public Sub OpenStreamWriter(sender As IOsiControl, fullFilename As String) Implements IPointStreamWriter.OpenStreamWriter
    End Sub

    <DebuggerNonUserCode>
    Public Sub WriteStreamHeader(sender As IOsiControl, openData As OsiOpenData, samplesCount As Integer, startDate As Date, endDate As Date, ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
    End Sub
    Public Sub WriteStreamHeader(sender As IOsiControl, channelCount As Integer, samplesCount As Integer, startDate As Date, endDate As Date, rangeYarray() As RangeF, rangeYunitArray() As String, rangeYnameArray() As String, penArray() As Pen, uniqueArray() As UniqueState, flagArray()() As OsiFlagData, ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamHeader
    End Sub
    Public Sub WriteStreamSample(sender As IOsiControl, channelNr As Integer, sampleNr As Integer, sampleDate As Integer, sampleValue As Single, ParamArray attachedValueArray() As Object) Implements IPointStreamWriter.WriteStreamSample
    End Sub

    Private ReadOnly Property FileExtention As String Implements IPointStreamReader.FileExtention
        Get
            Return ".i14"
        End Get
    End Property

    Private ReadOnly Property FileExtentionDescription As String Implements IPointStreamReader.FileExtentionDescription
        Get
            Return "InfraWin new binary file"
        End Get
    End Property

End Class
''' <summary>
''' The debugger shows each point by its long time string.
''' </summary>
<DebuggerDisplay("{ToString}")>
Public Structure measurementPoint
    Public Value As Single
    Public [Date] As Date

    Public Sub New(value As Single, [date] As Date)
        Me.Value = value
        Me.Date = [date]
    End Sub

    Public Overrides Function ToString() As String
        Return [Date].ToLongTimeString
    End Function

End Structure
