' Declares the contract for one plotted channel of an IOsiControl. Samples come in through the
' SetSample and SpreadSample overloads and are held as OsiPointF points, which are reached through
' Points, PointArray and the default Point indexers. The channel is drawn with DrawChannel, Pen
' and LightPen. Most settings are a property paired with a Set method, and some of those setters
' return Boolean while others are Subs, so callers must check which form a member has.
' Notifications use underscore-prefixed events, several of which IOsiControl redeclares with the
' same argument types. The members of IZoomControl are inherited as well.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports System.Drawing

Namespace INTERFACEs
Public Interface IOsiChannel
    Inherits IZoomControl

    'BackupCopyClipMousePointSampleData
    Function BackupCopyClipMousePointSampleData() As Boolean
    Sub ResetCopyClipMousePointSample()
    ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean
    ReadOnly Property BackupCopyClipMousePointSample() As OsiSampleData


    'Flag
    Property FlagVisible() As OsiFlagParam
    ''' <summary>
    ''' FlagVisible is read-write and also has this Boolean-returning setter. The same double path
    ''' repeats for Flags and SetFlags, PointMarked and SetPointMarked, and PenColor and
    ''' SetPenColor.
    ''' </summary>
    Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean
    Property Flags() As OsiFlagCollection
    Function SetFlags(ByVal value As OsiFlagCollection) As Boolean

    'PointrHistory
    Sub ShiftSamples()
    Sub ShiftSamples(ByVal curDate As Date)
    ReadOnly Property pCur() As OsiPointF
    ReadOnly Property ShiftingSamples() As Boolean

    ReadOnly Property RangeXstartDatebase() As Date
    ReadOnly Property RangeXbase() As RangeF

    ReadOnly Property SampleRate() As Double

    'PointMarked
    Function GetMouseNeighborPointF() As OsiPointF
    Function GetMouseNeighborPointSample() As OsiSampleData


    'Unique
    Sub SetUnique(ByVal value As UniqueState)
    ReadOnly Property Unique() As Enums.UniqueState
    Event _UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

    'Event
    Event _DrawChannelBegin (ByVal sender As Object, ByVal e As System.EventArgs)
    Event _DrawChannelEnd(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _RangeXcountedChanged (ByVal sender As Object, ByVal e As System.EventArgs)
    Event _RangeXsteppedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    'PointMarked
    Function GetRangeXmaxNeighborPointIndex() As Double
    Function GetRangeXminNeighborPointIndex() As Double
    Function GetNeighborPointIndex(ByVal xCarsys As Double) As Double
    Function GetMouseNeighborPointIndex() As Double


    'SameScaling
    Sub SetSelected(ByVal value As Boolean)
    ReadOnly Property Selected() As Boolean

    'Pen
    Function SetPen(ByVal value As Pen) As Boolean

    'RangeXstepped
    Sub SetRangeXstepped(ByVal value As Boolean)
    Property RangeXstepped() As Boolean

    'UseClipBoard
    Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer)
    Property RangeXgridHistoryBoardCount() As Integer
    ReadOnly Property MaintainHistoryBoard() As Boolean

    'RangeXshift
    Function SetRangeXshift(ByVal value As Double) As Boolean
    ReadOnly Property RangeXshift() As Double
    ReadOnly Property RangeXshiftBase() As Double
    Property RangeXshiftShadow() As Double
    Sub SetRangeXshiftShadow(ByVal value As Double)
    ReadOnly Property RangeXshiftShadowingRunning() As Boolean
    ReadOnly Property RangeXshiftShadowingVisible() As Boolean

    'PointHistoryInterval
    Property PointHistoryInterval() As Double
    ReadOnly Property PointHistoryVisible() As Boolean
    Sub SetPointHistoryInterval(ByVal value As Double)

    'RangeYshift
    Sub SetRangeYshift(ByVal value As Double)
    ReadOnly Property RangeYshift() As Double


    Sub SpreadSample(ByVal sampleDate As Date, ByVal y As Single)

    'Sample
    Overloads Sub SetSample(ByVal x As Double, ByVal y As Single)
    Overloads Sub SetSample(ByVal sampleDate As Date, ByVal y As Single)
    Overloads Sub SetSample(ByVal y As Single)
    ReadOnly Property xCur() As Double
    ReadOnly Property yCur() As Single
    Sub SetPointArray(ByVal value As OsiPointF())


    'PointHistoryInterval
    Function GetElapsedMilliseconds(ByVal vSampleDate As Date) As Long

    ''Point
    Property Points() As OsiChannelPointCollection
    Sub SetPoints(ByVal value As OsiChannelPointCollection)
    ReadOnly Property PointArray() As OsiPointF()
    ''' <summary>
    ''' Both Point overloads are Default, so channel(i) and channel(i, counted, shifted) read points
    ''' without naming the property. The Boolean arguments share names with the RangeXcounted and
    ''' RangeXshift members.
    ''' </summary>
    Default ReadOnly Property Point(ByVal index As Integer) As OsiPointF
    Default ReadOnly Property Point(ByVal index As Integer, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Boolean) As OsiPointF
    ReadOnly Property PointCount() As Integer
    Sub ClearClipBoard()


    'DrawChannel
    Sub DrawChannel()
    Sub DrawChannel(ByVal markPoints As Boolean)
    Sub DrawChannel(ByVal markPoints As Boolean, ByVal useLightPen As Boolean)

    'PointMarked
    Property PointMarked() As Boolean
    Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Function SetPointMarked(value As Boolean) As Boolean

    'LightPen
    ReadOnly Property LightPen() As Pen

    'Pen
    Property Pen() As Pen
    Property PenColor() As Color
    Function SetPenColor(ByVal value As Color) As Boolean
    Event _PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Event _PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)


    'Clip
    Function CopyChannelTotalViewClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap

    'DrawMouseNeighborPoint
    Overloads Sub DrawMouseNeighborPoint()
    Overloads Sub DrawMouseNeighborPoint(ByVal format As String, ByVal copyingClip As Boolean)
    ''' <summary>
    ''' Optional defaults such as format "0" and copyingClip False are compiled into each calling
    ''' assembly, so a change here only takes effect once callers are rebuilt.
    ''' </summary>
    Overloads Sub DrawMouseNeighborPoint(ByVal foreColor As Color, ByVal backGroundColor As Color, Optional ByVal format As String = "0", Optional ByVal copyingClip As Boolean = False)
    Overloads Sub DrawMouseNeighborPoint(ByVal format As String)

    'RangeXcounted
    Sub SetRangeXcounted(ByVal value As Boolean)
    ReadOnly Property RangeXcounted() As Boolean

    Event _Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
    Event _ShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)
End Interface
End Namespace
