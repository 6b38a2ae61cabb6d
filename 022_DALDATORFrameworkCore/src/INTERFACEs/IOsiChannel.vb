Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs

''' <summary>
''' Every channel is also an IZoomControl. Events here spell out System.EventArgs because a bare
''' EventArgs inside this namespace binds to the DALDATOR.Framework.Core.EventArgs namespace.
''' </summary>
Public Interface IOsiChannel
  Inherits IZoomControl

#Region "Functions and Subs"

#Region "copy clip mouse point backup sample"

  Function BackupCopyClipMousePointSampleData() As Boolean
  Sub ResetCopyClipMousePointSample()
  ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean
  ReadOnly Property BackupCopyClipMousePointSample() As OsiSampleData

#End Region

#Region "flags"

  ''' <summary>
  ''' FlagVisible and Flags each have a settable property and a Set function; only the functions can
  ''' return a result.
  ''' </summary>
  Property FlagVisible() As OsiFlagParam
  Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean
  Property Flags() As OsiFlagCollection
  Function SetFlags(ByVal value As OsiFlagCollection) As Boolean

#End Region
#Region "sample shift"

  Sub ShiftSamples()
  Sub ShiftSamples(ByVal curDate As DateTime)
  ReadOnly Property pCur() As OsiPointF
  ReadOnly Property ShiftingSamples() As Boolean

#End Region

#Region "sample actual and backup data range x"
  ReadOnly Property RangeXstartDatebase() As Date
  ReadOnly Property RangeXbase() As RangeF
#End Region


  ReadOnly Property SampleRate() As Double

#Region "Mouse Neighbours"

  Function GetMouseNeighborPointF() As OsiPointF
  Function GetMouseNeighborPointSample() As OsiSampleData

#End Region 'Mouse Neighbours


  Sub SetUnique(ByVal value As UniqueState)

  ReadOnly Property Unique() As UniqueState

  ''' <summary>
  ''' Raised before drawing an OSI channel, only dispatched on OSI controls.
  ''' </summary>
  ''' <param name="sender">The channel for which drawing will beginn.</param>
  ''' <param name="e">Can be used as an EventArgs.Empty placeholder.</param>
  ''' <remarks>This event serves as an opportunity for OSI controls to acknowledge the start of the channel drawing process and perform necessary pre-drawing actions.</remarks>
  Event _DrawChannelBegin(ByVal sender As Object, ByVal e As System.EventArgs)
  ''' <summary>
  ''' Raised after drawing an OSI channel, only dispatched on OSI controls.
  ''' </summary>
  ''' <param name="sender">The channel for which drawing has ended.</param>
  ''' <param name="e">Can be used as an EventArgs.Empty placeholder.</param>
  ''' <remarks>This event serves as an opportunity for OSI controls to acknowledge the end of the channel drawing process and perform necessary post-drawing actions.</remarks>
  Event _DrawChannelEnd(ByVal sender As Object, ByVal e As System.EventArgs)
  ''' <summary>
  ''' Each event with a parameter list gets its own nested delegate type, here _SampledEventHandler,
  ''' and handlers must match it.
  ''' </summary>
  Event _Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
  Event _ShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)
  Event _UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)


  Function GetRangeXmaxNeighborPointIndex() As Double
  Function GetRangeXminNeighborPointIndex() As Double

  ''' <summary>
  ''' The index is typed Double; indexing Point with it needs an explicit conversion to Integer
  ''' under Option Strict On.
  ''' </summary>
  Function GetNeighborPointIndex(ByVal xCarsys As Double) As Double
  Function GetMouseNeighborPointIndex() As Double

  Sub SetSelected(ByVal value As Boolean)

#Region "ISELECTED"

  ReadOnly Property Selected() As Boolean


#End Region

  ''' <summary>
  ''' Unlike the Pen setter, this returns a Boolean result.
  ''' </summary>
  Function SetPen(ByVal value As Pen) As Boolean
#Region "xAxis"
  Sub SetRangeXstepped(ByVal value As Boolean)
  Property RangeXstepped() As Boolean
#Region "history board"
  ''' <summary>
  ''' Defines the number of history boards that are maintained. Each history board represents a trimmed data set that may be distributed across several shifted screens. 
  ''' The <paramref name="value"/> is equal to maintained complete screen's that the is shifted. It must contain any data in the case of deleting data on shifting. The higher the custom history board count, 
  ''' the more xAxis steps are required during the shift process. Hence, it is recommended to ensure there are sufficient xGrid Steps present for smooth shifting.
  ''' </summary>
  ''' <remarks>remarks - when enable this channel wil change the draw style and the spread samples feature is not allowed
  ''' </remarks>
  ''' <param name="value">Represents the count of history boards, and it is also related to the screen count that will be maintained.</param>  
  Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer)
  Property RangeXgridHistoryBoardCount() As Integer
  ReadOnly Property MaintainHistoryBoard() As Boolean
#End Region
#End Region
#Region "sample shift"

  Function SetRangeXshift(ByVal value As Double) As Boolean
  ReadOnly Property RangeXshift() As Double
  ReadOnly Property RangeXshiftBase() As Double
  Property RangeXshiftShadow() As Double
  Sub SetRangeXshiftShadow(ByVal value As Double)
  ReadOnly Property RangeXshiftShadowingRunning() As Boolean
  ReadOnly Property RangeXshiftShadowingVisible() As Boolean
  ''' <summary>
  ''' if the optional history feature is enabled for an osi-channel, on shifting samples each defined y-value intervall will be marked respectively connected to their corresponding x-value
  ''' </summary>
  Property PointHistoryInterval() As Double
  ReadOnly Property PointHistoryVisible() As Boolean
  Sub SetPointHistoryInterval(ByVal value As Double)
#End Region
#Region "yAxis"
  Sub SetRangeYshift(ByVal value As Double)
  ReadOnly Property RangeYshift() As Double


#End Region
#Region "sample data"

  Sub SpreadSample(ByVal sampleDate As Date, ByVal y As Single)
  ''' <summary>
  ''' The overloads differ by the type of x: Double, Date, or no x at all. A Date never converts
  ''' implicitly to Double, so the Date overload is always chosen for dates.
  ''' </summary>
  Sub SetSample(ByVal x As Double, ByVal y As Single)
  Sub SetSample(ByVal sampleDate As Date, ByVal y As Single)
  Sub SetSample(ByVal y As Single)
  ReadOnly Property xCur() As Double
  ReadOnly Property yCur() As Single

  Sub SetPointArray(ByVal value() As OsiPointF)
  ''' <summary>
  ''' Date and DateTime are the same type, so a Date argument fits this parameter directly; the
  ''' result is a Long.
  ''' </summary>
  Function GetElapsedMilliseconds(ByVal vSampleDate As DateTime) As Long

  Property Points() As OsiChannelPointCollection
  Sub SetPoints(ByVal value As OsiChannelPointCollection)

#End Region

#Region "handling points"

#Region "Pointarray"

  ReadOnly Property PointArray() As OsiPointF()
  ''' <summary>
  ''' A default property needs a parameter, so channel(i) binds to this one-index overload and
  ''' channel(i, counted, shifted) binds to the next.
  ''' </summary>
  Default ReadOnly Property Point(ByVal index As Integer) As OsiPointF
  Default ReadOnly Property Point(ByVal index As Integer, ByVal rangeXcounted As Boolean, ByVal rangeXshift As Boolean) As OsiPointF
  ReadOnly Property PointCount() As Integer

#End Region

#End Region 'handling points

#Region "draw points"

  Overloads Sub ClearClipBoard()

  Overloads Sub DrawChannel()
  Overloads Sub DrawChannel(ByVal markPoints As Boolean)
  Overloads Sub DrawChannel(ByVal markPoints As Boolean, ByVal useLightPen As Boolean)

#Region "mark points"
  Property PointMarked() As Boolean
  Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  Function SetPointMarked(ByVal value As Boolean) As Boolean
#End Region
#Region "different thickness of high resolution touchscreen"
  ReadOnly Property LightPen() As Pen
#End Region

#End Region 'draw points
#Region "pen"
  ''' <summary>
  ''' the pen that will be used e.g. to draw this osi channel
  ''' </summary>
  ''' <value>a .NET GDI Pen to specify the color and width of this osi channel</value>
  ''' <remarks> </remarks>
  Property Pen() As Pen
  Property PenColor() As Color
  Function SetPenColor(ByVal value As Color) As Boolean
  Event _PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  Event _PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
#End Region

  ''' <summary>
  ''' UShort sizes keep width and height within 0..65535 pixels; negative values cannot be passed.
  ''' </summary>
  Function CopyChannelTotalViewClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap

  Overloads Sub DrawMouseNeighborPoint()
  Overloads Sub DrawMouseNeighborPoint(ByVal format As String, ByVal copyingClip As Boolean)
  ''' <summary>
  ''' The defaults, format "0" and copyingClip False, are compiled into callers.
  ''' </summary>
  Overloads Sub DrawMouseNeighborPoint(ByVal foreColor As Color, ByVal backGroundColor As System.Drawing.Color, Optional ByVal format As String = "0", Optional ByVal copyingClip As Boolean = False)
  Overloads Sub DrawMouseNeighborPoint(ByVal format As String)

  Sub SetRangeXcounted(ByVal value As Boolean)

#Region "RangeXcounted"

  ReadOnly Property RangeXcounted() As Boolean
  ''' <summary>
  ''' Uses System.EventArgs, whereas IOsiControl's _RangeXcountedChanged passes AxisEventArgs, so
  ''' the two need different handler signatures.
  ''' </summary>
  Event _RangeXcountedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

  Event _RangeXsteppedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region '"Functions and Subs"

End Interface

End Namespace
