' Supplies a fixed demonstration stream without touching any file. Open and close do nothing, and
' the header reports two channels of 13 samples over a window starting at the reader's creation.
' Each sample call waits 210 ms and returns the current time with a value of 80 times the channel
' number. Both paint hooks stamp the current time with milliseconds, blue at the top before
' painting and red 20 pixels lower after, showing when each phase runs.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Public Class T85Reader
    Implements IDisposableEx
    Implements IPointStreamReader
    Implements IPointStreamViewerPaint

#Region "IDisposableEX"
    Private _IsDisposed As Boolean

    ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Holds no resources, so disposing only sets the flag.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _IsDisposed Then
            If disposing Then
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
        e.Graphics.DrawString(Now.ToLongTimeString & "." & Now.Millisecond.ToString("000"), sender.Font, Brushes.Red, 0F, 20F)
    End Sub

    Public Sub PrePaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As System.Windows.Forms.PaintEventArgs) Implements IPointStreamViewerPaint.PrePaint
        e.Graphics.DrawString(Now.ToLongTimeString & "." & Now.Millisecond.ToString("000"), sender.Font, Brushes.Blue, 0F, 0F)
    End Sub
#End Region

#Region "IPointStreamReader"
    Public Sub CloseStreamReader() Implements IPointStreamReader.CloseStreamReader
        Return
    End Sub

    Public ReadOnly Property FileExtention() As String Implements IPointStreamReader.FileExtention
        Get
            Return ".T85"
        End Get
    End Property

    Public ReadOnly Property FileExtentionDescription() As String Implements IPointStreamReader.FileExtentionDescription
        Get
            Return "T85"
        End Get
    End Property

    Public Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements IPointStreamReader.OpenStreamReader
        Return
    End Sub

    ''' <summary>
    ''' Both are set when the instance is created, so repeated header reads report the same window,
    ''' 9000 ms long.
    ''' </summary>
    Private _startDate As Date = Now
    Private _endDate As Date = Now.AddMilliseconds(9000)

    Public Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, _
                                 ByRef startDate As Date, ByRef endDate As Date, _
                                 ByRef rangeYarray() As RangeF, _
                                 ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, _
                                 ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, _
                                 ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamHeader

        channelCount = 2
        samplesCount = 13
        startDate = _startDate
        endDate = _endDate

        ' Only the count, dates and ranges are filled; units, names, pens, unique states and flags
        ' are left as passed in.
        rangeYarray = New RangeF() {New RangeF(-10, 100), New RangeF(-20, 440)}
    End Sub

    Public Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements IPointStreamReader.ReadStreamSample
        Threading.Thread.Sleep(210)
        sampleDate = Now
        ' Channel 1 gives 80 and channel 2 gives 160 for every sample, while the sleep slows each
        ' read.
        sampleValue = channelNr * 80
    End Sub
#End Region

End Class
