' Zoom contract for an ICarSystemControl that keeps total and zoomed X and Y ranges as RangeF. It
' supports zooming in and out, stepping, freezing, a Y override with a base range, and drawing a
' zoom net and a pixel rectangle. Scroll bars and a viewer attach through setters, and events
' carrying AxisEventArgs announce range, enable, freeze, zoom and move changes. Most setters are
' Functions that return Boolean, paired with a read-only property or a Possible flag that callers
' can check first.
Imports System.Drawing

Namespace INTERFACEs

    Public Interface IZoomControl : Inherits ICarSystemControl

        ReadOnly Property RangeYbase() As Structures.RangeF
        ReadOnly Property ZoomFreezed() As Boolean
        ''' <summary>
        ''' Every event here uses the sender-plus-AxisEventArgs signature, so one handler method can
        ''' subscribe to several of them.
        ''' </summary>
        Event _RangeYoverridedChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _RangeTotalChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomRangeChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomEnabledChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomFreezedChanged(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomIn(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomOut(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Event _ZoomMoved(ByVal sender As Object, ByVal e As EventArgs.AxisEventArgs)
        Function SetRangeXtotalClip() As Boolean
        Function SetRangeYtotalClip() As Boolean
        ''' <summary>
        ''' The total and zoom ranges are set as an X and Y pair in one call, whereas the per-axis
        ''' members further down set one axis at a time.
        ''' </summary>
        Sub SetRangeTotal(ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF)
        Sub SetZoomRange(ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF)
        Function SetZoomEnabled(ByVal value As Boolean) As Boolean
        Sub SetZoomFreezed(ByVal value As Boolean)
        ''' <summary>
        ''' Optional parameter defaults are compiled into each calling assembly, so changing the
        ''' 0.1F here, or the 0.25F step defaults, only takes effect once callers are rebuilt.
        ''' </summary>
        Function SetZoomIn(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        Function SetZoomOut(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        Function SetZoomXenabled() As Boolean
        ReadOnly Property ZoomXenabled() As Boolean
        Function SetZoomYenabled() As Boolean
        ReadOnly Property ZoomYenabled() As Boolean
        ''' <summary>
        ''' The Possible flags pair with the zoom and step Functions, letting a caller check
        ''' beforehand instead of relying only on the Boolean result.
        ''' </summary>
        ReadOnly Property ZoomInPossible() As Boolean
        ReadOnly Property ZoomOutPossible() As Boolean
        Function SetRangeXzoomFreezed(ByVal value As Boolean) As Boolean
        ReadOnly Property RangeXzoomFreezed() As Boolean
        Function SetRangeYzoomFreezed(ByVal value As Boolean) As Boolean
        ReadOnly Property RangeYzoomFreezed() As Boolean
        Function SetRangeYoverrided(ByVal value As Boolean) As Boolean
        ''' <summary>
        ''' The second overload adds a syncRange of type RangeF alongside the override flag.
        ''' </summary>
        Function SetRangeYoverrided(ByVal value As Boolean, ByVal syncRange As Structures.RangeF) As Boolean
        Function SetRangeYbase(ByVal value As Structures.RangeF) As Boolean
        ReadOnly Property RangeYoverrided() As Boolean
        Sub SetZoomScrollBarX(ByVal value As IZoomScrollBar)
        ReadOnly Property ZoomScrollBarX() As IZoomScrollBar
        Sub SetZoomScrollBarY(ByVal value As IZoomScrollBar)
        ReadOnly Property ZoomScrollBarY() As IZoomScrollBar
        ''' <summary>
        ''' vLimitedIfOutOfRange defaults to True when omitted; it is the only optional parameter
        ''' here that is not a Single percentage.
        ''' </summary>
        Sub SetZoomViewer(ByVal value As IZoomViewer, Optional ByVal vLimitedIfOutOfRange As Boolean = True)
        ReadOnly Property ZoomViewer() As IZoomViewer
        ''' <summary>
        ''' The Net and Pxl variants differ in coordinate types: the net uses OsiPointF and
        ''' RectangleF, the pixel variant Point and Rectangle. Both draw methods return a Rectangle,
        ''' and each has an overload that takes fore and back colors.
        ''' </summary>
        Function DrawZoomNet() As Rectangle
        Function DrawZoomNet(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
        Function DrawZoomPxl() As Rectangle
        Function DrawZoomPxl(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
        ReadOnly Property ZoomNetStartPoint() As Structures.OsiPointF
        ReadOnly Property ZoomNetCurPoint() As Structures.OsiPointF
        ReadOnly Property ZoomNetRectangle() As RectangleF
        ReadOnly Property ZoomNetRunning() As Boolean
        ReadOnly Property ZoomPxlStartPoint() As Point
        ReadOnly Property ZoomPxlCurPoint() As Point
        ReadOnly Property ZoomPxlRectangle() As Rectangle
        ReadOnly Property ZoomEnabled() As Boolean
        ReadOnly Property Zoomed() As Boolean
        Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
        ''' <summary>
        ''' The minimum difference for a zoomed X range is an Integer, while the range itself is a
        ''' floating RangeF.
        ''' </summary>
        Sub SetRangeXzoomMinDif(ByVal value As Integer)
        Function SetRangeXzoom(ByVal value As Structures.RangeF) As Boolean
        ReadOnly Property RangeXzoomEnabled() As Boolean
        ReadOnly Property RangeXzoomMinDif() As Integer
        ReadOnly Property RangeXzoom() As Structures.RangeF
        ReadOnly Property RangeXzoomed() As Boolean
        Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean
        Sub SetRangeYzoomMinDif(ByVal value As Integer)
        Function SetRangeYzoom(ByVal value As Structures.RangeF) As Boolean
        ReadOnly Property RangeYzoomEnabled() As Boolean
        ReadOnly Property RangeYzoomMinDif() As Integer
        ReadOnly Property RangeYzoom() As Structures.RangeF
        ReadOnly Property RangeYzoomed() As Boolean
        Function ShowTotalClip() As Boolean
        ''' <summary>
        ''' A time span can be given as a TimeSpan or as a Double, and this contract does not fix
        ''' the unit of the Double.
        ''' </summary>
        Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
        Sub SetRangeXtimeSpan(ByVal value As Double)
        ReadOnly Property RangeXtimeSpan() As TimeSpan
        Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
        Sub SetRangeYtimeSpan(ByVal value As Double)
        ReadOnly Property RangeYtimeSpan() As TimeSpan
        ''' <summary>
        ''' Setter and matching property for whether a right mouse-down shows the total clip.
        ''' </summary>
        Sub SetShowTotalClipByMouseDownRight(ByVal value As Boolean)
        ReadOnly Property ShowTotalClipByMouseDownRight() As Boolean
        ''' <summary>
        ''' Step Functions default to 0.25F and zoom Functions to 0.1F, both Single. X steps forward
        ''' or backword, and Y steps down or up.
        ''' </summary>
        Function SetRangeXzoomStepForward(Optional ByVal stepPercent As Single = 0.25F) As Boolean
        ReadOnly Property RangeXzoomStepForwardPossible() As Boolean
        Function SetRangeXzoomStepBackword(Optional ByVal stepPercent As Single = 0.25F) As Boolean
        ReadOnly Property RangeXzoomStepBackwordPossible() As Boolean
        Function SetRangeYzoomStepDown(Optional ByVal stepPercent As Single = 0.25F) As Boolean
        ReadOnly Property RangeYzoomStepDownPossible() As Boolean
        Function SetRangeYzoomStepUp(Optional ByVal stepPercent As Single = 0.25F) As Boolean
        ReadOnly Property RangeYzoomStepUpPossible() As Boolean
        Function SetRangeXzoomIn(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        ReadOnly Property RangeXzoomInPossible() As Boolean
        Function SetRangeYzoomIn(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        ReadOnly Property RangeYzoomInPossible() As Boolean
        Function SetRangeXzoomOut(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        ReadOnly Property RangeXzoomOutPossible() As Boolean
        Function SetRangeYzoomOut(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        ReadOnly Property RangeYzoomOutPossible() As Boolean

    End Interface

End Namespace
