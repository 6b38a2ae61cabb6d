' Defines the zoom controller for a two-axis view. For X and Y it keeps a total range and a zoomed
' range as RangeF values. It zooms in and out, steps along each axis, freezes or overrides single
' axes, and draws a zoom rectangle in data and pixel coordinates. Scroll bars and a viewer are
' attached through setters and hold their own IZoomControl reference, set through their own
' SetZoomControl. Changes are announced by events that all carry AxisEventArgs.
Namespace INTERFACEs
    Public Interface IZoomControl
        Inherits ICarSystemControl

        ''' <summary>
        ''' All state-change events share the AxisEventArgs signature, so one handler method can be
        ''' wired to several of them.
        ''' </summary>
        Event _RangeYoverridedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _RangeTotalChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _ZoomRangeChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _ZoomEnabledChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _ZoomFreezedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)

        ''' <summary>
        ''' Action events for zooming in, zooming out and moving the zoom window, kept apart from
        ''' the state events above.
        ''' </summary>
        Event _ZoomIn(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _ZoomOut(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)
        Event _ZoomMoved(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs)

        ''' <summary>
        ''' These clip functions act per axis, whereas ShowTotalClip further down takes no axis
        ''' argument.
        ''' </summary>
        Function SetRangeXtotalClip() As Boolean
        Function SetRangeYtotalClip() As Boolean


        Sub SetRangeTotal(ByVal xRange As DALDATOR.Core.Structures.RangeF, ByVal yRange As DALDATOR.Core.Structures.RangeF)

        ''' <summary>
        ''' SetRangeTotal and SetZoomRange both take X first, then Y. To change one axis alone,
        ''' SetRangeXzoom and SetRangeYzoom further down take a single RangeF.
        ''' </summary>
        Sub SetZoomRange(ByVal xRange As DALDATOR.Core.Structures.RangeF, ByVal yRange As DALDATOR.Core.Structures.RangeF)
        ''' <summary>
        ''' SetZoomEnabled returns a Boolean while SetZoomFreezed returns nothing; the freeze state
        ''' is read back only through ZoomFreezed.
        ''' </summary>
        Function SetZoomEnabled(ByVal value As Boolean) As Boolean
        Sub SetZoomFreezed(ByVal value As Boolean)
        ReadOnly Property ZoomFreezed() As Boolean
        ''' <summary>
        ''' Both default to 0.1F per call, like the single-axis SetRangeXzoomIn/Out and
        ''' SetRangeYzoomIn/Out below, while the step methods default to 0.25F.
        ''' </summary>
        Function SetZoomIn(Optional ByVal zoomPercent As Single = 0.1F) As Boolean
        Function SetZoomOut(Optional ByVal zoomPercent As Single = 0.1F) As Boolean

        Function SetZoomXenabled() As Boolean
        ReadOnly Property ZoomXenabled() As Boolean
        Function SetZoomYenabled() As Boolean
        ReadOnly Property ZoomYenabled() As Boolean
        ''' <summary>
        ''' A caller can test these before calling SetZoomIn or SetZoomOut; each single-axis zoom
        ''' and step method below has a matching Possible property too.
        ''' </summary>
        ReadOnly Property ZoomInPossible() As Boolean
        ReadOnly Property ZoomOutPossible() As Boolean

        ''' <summary>
        ''' Per-axis freeze flags exist alongside the whole-view SetZoomFreezed, and each is read
        ''' through its own property.
        ''' </summary>
        Function SetRangeXzoomFreezed(ByVal value As Boolean) As Boolean
        ReadOnly Property RangeXzoomFreezed() As Boolean
        Function SetRangeYzoomFreezed(ByVal value As Boolean) As Boolean
        ReadOnly Property RangeYzoomFreezed() As Boolean

        Function SetRangeYoverrided(ByVal value As Boolean) As Boolean
        ''' <summary>
        ''' The second overload also passes a RangeF named syncRange; the base Y range itself is set
        ''' through SetRangeYbase and read through RangeYbase.
        ''' </summary>
        Function SetRangeYoverrided(ByVal value As Boolean, syncRange As DALDATOR.Core.Structures.RangeF) As Boolean
        Function SetRangeYbase(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean
        ReadOnly Property RangeYoverrided() As Boolean

        ''' <summary>
        ''' The scroll bar keeps its own back reference through IZoomScrollBar.SetZoomControl, so
        ''' control and scroll bar can refer to each other.
        ''' </summary>
        Sub SetZoomScrollBarX(ByVal value As IZoomScrollBar)
        ReadOnly Property ZoomScrollBarX() As IZoomScrollBar

        Sub SetZoomScrollBarY(ByVal value As IZoomScrollBar)
        ReadOnly Property ZoomScrollBarY() As IZoomScrollBar

        ''' <summary>
        ''' vLimitedIfOutOfRange defaults to True, the same default as
        ''' vLimitedIfMousePositionOutOfRange in IZoomViewer.SetZoomControl.
        ''' </summary>
        Sub SetZoomViewer(ByVal value As IZoomViewer, Optional vLimitedIfOutOfRange As Boolean = True)
        ReadOnly Property ZoomViewer() As IZoomViewer

        ReadOnly Property RangeYbase() As DALDATOR.Core.Structures.RangeF

        Function ShowTotalClip() As Boolean
        ''' <summary>
        ''' Each axis span can be given as a TimeSpan or as a Double, but it is read back only as a
        ''' TimeSpan.
        ''' </summary>
        Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
        Sub SetRangeXtimeSpan(ByVal value As Double)

        ReadOnly Property RangeXtimeSpan() As TimeSpan
        Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
        Sub SetRangeYtimeSpan(ByVal value As Double)

        ReadOnly Property RangeYtimeSpan() As TimeSpan
        Sub SetShowTotalClipByMouseDownRight(ByVal value As Boolean)
        ReadOnly Property ShowTotalClipByMouseDownRight() As Boolean

        ''' <summary>
        ''' Step methods come in forward/backward pairs for X and down/up pairs for Y, each
        ''' defaulting to 0.25F and each with a Possible property to test first.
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

        'Methods
        Overloads Function DrawZoomNet() As Rectangle
        ''' <summary>
        ''' The Net variants work from floating-point OsiPointF and RectangleF values and the Pxl
        ''' variants from integer Point and Rectangle values. All four overloads return a Rectangle,
        ''' and the colour-less overloads leave the colours to the implementation.
        ''' </summary>
        Overloads Function DrawZoomNet(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
        Overloads Function DrawZoomPxl() As Rectangle
        Overloads Function DrawZoomPxl(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle

        ''' <summary>
        ''' Start, current point and rectangle of the zoom net in floating-point types, with
        ''' ZoomNetRunning as its running flag. The ZoomPxl properties below give the same three
        ''' values in integer pixels.
        ''' </summary>
        ReadOnly Property ZoomNetStartPoint() As DALDATOR.Core.Structures.OsiPointF
        ReadOnly Property ZoomNetCurPoint() As DALDATOR.Core.Structures.OsiPointF
        ReadOnly Property ZoomNetRectangle() As System.Drawing.RectangleF
        ReadOnly Property ZoomNetRunning() As Boolean

        'ZoomPXL
        ReadOnly Property ZoomPxlStartPoint() As System.Drawing.Point
        ReadOnly Property ZoomPxlCurPoint() As System.Drawing.Point
        ReadOnly Property ZoomPxlRectangle() As System.Drawing.Rectangle

        ''' <summary>
        ''' ZoomEnabled and Zoomed cover the whole view; RangeXzoomEnabled, RangeXzoomed and their Y
        ''' twins below are the per-axis counterparts.
        ''' </summary>
        ReadOnly Property ZoomEnabled() As Boolean
        ReadOnly Property Zoomed() As Boolean

        Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
        ''' <summary>
        ''' The minimum difference is an Integer while RangeXzoom is a floating RangeF, so it cannot
        ''' express a fractional width such as 0.5.
        ''' </summary>
        Sub SetRangeXzoomMinDif(ByVal value As Integer)
        Function SetRangeXzoom(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean
        ReadOnly Property RangeXzoomEnabled() As Boolean
        ReadOnly Property RangeXzoomMinDif() As Integer
        ReadOnly Property RangeXzoom() As DALDATOR.Core.Structures.RangeF
        ReadOnly Property RangeXzoomed() As Boolean

        Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean
        Sub SetRangeYzoomMinDif(ByVal value As Integer)
        Function SetRangeYzoom(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean
        ReadOnly Property RangeYzoomEnabled() As Boolean
        ReadOnly Property RangeYzoomMinDif() As Integer
        ReadOnly Property RangeYzoom() As DALDATOR.Core.Structures.RangeF
        ReadOnly Property RangeYzoomed() As Boolean
    End Interface

End Namespace
