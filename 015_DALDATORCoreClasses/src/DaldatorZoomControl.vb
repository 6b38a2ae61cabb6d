' Adds zooming to the car-system control by keeping two ranges per axis: a total range held in
' this class's own fields and a zoom range stored in the base control's RangeX/RangeY, which
' RangeXzoom and RangeYzoom read back. Every zoom path (mouse drag, zoom in or out by percent,
' stepping and total clip) ends in SetRangeXzoom or SetRangeYzoom. Those two setters normalize
' direction, enforce a minimum width, write the base range and classify the change as ZoomIn,
' ZoomOut or ZoomMoved before raising ZoomRangeChanged. Setting a total through SetRangeX or
' SetRangeY resets that axis's zoom to the new total. A left-button drag records start and current
' points in value and pixel coordinates while ZoomNetRunning is set, redraws the net on each move
' and applies it on release. Per-axis enable flags combine with freeze flags that the draw area's
' active tool switches; the enable, zoom, step and total-clip methods clear the freeze first.
#Region " Imports "

Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

#End Region

<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\Zoom16x16.png")> _
Partial Public Class DaldatorZoomControl
  Inherits DaldatorCarSystemControl
  Implements IZoomControl

#Region " New "

  ''' <summary>
  ''' Sets up both axes as unfrozen and zoom-enabled, with right-click total clip off;
  ''' SetZoomEnabled raises enable events for each axis whose flag goes from False to True.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    ' Goes through the overrides below, so the stored totals are taken from the base range, which
    ' already serves as the zoom range; total and zoom therefore start equal.
    SetRangeX(MyBase.RangeX)
    SetRangeY(MyBase.RangeY)
    Me.SetZoomFreezed(False)
    Me.SetZoomEnabled(True)
    Me.SetShowTotalClipByMouseDownRight(False)
    Me.SetRangeXgridCount(3)
    ' _RangeXzoomMinDif starts at 0, so this call returns at its unchanged check and triggers no
    ' re-zoom.
    Me.SetRangeXzoomMinDif(0)
  End Sub

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Skips the base Dispose when IsDisposed is already True.
    If Me.IsDisposed = True Then
      Exit Sub
    End If

    MyBase.Dispose(disposing)
  End Sub

#End Region 'New

#Region " Implements IZoomControl "

#Region " delegates "

#End Region 'delegates

#Region " XYdata / ASixSystemControl / ACarSystemPaintControl "


  ''' <summary>
  ''' Net rectangle in value coordinates, normalized by DrawingEx from the drag's start and current
  ''' point; both points hold their structure defaults when no drag is running, because
  ''' SetStateInnerVarsZoomEnd resets them.
  ''' </summary>
  Public ReadOnly Property ZoomNetRectangle() As System.Drawing.RectangleF Implements INTERFACEs.IZoomControl.ZoomNetRectangle
    Get
      Return DrawingEx.GetNormalizedRectangle(ZoomNetStartPoint, ZoomNetCurPoint)
    End Get
  End Property

  ''' <summary>
  ''' Returns an empty Rectangle without drawing when the two points coincide (as right after
  ''' SetStateZoomStart) or when neither axis can zoom. For an axis that cannot zoom, the net is
  ''' stretched over that axis's whole total range. For example, with Y disabled and RangeY 0..50,
  ''' the points (10,7) and (40,9) are drawn as (10,0) and (40,50), a full-height band.
  ''' </summary>
  Public Overrides Function DrawZoomNet( _
        ByVal p1 As OsiPointF, _
        ByVal p2 As OsiPointF, _
        ByVal foreColor As System.Drawing.Color, _
        ByVal backColor As System.Drawing.Color
  ) As System.Drawing.Rectangle
    If p1 = p2 Then
      Return Nothing
    End If

    If Not ZoomEnabled Then
      Return Nothing
    End If

    If Not RangeXzoomEnabled Then
      p1.X = RangeX.Min
      p2.X = RangeX.Max
    End If

    If Not RangeYzoomEnabled Then
      p1.Y = CSng(RangeY.Min)
      p2.Y = CSng(RangeY.Max)
    End If

    ' The drawing itself is done by the base implementation, using the adjusted points.
    Return MyBase.DrawZoomNet(p1, p2, foreColor, backColor)

  End Function

  ''' <summary>
  ''' Draws the current drag net in black on a transparent background.
  ''' </summary>
  Public Overloads Function DrawZoomNet() As Rectangle Implements IZoomControl.DrawZoomNet
    Return DrawZoomNet(Me.ZoomNetStartPoint, Me.ZoomNetCurPoint, Color.Black, Color.Transparent)
  End Function

  Public Overloads Function DrawZoomNet(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle Implements IZoomControl.DrawZoomNet
    Return DrawZoomNet(Me.ZoomNetStartPoint, Me.ZoomNetCurPoint, foreColor, backColor)
  End Function

  ''' <summary>
  ''' Pixel-coordinate counterpart, using the start and current mouse pixels captured by
  ''' SetStateZoomStart and MouseMove.
  ''' </summary>
  Public Overloads Function DrawZoomPxl() As Rectangle Implements IZoomControl.DrawZoomPxl
    Return DrawZoomPxl(Me.ZoomPxlStartPoint, Me.ZoomPxlCurPoint, Color.Black, Color.Transparent)
  End Function

  Public Overloads Function DrawZoomPxl(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle Implements IZoomControl.DrawZoomPxl
    Return DrawZoomPxl(Me.ZoomPxlStartPoint, Me.ZoomPxlCurPoint, foreColor, backColor)
  End Function

#End Region ' XYdata / ASixSystemControl / ACarSystemPaintControl

#Region " ZoomEnabled / Zoomed "

  ''' <summary>
  ''' Returns True when at least one axis flag changed. The per-axis setters raise their own
  ''' ZoomRangeChanged and ZoomEnabledChanged events first, and this method adds a single XY
  ''' ZoomEnabledChanged on top.
  ''' </summary>
  Public Overridable Overloads Function SetZoomEnabled( _
                        ByVal value As Boolean
                        ) As Boolean Implements IZoomControl.SetZoomEnabled

    ' Unfreezing first makes the enabled properties reflect the stored flags again, since
    ' RangeXzoomEnabled and RangeYzoomEnabled report False while frozen.
    Me.SetZoomFreezed(False)

    ' Both setters are called before the test so that neither axis is skipped by short-circuiting.
    Dim vChangedX As Boolean = Me.SetRangeXzoomEnabled(value)
    Dim vChangedY As Boolean = Me.SetRangeYzoomEnabled(value)

    If vChangedX = False AndAlso vChangedY = False Then
      Return False
    End If

    Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.XY))
    Return True
  End Function

  ''' <summary>
  ''' Stores the X flag and returns True only when it changed. ZoomRangeChanged is raised before
  ''' ZoomEnabledChanged, even though the zoom range itself is not touched.
  ''' </summary>
  Public Overridable Function SetRangeXzoomEnabled( _
                  ByVal value As Boolean
                  ) As Boolean Implements IZoomControl.SetRangeXzoomEnabled

    ' This also clears the Y freeze, because SetZoomFreezed acts on both axes.
    Me.SetZoomFreezed(False)

    If Me._RangeXzoomEnabled = value Then
      Return False
    End If

    Me._RangeXzoomEnabled = value

    Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.X))

    Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.X))

    Return True
  End Function

  Public Overridable Function SetRangeYzoomEnabled( _
            ByVal value As Boolean
            ) As Boolean Implements IZoomControl.SetRangeYzoomEnabled

    Me.SetZoomFreezed(False)

    If Me._RangeYzoomEnabled = value Then
      Return False
    End If

    Me._RangeYzoomEnabled = value

    Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.Y))

    Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.Y))

    Return True
  End Function


  ''' <summary>
  ''' Only stores the flag, without raising an event; HandleMouseDownRight reads it on each
  ''' right-button press.
  ''' </summary>
  Public Sub SetShowTotalClipByMouseDownRight( _
                      ByVal value As Boolean
      ) Implements IZoomControl.SetShowTotalClipByMouseDownRight

    Me._ShowTotalClipByMouseDownRight = value
  End Sub

#End Region ' ZoomEnabled / Zoomed

#Region " Properties "

  ''' <summary>
  ''' Held WithEvents so that the handler below receives the draw area's _ActiveToolChanged;
  ''' assigning a new area through SetDrawArea unhooks the previous one.
  ''' </summary>
  Private WithEvents _DrawArea As INTERFACEs.IDrawAreaBase
  ''' <summary>
  ''' Passes the area to the base control first, then keeps it here for the event subscription.
  ''' </summary>
  Public Overrides Sub SetDrawArea(ByVal value As IDrawAreaBase)

    MyBase.SetDrawArea(value)

    Me._DrawArea = value

  End Sub
  ''' <summary>
  ''' Freezes zoom on both axes whenever the active tool has a greater enumeration value than
  ''' PaintControlCursor, and unfreezes otherwise; SetZoomFreezed raises events only for actual
  ''' changes.
  ''' </summary>
  Private Sub _DrawArea__ActiveToolChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DrawArea._ActiveToolChanged
    ' Uses the base DrawArea property; with no area set, the freeze state is left as it is.
    If Me.DrawArea Is Nothing Then
      Return
    End If

    Me.SetZoomFreezed(Me.DrawArea.ActiveTool > ActiveTool.PaintControlCursor)
  End Sub

  ''' <summary>Gets flag if pressing MouseButtonDown.Right the
  ''' total clip range will be set.</summary>
  Public ReadOnly Property ShowTotalClipByMouseDownRight() As Boolean Implements IZoomControl.ShowTotalClipByMouseDownRight
    Get
      Return Me._ShowTotalClipByMouseDownRight
    End Get
  End Property

#End Region ' Properties

#Region " KeyState "

  ''' <summary>Gets flag if one of ZoomRangeX or ZoomRangeY
  ''' differ from RangeXzoom or RangeYzoom.</summary>
  Public Overridable ReadOnly Property Zoomed() As Boolean Implements IZoomControl.Zoomed
    Get
      ' Each axis compares its total (for X, including RangeXspread) with its zoom range, and a
      ' difference on either axis is enough.
      If Me.RangeXzoomed = False AndAlso Me.RangeYzoomed = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  ''' <summary>Gets flag if zooming is enabled on one of the axes.</summary>
  Public Overridable ReadOnly Property ZoomEnabled() As Boolean Implements IZoomControl.ZoomEnabled
    Get
      ' Both per-axis properties already return False while frozen, so a frozen control reports
      ' False here and the mouse handlers ignore input.
      If Me.RangeXzoomEnabled = False AndAlso Me.RangeYzoomEnabled = False Then
        Return False
      End If

      Return True
    End Get
  End Property


#End Region ' KeyState


  ''' <summary>Overrides to set the cursor of current instance.</summary>
  Public Overrides Sub Refresh()

    ' The cursor is updated before every repaint so that it follows enable and freeze changes,
    ' including those made by the draw area's tool switch.
    Me.SetStateCursor()

    MyBase.Refresh()
  End Sub

#Region " SetStateCursor via activation / CarSystem_IsControlling "

  ''' <summary>
  ''' Last cursor assigned by SetStateCursor; it starts as Nothing, so the first call always
  ''' assigns.
  ''' </summary>
  Private pPrevCursor As Windows.Forms.Cursor
  ''' <summary>Changes and remembers current cursor style.</summary>
  Public Overridable Function SetStateCursor() As Windows.Forms.Cursor

    Dim vCurCursor As Windows.Forms.Cursor = Me.Cursor

    ' The cursor shows which axes can zoom: Cross for both, VSplit for X only, HSplit for Y only,
    ' and Default for none (which includes the frozen case, since the enabled properties fold in
    ' the freeze).
    If Me.RangeXzoomEnabled = True AndAlso Me.RangeYzoomEnabled = True Then
      vCurCursor = Windows.Forms.Cursors.Cross
    ElseIf Me.RangeXzoomEnabled = True Then
      vCurCursor = Windows.Forms.Cursors.VSplit
    ElseIf Me.RangeYzoomEnabled = True Then
      vCurCursor = Windows.Forms.Cursors.HSplit
    Else
      vCurCursor = Windows.Forms.Cursors.Default
    End If

    ' The comparison is with the cursor this method last set, not with Me.Cursor, so a cursor
    ' assigned elsewhere stays until the zoom state yields a different result.
    If pPrevCursor <> vCurCursor Then
      Me.Cursor = vCurCursor
      pPrevCursor = vCurCursor
    End If

    Return pPrevCursor
  End Function

#End Region ' SetStateCursor via activation / CarSystem_IsControlling


#Region " Events "

  ''' <summary>Raises if base range changed, this means outer limits to move or zoom.</summary>
  Public Event _RangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._RangeTotalChanged
  ''' <summary>
  ''' Raised per axis by SetRangeX and SetRangeY, and once more with Axis.XY by SetRangeTotal.
  ''' </summary>
  Protected Friend Overridable Sub OnRangeTotalChanged(ByVal e As AxisEventArgs)
    RaiseEvent _RangeTotalChanged(Me, e)
  End Sub

  Public Event _ZoomEnabledChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomEnabledChanged
  ''' <summary>
  ''' Raised per axis by SetRangeXzoomEnabled and SetRangeYzoomEnabled, and with Axis.XY by
  ''' SetZoomEnabled.
  ''' </summary>
  Protected Overridable Sub OnZoomEnabledChanged(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomEnabledChanged(Me, e)
  End Sub

  ''' <summary>Raises if the zoom freeze state changed.</summary>
  Public Event _ZoomFreezedChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomFreezedChanged
  ''' <summary>
  ''' Raised per axis when a freeze flag changes, and once more with Axis.XY by SetZoomFreezed.
  ''' </summary>
  Protected Overridable Sub OnZoomFreezedChanged(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomFreezedChanged(Me, e)
  End Sub

  ''' <summary>Raises if the zoom range was reduced.</summary>
  ''' <remarks>Ensure not to raise this event when changing other variables.</remarks>
  Public Event _ZoomIn(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomIn
  ''' <summary>
  ''' SetRangeXzoom and SetRangeYzoom raise this per axis when the new width is smaller; SetZoomIn
  ''' raises it again with Axis.XY.
  ''' </summary>
  Protected Overridable Sub OnZoomIn(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomIn(Me, e)
  End Sub

  ''' <summary>Raises if the zoom range changed but the extend of range values remains equal.</summary>
  ''' <remarks>Ensure not to raise this event when changing other variables.</remarks>
  Public Event _ZoomMoved(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomMoved
  ''' <summary>
  ''' Raised when the new zoom width equals the old one, as after a step.
  ''' </summary>
  Protected Overridable Sub OnZoomMoved(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomMoved(Me, e)
  End Sub

  ''' <summary>Raises if the zoomrange was expanded.</summary>
  ''' <remarks>Ensure not to raise this event when changing other variables.</remarks>
  Public Event _ZoomOut(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomOut
  ''' <summary>
  ''' Raised per axis when the width grows, and with Axis.XY by SetZoomOut.
  ''' </summary>
  Protected Overridable Sub OnZoomOut(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomOut(Me, e)
  End Sub

  ''' <summary>Raises if the range within base range changed but extend may stay equal.</summary>
  ''' <remarks>Ensure not to raise this event when changing other variables.</remarks>
  Public Event _ZoomRangeChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomRangeChanged
  ''' <summary>
  ''' Also raised by the enable setters and, with Axis.XY, by ShowTotalClip and SetZoomRange, so
  ''' handlers can receive it without any range having moved.
  ''' </summary>
  Protected Overridable Sub OnZoomRangeChanged(ByVal e As AxisEventArgs)
    RaiseEvent _ZoomRangeChanged(Me, e)
  End Sub

#End Region ' Events

#End Region ' Implements IZoomControl

#Region " Methods "

  Private Sub DaldatorCarSystemPaintControl_Paint( _
          ByVal sender As System.Object, _
          ByVal e As System.Windows.Forms.PaintEventArgs _
          ) Handles MyBase.Paint


  End Sub


  ''' <summary>
  ''' Control.MouseButtons is the shared current button state, not e.Button; with two buttons held
  ''' it is a combined value that matches neither case, so nothing starts.
  ''' </summary>
  Private Sub DaldatorZoomControl_MouseDown( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs _
  ) Handles MyBase.MouseDown

    ' No zoom net starts while both axes are disabled or frozen.
    If ZoomEnabled = False Then
      Exit Sub
    End If

    Select Case Windows.Forms.Control.MouseButtons

      Case Windows.Forms.MouseButtons.Right
        Me.HandleMouseDownRight(e)

      Case Windows.Forms.MouseButtons.Left
        Me.SetStateZoomStart(e)

    End Select

  End Sub

  ''' <summary>
  ''' Updates only the current corner of the net; the start corner stays as captured on mouse down.
  ''' </summary>
  Private Sub DaldatorZoomControl_MouseMove( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs _
  ) Handles MyBase.MouseMove

    If ZoomEnabled = False Then
      Exit Sub
    End If

    If ZoomNetRunning = False Then
      Exit Sub
    End If

    Dim curPixel As Drawing.Point
    Dim curPointF As OsiPointF = Me.GetMousePoint(True, False)
    ' The Renderer must be a CarSystemRenderer, otherwise CType raises InvalidCastException.
    curPixel = CType(Me.Renderer, CarSystemRenderer).GetMousePoint(Me)

    Me._curPointF = curPointF
    Me._curPixel = curPixel

    ' Refresh repaints so the net follows the mouse, and it also reruns SetStateCursor.
    Me.Refresh()
  End Sub

  ''' <summary>
  ''' Applies the net on release. With both axes enabled, it zooms only if the drag has extent on
  ''' both axes; otherwise it zooms the single enabled axis. For example, start (10,5) and release
  ''' (40,5) with both axes on give rgYNet.Diff = 0, so no zoom happens and the drag is discarded.
  ''' </summary>
  Private Sub DaldatorZoomControl_MouseUp( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs _
  ) Handles MyBase.MouseUp
    If ZoomEnabled = False Then
      Exit Sub
    End If

    If ZoomNetRunning = False Then
      Exit Sub
    End If

    ' Start and end may come in either order; SetRangeXzoom and SetRangeYzoom make them ascending
    ' and then orient them like the total.
    Dim rgXNet As New RangeF(Me.ZoomNetStartPoint.X, Me.ZoomNetCurPoint.X)
    Dim rgYNet As New RangeF(Me.ZoomNetStartPoint.Y, Me.ZoomNetCurPoint.Y)

    If Me.RangeXzoomEnabled = True AndAlso Me.RangeYzoomEnabled = True Then
      If rgXNet.Diff <> 0 AndAlso rgYNet.Diff <> 0 Then
        Me.SetZoomRange(rgXNet, rgYNet)
      End If

    ElseIf Me.RangeXzoomEnabled = True Then
      If rgXNet.Diff <> 0 Then
        Me.SetRangeXzoom(rgXNet)
      End If

    ElseIf Me.RangeYzoomEnabled = True Then
      If rgYNet.Diff <> 0 Then
        Me.SetRangeYzoom(rgYNet)
      End If


    End If

    ' Clears the drag state in every case, including when no zoom was applied, before the repaint.
    Me.SetStateInnerVarsZoomEnd(e)


#If Not Debug Then
    ' In builds without the Debug constant, an exception during the repaint is shown in a message
    ' box instead of propagating out of the event handler.
    Try
#End If

      Me.Refresh()

#If Not Debug Then
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical)
    End Try
#End If 'Debug

  End Sub

  Private Sub DaldatorZoomControl_MouseWheel( _
  ByVal sender As Object, _
  ByVal e As System.Windows.Forms.MouseEventArgs _
) Handles MyBase.MouseWheel
    If ZoomEnabled = False Then
      Exit Sub
    End If

  End Sub

  ''' <summary>
  ''' Resets both axes to their total ranges and repaints, but only when
  ''' ShowTotalClipByMouseDownRight is on; overriding classes can change this reaction.
  ''' </summary>
  Protected Overridable Sub HandleMouseDownRight( _
        ByVal e As System.Windows.Forms.MouseEventArgs)

    If Me.ShowTotalClipByMouseDownRight = False Then
      Exit Sub
    End If

    Me.ShowTotalClip()

    Me.Refresh()
  End Sub

  ''' <summary>
  ''' Starts a drag. The value and pixel corners both begin at the press position, so DrawZoomNet
  ''' sees equal points and draws nothing until the mouse moves. GetMousePoint is called here with
  ''' different arguments than in MouseMove.
  ''' </summary>
  Protected Overridable Sub SetStateZoomStart(ByVal e As System.Windows.Forms.MouseEventArgs)

    _zoomNetRunning = True

    _startPointF = Me.GetMousePoint(False, False)
    _startPixel = CType(Me.Renderer, CarSystemRenderer).GetMousePoint(Me)
    _curPointF = _startPointF
    _curPixel = _startPixel
  End Sub

  ''' <summary>
  ''' Resets both corners to their structure defaults and ends the drag; afterwards, MouseMove and
  ''' MouseUp stop at their ZoomNetRunning check.
  ''' </summary>
  Protected Overridable Sub SetStateInnerVarsZoomEnd(ByVal e As System.Windows.Forms.MouseEventArgs)

    _curPointF = Nothing
    _curPixel = Nothing

    _startPointF = Nothing
    _startPixel = Nothing

    _zoomNetRunning = False

  End Sub

#End Region 'Methods

#Region " Variables "

  ''' <summary>
  ''' Stored enable flags; the public RangeXzoomEnabled and RangeYzoomEnabled also fold in the
  ''' freeze flags.
  ''' </summary>
  Private _RangeXzoomEnabled As Boolean
  Private _RangeYzoomEnabled As Boolean
  Private _ShowTotalClipByMouseDownRight As Boolean
  Private _startPointF As OsiPointF
  Private _curPointF As OsiPointF
  Private _startPixel As Drawing.Point
  Private _curPixel As Drawing.Point
  Private _zoomNetRunning As Boolean
  ''' <summary>
  ''' Freeze flags set through SetZoomFreezed, including from the draw area's tool change; they
  ''' disable zooming without changing the stored enable flags.
  ''' </summary>
  Private _RangeXzoomFreezed As Boolean
  Private _RangeYzoomFreezed As Boolean

#End Region 'Variables

  ''' <summary>
  ''' True from a left-button press until the next release handled while zoom is enabled.
  ''' </summary>
  Public ReadOnly Property ZoomNetRunning() As Boolean Implements IZoomControl.ZoomNetRunning
    Get
      Return _zoomNetRunning
    End Get
  End Property

  Public Overridable ReadOnly Property ZoomNetStartPoint() As OsiPointF Implements IZoomControl.ZoomNetStartPoint
    Get
      Return _startPointF
    End Get
  End Property

  Public Overridable ReadOnly Property ZoomNetCurPoint() As OsiPointF Implements IZoomControl.ZoomNetCurPoint
    Get
      Return _curPointF
    End Get
  End Property

  Public Overridable ReadOnly Property ZoomPxlStartPoint() As System.Drawing.Point Implements IZoomControl.ZoomPxlStartPoint
    Get
      Return _startPixel
    End Get
  End Property

  Public Overridable ReadOnly Property ZoomPxlCurPoint() As System.Drawing.Point Implements IZoomControl.ZoomPxlCurPoint
    Get
      Return _curPixel
    End Get
  End Property

  ''' <summary>
  ''' Normalized pixel rectangle of the current net, built from the same corner pair that
  ''' DrawZoomPxl uses.
  ''' </summary>
  Public ReadOnly Property ZoomPxlRectangle() As System.Drawing.Rectangle Implements IZoomControl.ZoomPxlRectangle
    Get
      Return DrawingEx.GetNormalizedRectangle(ZoomPxlStartPoint, ZoomPxlCurPoint)
    End Get
  End Property

#Region " ZoomFreezed "

  ''' <summary>Sets the freeze state of both axes.</summary>
  Public Overridable Sub SetZoomFreezed(ByVal value As Boolean) Implements IZoomControl.SetZoomFreezed
    ' Both setters run before the test; each raises its own axis event, and the XY event follows
    ' only if at least one flag changed.
    Dim ric As Boolean = Me.SetRangeXzoomFreezed(value)
    Dim ric2 As Boolean = Me.SetRangeYzoomFreezed(value)
    If ric = False AndAlso ric2 = False Then
      Exit Sub
    End If

    Me.OnZoomFreezedChanged(New AxisEventArgs(Me, Axis.XY))
  End Sub

  Public Overridable Function SetRangeXzoomFreezed( _
                      ByVal value As Boolean
                      ) As Boolean Implements IZoomControl.SetRangeXzoomFreezed

    ' Returns True only on a real change, which SetZoomFreezed uses to decide on the XY event.
    If _RangeXzoomFreezed = value Then
      Return False
    End If

    _RangeXzoomFreezed = value

    Me.OnZoomFreezedChanged(New AxisEventArgs(Me, Axis.X))

    Return True
  End Function

  Public Overridable Function SetRangeYzoomFreezed( _
                  ByVal value As Boolean
                  ) As Boolean Implements IZoomControl.SetRangeYzoomFreezed


    If _RangeYzoomFreezed = value Then
      Return False
    End If

    _RangeYzoomFreezed = value

    Me.OnZoomFreezedChanged(New AxisEventArgs(Me, Axis.Y))

    Return True
  End Function

  ''' <summary>Gets flag if one of ZoomRangeX or ZoomRangeY
  ''' cannot be changed if True.</summary>
  Public ReadOnly Property ZoomFreezed() As Boolean Implements IZoomControl.ZoomFreezed
    Get
      If Me.RangeXzoomFreezed = False AndAlso Me.RangeYzoomFreezed = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  ''' <summary>Gets flag if ZoomRangeX
  ''' cannot be changed if True.</summary>
  Public ReadOnly Property RangeXzoomFreezed() As Boolean Implements IZoomControl.RangeXzoomFreezed
    Get
      Return _RangeXzoomFreezed
    End Get
  End Property

  ''' <summary>Gets flag if ZoomRangeY
  ''' cannot be changed if True.</summary>
  Public ReadOnly Property RangeYzoomFreezed() As Boolean Implements IZoomControl.RangeYzoomFreezed
    Get
      Return _RangeYzoomFreezed
    End Get
  End Property


#End Region ' ZoomFreezed

  ''' <summary>
  ''' Minimum width of the X zoom, enforced by SetRangeXzoom and by getRangeZoom. Even with 0, a
  ''' zero-width request is still spread by 1.
  ''' </summary>
  Private _RangeXzoomMinDif As Integer
  ''' <summary>
  ''' When True, RangeY returns _RangeYsyncRange instead of the stored total, and SetRangeY writes
  ''' there.
  ''' </summary>
  Private _RangeYoverrided As Boolean
  Private _RangeYsyncRange As RangeF


  ''' <summary>
  ''' Stored total ranges. RangeX adds RangeXspread to _RangeX_TOTAL, while the zoom ranges live in
  ''' the base control.
  ''' </summary>
  Private _RangeY_TOTAL As RangeF
  Private _RangeYzoomMinDif As Integer
  Private _RangeX_TOTAL As RangeF

#Region " ?RangeXZoom? "

  ''' <summary>
  ''' After storing the new minimum, re-applies the current zoom with the force flag set, so
  ''' SetRangeXzoom passes its unchanged checks and widens the range if it is now too narrow. The
  ''' Finally clears the flag even when SetRangeXzoom returns early, for example on an OutOfRange
  ''' endpoint.
  ''' </summary>
  Public Overridable Sub SetRangeXzoomMinDif( _
                  ByVal value As Integer) Implements IZoomControl.SetRangeXzoomMinDif

    If Me._RangeXzoomMinDif = value Then
      Exit Sub
    End If

    Me._RangeXzoomMinDif = value

    'update
    ForceNextSetXXX()
    Try
      Me.SetRangeXzoom(Me.RangeXzoom)
    Finally
      DeForceNextSetXXX()
    End Try
  End Sub

  ''' <summary>
  ''' Central setter for the X zoom. It normalizes the range, enforces the minimum width, writes the
  ''' result into the base control's RangeX (which RangeXzoom reads) and raises one of ZoomIn,
  ''' ZoomOut or ZoomMoved, then ZoomRangeChanged. It returns False when nothing was written.
  ''' Clipping to the total is left to callers such as getRangeZoom and getRangeStep.
  ''' </summary>
  Public Overridable Function SetRangeXzoom(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeXzoom

    ' A forced call (see SetRangeXzoomMinDif) skips this unchanged check.
    If value = Me.RangeXzoom AndAlso Me._forceNextSetXXX = False Then
      Return False
    End If

    ' Endpoints equal to Helper.Constants.OutOfRange are rejected without any change.
    If value.Min = Helper.Constants.OutOfRange OrElse _
          value.Max = Helper.Constants.OutOfRange Then
      Return False
    End If

    Dim rgTot As RangeF = Me.RangeX
    If rgTot.Diff < 0 Then
      rgTot.Reverse()
    End If

    ' Works on an ascending copy. The flag records that the caller passed the range reversed, so
    ' the later equality check does not stop the reorientation.
    Dim vRangeRevd As Boolean = False
    If value.Diff() < 0 Then
      value.Reverse()
      vRangeRevd = True
    End If

    ' The minimum-width rule is skipped only when both the request and the total have zero width.
    ' A zero-width request is widened with Spread; a narrower one grows on both ends by the
    ' shortfall. For example, 10..12 with a minimum of 6 grows by 4 each way to 6..16, which is at
    ' least the minimum.
    If value.Diff <> 0 OrElse Me.RangeX.Diff <> 0 Then
      If value.Diff = 0 Then
        If Me.RangeXzoomMinDif > 0 Then
          value.Spread(Me.RangeXzoomMinDif)
        Else
          value.Spread(1)
        End If
      ElseIf value.Diff < Me.RangeXzoomMinDif Then
        value.Max += Me.RangeXzoomMinDif - value.Diff
        value.Min -= Me.RangeXzoomMinDif - value.Diff
      End If
    End If

    ' A forced call clears the force flag here and always continues; otherwise, an unchanged base
    ' range that was not reversed ends the call.
    If Me._forceNextSetXXX = True Then
      Me.DeForceNextSetXXX()
      'continue
    ElseIf MyBase.RangeX = value AndAlso _
              vRangeRevd = False Then
      Return False
    End If

    Dim vRangeOldDiff As Double
    Dim vRangeNewDiff As Double

    ' Orients the result like the total: descending when RangeX is descending, ascending when it
    ' is ascending, and left ascending when RangeX has zero width.
    Dim d = Me.RangeX.Diff
    If d < 0 Then
      If value.Diff > 0 Then
        value.Reverse()
      End If
    ElseIf d > 0 Then
      If value.Diff < 0 Then
        value.Reverse()
      End If
    End If
    ' Widths are compared as absolute values. For example, an old zoom of 0..100 and a new one of
    ' 20..60 give 40 < 100, so only ZoomIn is raised; 30..130 would raise ZoomMoved.
    vRangeNewDiff = Math.Abs(value.Diff)
    vRangeOldDiff = Math.Abs(Me.RangeXzoom.Diff)

    Dim vZoomIn As Boolean = vRangeNewDiff < vRangeOldDiff
    Dim vZoomOut As Boolean = vRangeNewDiff > vRangeOldDiff
    Dim vZoomMoved As Boolean = vRangeNewDiff = vRangeOldDiff

    MyBase.SetRangeX(value)

    Dim e As New AxisEventArgs(Me, Axis.X)
    If vZoomIn = True Then
      Me.OnZoomIn(e)
    End If
    If vZoomOut = True Then
      Me.OnZoomOut(e)
    End If
    If vZoomMoved = True Then
      Me.OnZoomMoved(e)
    End If
    Me.OnZoomRangeChanged(e)

    Return True
  End Function

  ''' <summary>
  ''' Stores a new X total and, if it differs, sets the zoom to exactly that value (without
  ''' RangeXspread) before raising RangeTotalChanged, so a new total replaces the current X zoom.
  ''' </summary>
  Public Overrides Function SetRangeX(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeX
    If Me._RangeX_TOTAL = value Then
      Return False
    End If

    Me._RangeX_TOTAL = value

    Me.SetRangeXzoom(value)

    Me.OnRangeTotalChanged(New AxisEventArgs(Me, Axis.X))

    Return True
  End Function

  ''' <summary>
  ''' The X total becomes 0 up to the span's length in milliseconds; for example, 1.5 s gives
  ''' 0..1500.
  ''' </summary>
  Public Overridable Sub SetRangeXtimeSpan(ByVal value As TimeSpan) Implements IZoomControl.SetRangeXtimeSpan
    Dim rg As New RangeF(0, value.TotalMilliseconds)
    Me.SetRangeX(rg)
  End Sub

  ''' <summary>
  ''' The value is in milliseconds and is converted with CInt, which rounds to the nearest Integer
  ''' (halves to even) and raises OverflowException outside the Integer range.
  ''' </summary>
  Public Overridable Sub SetRangeXtimeSpan(ByVal value As Double) Implements INTERFACEs.IZoomControl.SetRangeXtimeSpan
    Dim tspan As New TimeSpan(0, 0, 0, 0, CInt(value))
    Me.SetRangeXtimeSpan(tspan)
  End Sub

  ''' <summary>
  ''' The base control's RangeX holds the zoom range; the total is kept in this class.
  ''' </summary>
  Public Overridable ReadOnly Property RangeXzoom() As RangeF Implements IZoomControl.RangeXzoom
    Get
      Return MyBase.RangeX
    End Get
  End Property

  ''' <summary>
  ''' Passes on the base scaling data with RangeZoom replaced by the current zoom range.
  ''' </summary>
  Public Overrides ReadOnly Property RangeXdata() As ScalingData
    Get
      Dim vData As ScalingData = MyBase.RangeXdata
      vData.RangeZoom = Me.RangeXzoom
      Return vData
    End Get
  End Property

  Public Overrides ReadOnly Property RangeYdata() As ScalingData
    Get
      Dim vData As ScalingData = MyBase.RangeYdata
      vData.RangeZoom = Me.RangeYzoom
      Return vData
    End Get
  End Property

  Public Overridable ReadOnly Property RangeXzoomMinDif() As Integer Implements IZoomControl.RangeXzoomMinDif
    Get
      Return Me._RangeXzoomMinDif
    End Get
  End Property

  ''' <summary>
  ''' Width of the X total (including RangeXspread) as a TimeSpan, with the millisecond width
  ''' rounded to an Integer by CInt.
  ''' </summary>
  Public ReadOnly Property RangeXtimeSpan() As TimeSpan Implements IZoomControl.RangeXtimeSpan
    Get
      Return New TimeSpan(0, 0, 0, 0, CInt(Math.Abs(Me.RangeX.Diff)))
    End Get
  End Property

  ''' <summary>
  ''' Compares the spread-adjusted total with the zoom range; any difference counts as zoomed.
  ''' </summary>
  Public Overridable ReadOnly Property RangeXzoomed() As Boolean Implements IZoomControl.RangeXzoomed
    Get
      Return Me.RangeX <> Me.RangeXzoom
    End Get
  End Property

  ''' <summary>
  ''' Returns False while frozen, even if the stored flag is True.
  ''' </summary>
  Public Overridable ReadOnly Property RangeXzoomEnabled() As Boolean Implements IZoomControl.RangeXzoomEnabled
    Get
      If Me._RangeXzoomEnabled = False OrElse Me.RangeXzoomFreezed = True Then
        Return False
      End If

      Return True
    End Get
  End Property

#End Region ' ?RangeXZoom?

#Region " ScrollBarX / ZoomViewer "

  ''' <summary>
  ''' Optional attached scroll bars, set only through SetZoomScrollBarX and SetZoomScrollBarY.
  ''' </summary>
  Friend _ZoomScrollBarX As INTERFACEs.IZoomScrollBar
  Friend _ZoomScrollBarY As INTERFACEs.IZoomScrollBar

  ''' <summary>
  ''' Setting the same instance again returns at once, so the bar's SetZoomControl runs only on an
  ''' actual change. Setting Nothing just forgets the current bar without informing it.
  ''' </summary>
  Public Sub SetZoomScrollBarX(ByVal value As IZoomScrollBar) Implements INTERFACEs.IZoomControl.SetZoomScrollBarX
    If Me._ZoomScrollBarX Is value Then
      Exit Sub
    End If

    Me._ZoomScrollBarX = value

    If value Is Nothing Then
      Exit Sub
    End If

    value.SetZoomControl(Me)

  End Sub

  Public Sub SetZoomScrollBarY(ByVal value As IZoomScrollBar) Implements INTERFACEs.IZoomControl.SetZoomScrollBarY
    If Me._ZoomScrollBarY Is value Then
      Exit Sub
    End If

    Me._ZoomScrollBarY = value

    If value Is Nothing Then
      Exit Sub
    End If

    value.SetZoomControl(Me)
  End Sub

#End Region ' ScrollBarX / ZoomViewer

  Friend _ZoomViewer As INTERFACEs.IZoomViewer

  ''' <summary>
  ''' Follows the same pattern as the scroll bars. A call with the same viewer but a different
  ''' vLimitedIfOutOfRange is ignored; otherwise the flag is passed unchanged to the viewer's
  ''' SetZoomControl.
  ''' </summary>
  Public Sub SetZoomViewer(ByVal value As IZoomViewer, Optional ByVal vLimitedIfOutOfRange As Boolean = True) Implements INTERFACEs.IZoomControl.SetZoomViewer
    If Me._ZoomViewer Is value Then
      Exit Sub
    End If

    Me._ZoomViewer = value

    If value Is Nothing Then
      Exit Sub
    End If

    value.SetZoomControl(Me, vLimitedIfOutOfRange)
  End Sub

  Public ReadOnly Property ZoomScrollBarX() As IZoomScrollBar Implements INTERFACEs.IZoomControl.ZoomScrollBarX
    Get
      Return Me._ZoomScrollBarX
    End Get
  End Property

  Public ReadOnly Property ZoomScrollBarY() As IZoomScrollBar Implements INTERFACEs.IZoomControl.ZoomScrollBarY
    Get
      Return Me._ZoomScrollBarY
    End Get
  End Property

  Public ReadOnly Property ZoomViewer() As IZoomViewer Implements INTERFACEs.IZoomControl.ZoomViewer
    Get
      Return Me._ZoomViewer
    End Get
  End Property

#Region " >>> RangeX <<< "

  ''' <summary>
  ''' The total X range as seen by every other member: the stored total plus RangeXspread.
  ''' </summary>
  Public Overrides ReadOnly Property RangeX() As RangeF
    Get
      Return Me._RangeX_TOTAL + Me.RangeXspread
    End Get
  End Property

#Region " ShowTotalClip "

  ''' <summary>Sets zoomrange within baserange.</summary>
  Public Overridable Function ShowTotalClip() As Boolean Implements IZoomControl.ShowTotalClip

    Me.SetZoomFreezed(False)

    ' Both axes are reset before the test; each raises its own zoom events, and the XY
    ' ZoomRangeChanged follows only if one of them changed.
    Dim vChangedX As Boolean = Me.SetRangeXtotalClip()
    Dim vChangedY As Boolean = Me.SetRangeYtotalClip()

    If vChangedX = False AndAlso vChangedY = False Then
      Return False
    End If

    Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.XY))

    Return True
  End Function

  Public Overridable Function SetRangeXtotalClip() As Boolean Implements IZoomControl.SetRangeXtotalClip
    ' Sets the X zoom to RangeX, which includes RangeXspread.
    Return Me.SetRangeXzoom(Me.RangeX)
  End Function

  ''' <summary>
  ''' Sets both totals (each also resetting its zoom and raising its own RangeTotalChanged) and adds
  ''' one XY RangeTotalChanged if either changed.
  ''' </summary>
  Public Sub SetRangeTotal(ByVal xRange As RangeF, ByVal yRange As RangeF) Implements IZoomControl.SetRangeTotal
    Dim vChangedX As Boolean = Me.SetRangeX(xRange)
    Dim vChangedY As Boolean = Me.SetRangeY(yRange)

    If vChangedX = False AndAlso vChangedY = False Then
      Exit Sub
    End If

    Me.OnRangeTotalChanged(New AxisEventArgs(Me, Axis.XY))
  End Sub

#End Region 'ShowTotalClip

#Region " Zoom "

  ''' <summary>
  ''' Narrows both axes by zoomPercent of their current zoom width (0.1 means 10%) and, when either
  ''' axis changed, raises an XY ZoomIn on top of the per-axis events.
  ''' </summary>
  Public Overridable Function SetZoomIn( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetZoomIn

    Dim vChangedX As Boolean = Me.SetRangeXzoomIn(zoomPercent)
    Dim vChangedY As Boolean = Me.SetRangeYzoomIn(zoomPercent)

    If vChangedX = False AndAlso vChangedY = False Then
      Return False
    End If

    Me.OnZoomIn(New AxisEventArgs(Me, Axis.XY))

    Return True
  End Function

  Public Overridable Function SetRangeXzoomIn( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetRangeXzoomIn

    ' After unfreezing, RangeXzoomFreezed is False, so the next test returns False exactly when
    ' the stored X enable flag is off.
    Me.SetZoomFreezed(False)

    If Me.RangeXzoomEnabled = False AndAlso Me.RangeXzoomFreezed = False Then
      Return False
    End If

    Dim vNewRange As RangeF

    ' Direction -1 narrows the range. getRangeZoom returns False when the zoom lies outside the
    ' total, when either range has zero width, or when the result would be narrower than
    ' RangeXzoomMinDif.
    If Not Me.getRangeZoom(
          Me.RangeX, _
          Me.RangeXzoom, _
          Me.RangeXzoomMinDif,
          vNewRange, -1, zoomPercent) Then
      Return False
    End If

    Return Me.SetRangeXzoom(vNewRange)
  End Function

  ''' <summary>
  ''' True when either axis could still shrink, judged by width alone; the enable and freeze flags
  ''' are not consulted.
  ''' </summary>
  Public ReadOnly Property ZoomInPossible() As Boolean Implements IZoomControl.ZoomInPossible
    Get
      If Me.RangeXzoomInPossible = False AndAlso Me.RangeYzoomInPossible = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  Public ReadOnly Property RangeXzoomInPossible() As Boolean Implements IZoomControl.RangeXzoomInPossible
    Get
      ' For example, a zoom width of 250 with a minimum of 100 gives True, while a width equal to
      ' the minimum gives False.
      Return Math.Abs(Me.RangeXzoom.Diff) > Me.RangeXzoomMinDif
    End Get
  End Property

  Public ReadOnly Property RangeYzoomInPossible() As Boolean Implements IZoomControl.RangeYzoomInPossible
    Get
      Return Math.Abs(Me.RangeYzoom.Diff) > Me.RangeYzoomMinDif
    End Get
  End Property

  ''' <summary>
  ''' Widens both axes by zoomPercent of their zoom width and adds an XY ZoomOut when either axis
  ''' changed.
  ''' </summary>
  Public Overridable Function SetZoomOut( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetZoomOut

    Dim vChangedX As Boolean = Me.SetRangeXzoomOut(zoomPercent)
    Dim vChangedY As Boolean = Me.SetRangeYzoomOut(zoomPercent)

    If vChangedX = False AndAlso vChangedY = False Then
      Return False
    End If

    Me.OnZoomOut(New AxisEventArgs(Me, Axis.XY))

    Return True
  End Function

  Public Overridable Function SetRangeXzoomOut( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetRangeXzoomOut

    Me.SetZoomFreezed(False)

    If Me.RangeXzoomEnabled = False AndAlso Me.RangeXzoomFreezed = False Then
      Return False
    End If

    Dim vNewRange As RangeF

    ' Direction 1 widens the range. The result is clipped to the total, so a zoom already at the
    ' total yields the same range, and SetRangeXzoom then returns False.
    If Not Me.getRangeZoom(
          Me.RangeX, _
          Me.RangeXzoom, _
          Me.RangeXzoomMinDif,
          vNewRange, 1, zoomPercent) Then
      Return False
    End If

    Return Me.SetRangeXzoom(vNewRange)
  End Function

  Public ReadOnly Property ZoomOutPossible() As Boolean Implements IZoomControl.ZoomOutPossible
    Get
      If Me.RangeXzoomOutPossible = False AndAlso Me.RangeYzoomOutPossible = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  Public ReadOnly Property RangeXzoomOutPossible() As Boolean Implements IZoomControl.RangeXzoomOutPossible
    Get
      ' Zooming out is offered only while X is enabled, not frozen, and its zoom differs from its
      ' total.
      If Me.RangeXzoomEnabled = False OrElse Me.RangeXzoomed = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  Public ReadOnly Property RangeYzoomOutPossible() As Boolean Implements IZoomControl.RangeYzoomOutPossible
    Get
      If Me.RangeYzoomEnabled = False OrElse Me.RangeYzoomed = False Then
        Return False
      End If

      Return True
    End Get
  End Property

  Public Overridable Sub SetZoomRange(ByVal newRangeXzoom As RangeF, ByVal newRangeYzoom As RangeF) Implements IZoomControl.SetZoomRange
    ' Both setters run before the test; the XY ZoomRangeChanged is added only if either changed.
    Dim vChangedX As Boolean = Me.SetRangeXzoom(newRangeXzoom)
    Dim vChangedY As Boolean = Me.SetRangeYzoom(newRangeYzoom)

    If vChangedX = False AndAlso vChangedY = False Then
      Exit Sub
    End If

    Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.XY))
  End Sub

  ''' <summary>
  ''' Switches to X-only zooming. It returns False without any change when that is already the
  ''' state, and True otherwise, even if only one flag changed.
  ''' </summary>
  Public Overridable Function SetZoomXenabled() As Boolean Implements IZoomControl.SetZoomXenabled
    If Me.ZoomXenabled = True Then
      Return False
    End If

    Me.SetRangeXzoomEnabled(True)
    Me.SetRangeYzoomEnabled(False)

    Return True
  End Function

  Public ReadOnly Property ZoomXenabled() As Boolean Implements IZoomControl.ZoomXenabled
    Get
      ' True only when X can zoom and Y cannot; both properties include the freeze, so a frozen
      ' control reports False.
      If Me.RangeYzoomEnabled = True Then
        Return False
      End If

      Return Me.RangeXzoomEnabled
    End Get
  End Property

  ''' <summary>
  ''' Mirror of SetZoomXenabled; Y is enabled before X is disabled, so the Y events come first.
  ''' </summary>
  Public Overridable Function SetZoomYenabled() As Boolean Implements IZoomControl.SetZoomYenabled
    If Me.ZoomYenabled = True Then
      Return False
    End If

    Me.SetRangeYzoomEnabled(True)
    Me.SetRangeXzoomEnabled(False)

    Return True
  End Function

  Public ReadOnly Property ZoomYenabled() As Boolean Implements IZoomControl.ZoomYenabled
    Get
      If Me.RangeXzoomEnabled = True Then
        Return False
      End If

      Return Me.RangeYzoomEnabled
    End Get
  End Property

  ''' <summary>
  ''' Moves the X zoom toward the lower end of the total by stepPercent of its width (0.25 by
  ''' default) without changing its width. It returns True whenever a step was computed, even if
  ''' SetRangeXzoom then reports no change.
  ''' </summary>
  Public Overridable Function SetRangeXzoomStepBackword( _
              Optional ByVal stepPercent As Single = 0.25F) As Boolean Implements IZoomControl.SetRangeXzoomStepBackword

    Me.SetZoomFreezed(False)

    Dim vNewRange As RangeF

    If Not Me.getRangeStep(
          Me.RangeX, _
          Me.RangeXzoom, _
          vNewRange, -1, stepPercent) Then
      Return False
    End If

    Me.SetRangeXzoom(vNewRange)

    Return True
  End Function

  ''' <summary>
  ''' Forward counterpart, moving toward the upper end; the last step ends flush with the total's
  ''' end.
  ''' </summary>
  Public Overridable Function SetRangeXzoomStepForward( _
              Optional ByVal stepPercent As Single = 0.25F) As Boolean Implements IZoomControl.SetRangeXzoomStepForward

    Me.SetZoomFreezed(False)

    Dim vNewRange As RangeF

    If Not Me.getRangeStep(
          Me.RangeX, _
          Me.RangeXzoom, _
          vNewRange, 1, stepPercent) Then
      Return False
    End If

    Me.SetRangeXzoom(vNewRange)

    Return True
  End Function

#End Region ' Zoom

#End Region ' RangeX

#Region " RangeY "

  ''' <summary>
  ''' Switches only the flag and reports whether it changed. Callers switch it off briefly to
  ''' read a channel's own RangeY and then back, so the zoom is left as it is and no event is
  ''' raised.
  ''' </summary>
  Public Overridable Function SetRangeYoverrided(ByVal value As Boolean) As Boolean Implements IZoomControl.SetRangeYoverrided
    If Me._RangeYoverrided = value Then
      Return False
    End If

    _RangeYoverrided = value

    Return True
  End Function

  ''' <summary>
  ''' Overrides the Y range with syncRange (True) or goes back to the stored total (False); the
  ''' placeholder keeps SetRangeY from stopping at its "unchanged" check.
  ''' </summary>
  Public Overridable Function SetRangeYoverrided(ByVal value As Boolean, ByVal syncRange As RangeF) As Boolean Implements IZoomControl.SetRangeYoverrided
    ' Nothing is done when the flag is unchanged and either no sync range is given or RangeY
    ' already equals it; a changed flag always proceeds.
    If Me._RangeYoverrided = value AndAlso syncRange = Nothing Then Return False
    If Me._RangeYoverrided = value AndAlso Me.RangeY = syncRange Then Return False
    Me._RangeYoverrided = value
    Dim vChanged As Boolean
    If value Then
      Me._RangeYsyncRange = New RangeF(-2147483648.0, -2147483648.0)
      vChanged = Me.SetRangeY(syncRange)
    Else
      ' The flag was just cleared, so RangeY now reads _RangeY_TOTAL; writing that value back
      ' resets the Y zoom to the stored total.
      Dim tmp As RangeF = Me.RangeY
      Me._RangeY_TOTAL = New RangeF(-2147483648.0, -2147483648.0)
      vChanged = Me.SetRangeY(tmp)
    End If
    ' The flag stays switched even when SetRangeY reports no change; only the event is skipped.
    If Not vChanged Then Return False
    Me.OnRangeYoverridedChanged(New AxisEventArgs(Me, Enums.Axis.Y))
    Return vChanged
  End Function

  ''' <summary>
  ''' While overridden, only the stored total is replaced, without touching the zoom or raising
  ''' events, so it takes effect once the override is switched off; otherwise this is a normal
  ''' SetRangeY. Returns whether the value differed.
  ''' </summary>
  Public Overridable Function SetRangeYbase(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeYbase
    Dim vChanging As Boolean

    If RangeYoverrided = True Then
      vChanging = Me._RangeY_TOTAL <> value
      Me._RangeY_TOTAL = value
    Else
      vChanging = Me.SetRangeY(value)
    End If

    Return vChanging
  End Function
  ''' <summary>
  ''' Writes the sync range while overridden and the stored total otherwise; an equal value returns
  ''' False before anything else happens.
  ''' </summary>
  Public Overrides Function SetRangeY(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeY
    If _RangeYoverrided = True Then
      If Me._RangeYsyncRange = value Then
        Return False
      End If
      Me._RangeYsyncRange = value

    Else
      If Me._RangeY_TOTAL = value Then
        Return False
      End If

      Me._RangeY_TOTAL = value

    End If

    ' RangeY now returns the value just stored, so this compares it with the zoom and resets the
    ' zoom only when they differ.
    If Me.RangeY <> Me.RangeYzoom Then
      Me.SetRangeYzoom(value)
    End If

    ' RangeTotalChanged is raised even when only the sync range changed.
    Me.OnRangeTotalChanged(New AxisEventArgs(Me, Axis.Y))

    Return True
  End Function

  Public Event _RangeYoverridedChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._RangeYoverridedChanged
  ''' <summary>
  ''' Raised only by the two-argument SetRangeYoverrided when SetRangeY reported a change; the
  ''' one-argument overload raises nothing.
  ''' </summary>
  Protected Friend Overridable Sub OnRangeYoverridedChanged(ByVal e As AxisEventArgs)
    RaiseEvent _RangeYoverridedChanged(Me, e)
  End Sub

  ''' <summary>
  ''' While overridden, the sync range replaces the stored total everywhere RangeY is used,
  ''' including zoom limits, stepping and RangeYzoomed.
  ''' </summary>
  Public Overrides ReadOnly Property RangeY() As RangeF
    Get
      If _RangeYoverrided = True Then
        Return Me._RangeYsyncRange
      End If

      Return Me._RangeY_TOTAL
    End Get
  End Property

  ''' <summary>
  ''' Always returns the stored total, regardless of the override.
  ''' </summary>
  Public ReadOnly Property RangeYbase() As RangeF Implements IZoomControl.RangeYbase
    Get
      Return _RangeY_TOTAL
    End Get
  End Property

  Public ReadOnly Property RangeYoverrided() As Boolean Implements IZoomControl.RangeYoverrided
    Get
      Return Me._RangeYoverrided
    End Get
  End Property

#Region " ShowTotalClip / Zoom (set) "

  ''' <summary>
  ''' Y counterpart of SetRangeXzoomMinDif: it re-applies the current Y zoom with the force flag set
  ''' and clears the flag in the Finally.
  ''' </summary>
  Public Overridable Sub SetRangeYzoomMinDif( _
                  ByVal value As Integer) Implements IZoomControl.SetRangeYzoomMinDif

    If Me._RangeYzoomMinDif = value Then
      Exit Sub
    End If

    Me._RangeYzoomMinDif = value

    'update
    ForceNextSetXXX()
    Try
      Me.SetRangeYzoom(Me.RangeYzoom)
    Finally
      DeForceNextSetXXX()
    End Try
  End Sub

#End Region ' ShowTotalClip / Zoom (set)

#Region " (Zoom / Offset)-Props "

  ''' <summary>
  ''' Goes through SetRangeY, so while the override is on it replaces the sync range rather than the
  ''' stored total.
  ''' </summary>
  Public Overridable Sub SetRangeYtimeSpan(ByVal value As TimeSpan) Implements IZoomControl.SetRangeYtimeSpan
    Dim rg As New RangeF(0, value.TotalMilliseconds)
    Me.SetRangeY(rg)
  End Sub

  ''' <summary>
  ''' Uses the same millisecond conversion through CInt as SetRangeXtimeSpan(Double).
  ''' </summary>
  Public Overridable Sub SetRangeYtimeSpan(ByVal value As Double) Implements INTERFACEs.IZoomControl.SetRangeYtimeSpan
    Dim tspan As New TimeSpan(0, 0, 0, 0, CInt(value))
    Me.SetRangeYtimeSpan(tspan)
  End Sub

  ''' <summary>
  ''' The base control's RangeY holds the Y zoom range.
  ''' </summary>
  Public Overridable ReadOnly Property RangeYzoom() As RangeF Implements IZoomControl.RangeYzoom
    Get
      Return MyBase.RangeY
    End Get
  End Property

  Public Overridable ReadOnly Property RangeYzoomMinDif() As Integer Implements IZoomControl.RangeYzoomMinDif
    Get
      Return Me._RangeYzoomMinDif
    End Get
  End Property

  Public ReadOnly Property RangeYtimeSpan() As TimeSpan Implements IZoomControl.RangeYtimeSpan
    Get
      ' Uses RangeY, so while overridden it measures the sync range.
      Return New TimeSpan(0, 0, 0, 0, CInt(Math.Abs(Me.RangeY.Diff)))
    End Get
  End Property

  Public Overridable ReadOnly Property RangeYzoomed() As Boolean Implements IZoomControl.RangeYzoomed
    Get
      ' Compares with RangeY, so while overridden the sync range counts as the total.
      Return Me.RangeY <> Me.RangeYzoom
    End Get
  End Property

  Public Overridable ReadOnly Property RangeYzoomEnabled() As Boolean Implements IZoomControl.RangeYzoomEnabled
    Get
      ' Returns False while frozen, even if the stored flag is True.
      If Me._RangeYzoomEnabled = False OrElse Me.RangeYzoomFreezed = True Then
        Return False
      End If

      Return True
    End Get
  End Property

#Region " ShowTotalClip / Zoom (extra) "

  Public Overridable Function SetRangeYzoomIn( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetRangeYzoomIn

    Me.SetZoomFreezed(False)

    ' As for X, after unfreezing this test reduces to the stored Y enable flag.
    If Me.RangeYzoomEnabled = False AndAlso Me.RangeYzoomFreezed = False Then
      Return False
    End If

    Dim vNewRange As RangeF

    If Not Me.getRangeZoom(
          Me.RangeY, _
          Me.RangeYzoom, _
          Me.RangeYzoomMinDif,
          vNewRange, -1, zoomPercent) Then
      Return False
    End If

    Return Me.SetRangeYzoom(vNewRange)
  End Function

  Public Overridable Function SetRangeYzoomOut( _
                            Optional ByVal zoomPercent As Single = 0.1F) As Boolean Implements IZoomControl.SetRangeYzoomOut

    Me.SetZoomFreezed(False)

    ' Same reduction to the stored Y enable flag; direction 1 in the call below widens the range,
    ' clipped to RangeY.
    If Me.RangeYzoomEnabled = False AndAlso Me.RangeYzoomFreezed = False Then
      Return False
    End If

    Dim vNewRange As RangeF

    If Not Me.getRangeZoom(
          Me.RangeY, _
          Me.RangeYzoom, _
          Me.RangeYzoomMinDif,
          vNewRange, 1, zoomPercent) Then
      Return False
    End If

    Return Me.SetRangeYzoom(vNewRange)

  End Function

  ''' <summary>
  ''' Direction -1 moves the zoom toward the lower end of the total in ascending terms, which is
  ''' what RangeYzoomStepUpPossible tests.
  ''' </summary>
  Public Overridable Function SetRangeYzoomStepUp( _
              Optional ByVal stepPercent As Single = 0.25F) As Boolean Implements IZoomControl.SetRangeYzoomStepUp

    Me.SetZoomFreezed(False)

    Dim vNewRange As RangeF

    If Not Me.getRangeStep(
          Me.RangeY, _
          Me.RangeYzoom, _
          vNewRange, -1, stepPercent) Then
      Return False
    End If

    Me.SetRangeYzoom(vNewRange)

    Return True
  End Function

  ''' <summary>
  ''' Direction 1 moves the zoom toward the upper end, which is what RangeYzoomStepDownPossible
  ''' tests.
  ''' </summary>
  Public Overridable Function SetRangeYzoomStepDown( _
                  Optional ByVal stepPercent As Single = 0.25F) As Boolean Implements IZoomControl.SetRangeYzoomStepDown

    Me.SetZoomFreezed(False)

    Dim vNewRange As RangeF

    If Not Me.getRangeStep(
          Me.RangeY, _
          Me.RangeYzoom, _
          vNewRange, 1, stepPercent) Then
      Return False
    End If

    Me.SetRangeYzoom(vNewRange)

    Return True
  End Function

#End Region ' ShowTotalClip / Zoom (extra)

#End Region '(Zoom / Offset)-Props


  Public Overridable Function SetRangeYtotalClip() As Boolean Implements IZoomControl.SetRangeYtotalClip
    ' Zooms Y to RangeY, which means the sync range while overridden.
    Return Me.SetRangeYzoom(Me.RangeY)
  End Function

#Region " Zoom "

  ''' <summary>
  ''' Y counterpart of SetRangeXzoom, with the same order of checks, events and return value. It
  ''' refuses any change when the Y total has zero width, and it applies the minimum-width rule
  ''' without the X version's zero-total exception.
  ''' </summary>
  Public Overridable Function SetRangeYzoom(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeYzoom


    If value = Me.RangeYzoom AndAlso Me._forceNextSetXXX = False Then
      Return False
    End If

    ' Bij divide by zero
    If value.Min = Helper.Constants.OutOfRange OrElse _
          value.Max = Helper.Constants.OutOfRange Then
      ' Exit Function leaves the Boolean result at False, so callers see no change.
      Exit Function
    End If

    Dim rgTot As RangeF = Me.RangeY
    If rgTot.Diff < 0 Then
      rgTot.Reverse()
    End If
    ' A zero-width total leaves the zoom untouched and returns False.
    If rgTot.Diff = 0 Then
      Exit Function
    End If

    Dim vRangeRevd As Boolean = False
    If value.Diff() < 0 Then
      value.Reverse()
      vRangeRevd = True
    End If

    ' Same widening as for X; for example, 3..4 with a minimum of 5 grows by 4 each way to -1..8.
    If value.Diff = 0 Then
      If Me.RangeYzoomMinDif > 0 Then
        value.Spread(Me.RangeYzoomMinDif)
      Else
        value.Spread(1)
      End If
    ElseIf value.Diff < Me.RangeYzoomMinDif Then
      value.Max += Me._RangeYzoomMinDif - value.Diff
      value.Min -= Me._RangeYzoomMinDif - value.Diff
    End If

    If Me._forceNextSetXXX = True Then
      Me.DeForceNextSetXXX()
      'continue
    ElseIf MyBase.RangeY = value AndAlso _
              vRangeRevd = False Then
      Return False
    End If


    Dim vRangeOldDiff As Double
    Dim vRangeNewDiff As Double

    ' Orients the result like RangeY, which may be the sync range.
    Dim d = Me.RangeY.Diff
    If d < 0 Then
      If value.Diff > 0 Then
        value.Reverse()
      End If
    ElseIf d > 0 Then
      If value.Diff < 0 Then
        value.Reverse()
      End If
    End If
    vRangeNewDiff = Math.Abs(value.Diff)
    vRangeOldDiff = Math.Abs(Me.RangeYzoom.Diff)

    Dim vZoomIn As Boolean = vRangeNewDiff < vRangeOldDiff
    Dim vZoomOut As Boolean = vRangeNewDiff > vRangeOldDiff
    Dim vZoomMoved As Boolean = vRangeNewDiff = vRangeOldDiff

    MyBase.SetRangeY(value)

    Dim e As New AxisEventArgs(Me, Axis.Y)
    If vZoomIn = True Then
      Me.OnZoomIn(e)
    End If
    If vZoomOut = True Then
      Me.OnZoomOut(e)
    End If
    If vZoomMoved = True Then
      Me.OnZoomMoved(e)
    End If
    Me.OnZoomRangeChanged(e)

    Return True
  End Function

#End Region ' Zoom

#End Region ' RangeY

#Region " XYZoom / XYOffset; RangeXZoom "

#Region " Zoom (extra) "


#End Region ' Zoom (extra)


#Region " Zoom/Offset (extra) "

  ''' <summary>Calculates new range while zooming in/out.</summary>
  ''' <remarks><paramref name="direction"/>
  ''' - direction>0=BroadenZoomRange
  ''' - direction&lt;0=NarrowZoomRange</remarks>
  Private Function getRangeZoom( _
                  ByVal rangeTot As RangeF, _
                  ByVal rangeZoom As RangeF, _
                  ByVal rangeZoomMinDif As Integer, _
                  ByRef outRange As RangeF, _
                  ByVal direction As Integer, _
                  ByVal zoomPercent As Single _
                  ) As Boolean

    ' Works on ascending copies when the total is descending and reverses the result back at the
    ' end, so callers get a range oriented like their total.
    Dim vTotLeftOfAxisCenter As Boolean
    vTotLeftOfAxisCenter = rangeTot.Diff < 0
    If vTotLeftOfAxisCenter = True Then
      rangeTot = rangeTot.Reverse
      rangeZoom = rangeZoom.Reverse
    End If

    ' A zero-width total or zoom, or a zoom not inside the total, gives no result.
    If rangeTot.Diff = 0 Then
      Return False
    End If
    If rangeZoom.Diff = 0 Then
      Return False
    End If

    If Not rangeTot.Contains(rangeZoom) Then
      Return False
    End If

    ' zoomPercent is a fraction of the zoom width applied to each end: zoom 200..600 at 0.1 gives
    ' 40, so direction -1 yields 240..560 and direction 1 yields 160..640 before clipping. CInt
    ' rounds halves to even, so a width of 5 at 0.1 gives 0; widening is raised to at least 1,
    ' while narrowing can stay at 0 and leave the range unchanged.
    Dim vSpread As Integer = CInt(direction * zoomPercent * rangeZoom.Diff())
    If direction > 0 AndAlso vSpread < 1 Then
      vSpread = 1
    End If
    vSpread = vSpread

    outRange = rangeZoom

    ' Expand
    outRange.Min -= vSpread
    outRange.Max += vSpread

    'Limit
    outRange = outRange.Intersect(rangeTot)
    ' Results narrower than the minimum are rejected. For example, a width of 110 with a minimum
    ' of 100 at 0.1 narrows to 88 and returns False, leaving the zoom as it is.
    If outRange.Diff < rangeZoomMinDif Then
      Return False
    End If

    If vTotLeftOfAxisCenter = True Then
      outRange = outRange.Reverse
    End If

    Return True

  End Function


  ''' <summary>
  ''' Shifts the zoom by stepPercent of its width toward the total's upper end (direction 1) or
  ''' lower end (direction -1), keeping its width. It returns False when the zoom equals the total
  ''' or already touches the end in that direction.
  ''' </summary>
  Private Function getRangeStep( _
                      ByVal rangeTot As RangeF, _
                      ByVal rangeZoom As RangeF, _
                      ByRef rangeStep As RangeF, _
                      ByVal direction As Integer, _
                      ByVal stepPercent As Single) As Boolean

    ' A zoom equal to the total has no room to move.
    If rangeTot = rangeZoom Then
      Return False
    End If

    Dim vTotLeftOfAxisCenter As Boolean
    vTotLeftOfAxisCenter = rangeTot.Diff < 0
    If vTotLeftOfAxisCenter = True Then
      rangeTot = rangeTot.Reverse
      rangeZoom = rangeZoom.Reverse
    End If

    If rangeTot.Diff = 0 Then
      Return False
    End If
    If rangeZoom.Diff = 0 Then
      Return False
    End If

    If Not rangeTot.Contains(rangeZoom) Then
      Return False
    End If


    ' First attempt: a full step. For example, total 0..1000 and zoom 850..980 (width 130) at 0.25
    ' give CInt(32.5) = 32, since halves round to even. The shifted range 882..1012 is clipped to
    ' 882..1000, width 118, so the retry below is used.
    Dim vSpreadHalf As Integer = CInt(direction * stepPercent * rangeZoom.Diff())
D:
    vSpreadHalf = vSpreadHalf
    rangeStep = rangeZoom
    rangeStep = rangeStep.Shift(vSpreadHalf)
    rangeStep = rangeStep.Intersect(rangeTot)

    ' A step that kept the full width fits inside the total and is accepted.
    If rangeStep.Diff = rangeZoom.Diff() Then
      If vTotLeftOfAxisCenter = True Then
        rangeStep = rangeStep.Reverse
      End If

      Return True
    End If

    ' On overshoot, the step is recomputed as the room left to the total's end in that direction
    ' (1000 - 980 = 20 in the example, giving 870..1000) and tried once more with direction 0.
    ' Since 0 matches no case, a second clipped result returns False, and no room left returns
    ' False at once.
    Select Case direction
      Case 1
        vSpreadHalf = CInt(rangeTot.Max - rangeZoom.Max)
        If vSpreadHalf = 0 Then
          Return False
        End If
        direction = 0
        GoTo D

      Case -1
        vSpreadHalf = CInt(rangeTot.Min - rangeZoom.Min)
        If vSpreadHalf = 0 Then
          Return False
        End If
        direction = 0
        GoTo D

    End Select

    Return False

  End Function

  ''' <summary>
  ''' Backward is possible only while X is zoomed and the zoom's Min lies above the total's Min; it
  ''' compares the Min values directly, without the Math.Min used by the Y versions.
  ''' </summary>
  Public Overridable ReadOnly Property RangeXzoomStepBackwordPossible() As Boolean Implements IZoomControl.RangeXzoomStepBackwordPossible
    Get
      If Me.RangeXzoomed = False Then
        Return False
      End If

      Dim rgZoom As RangeF = Me.RangeXzoom
      Return rgZoom.Min > Me.RangeX.Min
    End Get
  End Property

  ''' <summary>
  ''' Forward is possible only while X is zoomed and the zoom's Max lies below the total's Max.
  ''' </summary>
  Public Overridable ReadOnly Property RangeXzoomStepForwardPossible() As Boolean Implements IZoomControl.RangeXzoomStepForwardPossible
    Get
      If Me.RangeXzoomed = False Then
        Return False
      End If

      Dim rgZoom As RangeF = Me.RangeXzoom
      Return rgZoom.Max < Me.RangeX.Max
    End Get
  End Property

  ''' <summary>
  ''' Uses Math.Min on both ranges, so the test also holds for descending ranges; "Up" means room at
  ''' the lower end, matching getRangeStep with direction -1.
  ''' </summary>
  Public Overridable ReadOnly Property RangeYzoomStepUpPossible() As Boolean Implements IZoomControl.RangeYzoomStepUpPossible
    Get
      If Me.RangeYzoomed = False Then
        Return False
      End If

      Dim rgZoom As RangeF = Me.RangeYzoom
      Dim rgTot As RangeF = Me.RangeY
      Return Math.Min(rgZoom.Min, rgZoom.Max) > Math.Min(rgTot.Min, rgTot.Max)
    End Get
  End Property

  ''' <summary>
  ''' "Down" checks for room at the upper end, using Math.Max so that either orientation works.
  ''' </summary>
  Public Overridable ReadOnly Property RangeYzoomStepDownPossible() As Boolean Implements IZoomControl.RangeYzoomStepDownPossible
    Get
      If Me.RangeYzoomed = False Then
        Return False
      End If

      Dim rgZoom As RangeF = Me.RangeYzoom
      Dim rgTot As RangeF = Me.RangeY
      Return Math.Max(rgZoom.Min, rgZoom.Max) < Math.Max(rgTot.Min, rgTot.Max)
    End Get
  End Property

#End Region ' Zoom/Offset (extra)


#End Region ' XYZoom / XYOffset; RangeXZoom


End Class
