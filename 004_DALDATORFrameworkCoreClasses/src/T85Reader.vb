' Serves a point stream with a fixed header and synthetic samples, and stamps the viewer's paint
' passes with the current time. ReadStreamHeader always reports two channels of 13 samples with
' fixed Y ranges and the dates taken at construction. ReadStreamSample blocks briefly and returns
' the current time and a value derived only from the channel number. OpenStreamReader and
' CloseStreamReader do nothing, so calls may come in any order.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing

Public Class T85Reader
    Implements IDisposableEx
    Implements IPointStreamReader
    Implements IPointStreamViewerPaint

#Region "Constructor & Destructor"

    ''' <summary>
    ''' Both dates are set once, when the instance is created, so every header read reports the same
    ''' span of about nine seconds.
    ''' </summary>
    Private _startDate As Date = Now
    Private _endDate As Date = Now.AddMilliseconds(9000)

    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed

    ''' <summary>
    '''     frees all object created by this class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.IsDisposed Then
            ' Release unmanaged resources.
        End If

        _IsDisposed = True
    End Sub

    ''' <summary>
    '''     has public access to dispose this object. (see <seealso cref="IDisposable" />)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose of unmanaged resources.
        Dispose(True)

        ' Suppress call to finalize. 
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Fields & Properties"

#End Region

#Region "Methods"
    Public Sub PostPaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As System.Windows.Forms.PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PostPaint
        ' Drawn after the viewer paints, in red at y=20, so it sits below the blue PrePaint stamp
        ' at y=0; milliseconds are padded to three digits, so 5 ms shows as ".005".
        e.Graphics.DrawString(Now.ToLongTimeString & "." & Now.Millisecond.ToString("000"), sender.Font, Brushes.Red, 0, 20)
    End Sub

    Public Sub PrePaint(ByVal sender As INTERFACEs.IOsiControl, ByVal e As System.Windows.Forms.PaintEventArgs) Implements INTERFACEs.IPointStreamViewerPaint.PrePaint
        e.Graphics.DrawString(Now.ToLongTimeString & "." & Now.Millisecond.ToString("000"), sender.Font, Brushes.Blue, 0, 0)
    End Sub

    Public Sub CloseStreamReader() Implements INTERFACEs.IPointStreamReader.CloseStreamReader

    End Sub

    Public ReadOnly Property FileExtention() As String Implements INTERFACEs.IPointStreamReader.FileExtention
        Get
            Return ".T85"
        End Get
    End Property

    Public ReadOnly Property FileExtentionDescription() As String Implements INTERFACEs.IPointStreamReader.FileExtentionDescription
        Get
            Return "T85"
        End Get
    End Property

    Public Sub OpenStreamReader(ByVal sender As INTERFACEs.IOsiControl, ByVal fullFilename As String) Implements INTERFACEs.IPointStreamReader.OpenStreamReader

    End Sub

    Public Sub ReadStreamHeader(ByVal sender As INTERFACEs.IOsiControl, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef rangeYarray() As Structures.RangeF, ByRef rangeYunitArray() As String, ByRef rangeYnameArray() As String, ByRef penArray() As System.Drawing.Pen, ByRef uniqueArray() As Enums.UniqueState, ByRef flagArray()() As OsiFlagData, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamHeader
        ' These counts are fixed and do not depend on any file that was opened.
        channelCount = 2
        samplesCount = 13
        startDate = Me._startDate
        endDate = Me._endDate
        ' One range per channel, in channel order: the first spans -10 to 100, the second -20 to
        ' 440.
        rangeYarray = {New Structures.RangeF(-10, 100), New Structures.RangeF(-20, 440)}
    End Sub

    Public Sub ReadStreamSample(ByVal sender As INTERFACEs.IOsiControl, ByVal channelNr As Integer, ByVal sampleNr As Integer, ByRef sampleDate As Date, ByRef sampleValue As Single, ByRef attachedValueArray() As Object) Implements INTERFACEs.IPointStreamReader.ReadStreamSample
        ' Each call waits 210 ms, so reading all 2 × 13 samples takes about 26 × 210 = 5460 ms.
        Thread.Sleep(210)
        sampleDate = Now
        ' The value depends only on the channel, so every sample of a channel is the same, e.g.
        ' channelNr 2 always gives 160.
        sampleValue = channelNr * 80
    End Sub

#End Region
End Class
