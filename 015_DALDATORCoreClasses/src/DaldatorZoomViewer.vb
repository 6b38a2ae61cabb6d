' A viewer control that mirrors the full X and Y ranges of an attached zoom control and lets the
' user drag that control's zoomed window with the left mouse button. SetZoomControl stores the
' control, copies its full ranges, repaints, and registers the viewer back with the control. Mouse
' down snapshots the zoom ranges and start point, mouse move shifts those snapshots and pushes
' them to the control, and mouse up clears the drag state. Paints of the attached control resync
' the ranges, except while the viewer itself is refreshing that control.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports System.Drawing
Imports System.Windows.Forms

<ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\Viewer16x16.png")>
Public Class DaldatorZoomViewer
	Inherits DaldatorCarSystemControl
	Implements IZoomViewer


	''' <summary>
	''' With no control passed, SetZoomControl sees the same null control and False flag the fields
	''' already hold, so it returns at once without refreshing.
	''' </summary>
	Sub New()
		MyBase.New()
		CreateInstance()
	End Sub
	Sub New(ByVal vZoomControl As DALDATOR.Core.INTERFACEs.IZoomControl, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = True)
		MyBase.New()
		CreateInstance(vZoomControl, vLimitedIfMousePositionOutOfRange)
	End Sub
	Private Sub CreateInstance(Optional ByVal value As IZoomControl = Nothing, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = False)
		SetZoomControl(value, vLimitedIfMousePositionOutOfRange)

	End Sub

	''' <summary>
	''' The guard makes a repeated Dispose a no-op. Clearing the WithEvents fields detaches their
	''' event handlers.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If IsDisposed Then
			Return
		End If
		_zoomControl = Nothing
		_HelpControl = Nothing

		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents _zoomControl As DALDATOR.Core.INTERFACEs.IZoomControl

	''' <summary>
	''' This holds the same object as _zoomControl, typed as Control so its Paint event can be
	''' handled.
	''' </summary>
	Friend WithEvents _HelpControl As System.Windows.Forms.Control ' Control With DaldatorZoomScrollBarX
	''' <summary>
	''' These zoom ranges are captured at mouse down and are the base every drag offset is applied
	''' to.
	''' </summary>
	Friend _RangeXzoom As RangeF
	Friend _RangeYzoom As RangeF


	Friend _StartPoint As OsiPointF
	Friend _ZoomMove As Boolean
	''' <summary>
	''' This is True only while the viewer refreshes the zoom control, so the Paint handler skips
	''' its resync.
	''' </summary>
	Friend _InnerRefreshCall As Boolean

	Friend _LimitedIfMousePositionOutOfRange As Boolean

	Public Sub SetZoomControl(ByVal value As DALDATOR.Core.INTERFACEs.IZoomControl, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = True) Implements INTERFACEs.IZoomViewer.SetZoomControl
		' An unchanged control and flag skip the resync, the refresh and the re-registration.
		If _zoomControl Is value AndAlso vLimitedIfMousePositionOutOfRange = _LimitedIfMousePositionOutOfRange Then
			Return
		End If
		_zoomControl = value
		' The value must be a Control or Nothing, or this cast throws.
		_HelpControl = CType(CObj(value), System.Windows.Forms.Control)
		_LimitedIfMousePositionOutOfRange = vLimitedIfMousePositionOutOfRange

		SetStateRangeXy()
		Me.Refresh()
		If value Is Nothing Then
			Return
		End If
		value.SetZoomViewer(Me, True)
	End Sub

	''' <summary>
	''' Returns True only when a control is attached and at least one of its full ranges differed
	''' and was copied.
	''' </summary>
	Public Function SetStateRangeXy() As Boolean
		If _zoomControl Is Nothing Then Return False
		Dim test = RangeX <> _zoomControl.RangeX OrElse RangeY <> _zoomControl.RangeY
		If Not test Then Return False
		Me.SetRangeX(_zoomControl.RangeX)
		Me.SetRangeY(_zoomControl.RangeY)
		Return test
	End Function


	Public Function DrawView() As Rectangle
		' The default brush is green at alpha 100 and is disposed once drawing returns.
		Using br = New SolidBrush(Color.FromArgb(100, Color.Green))
			Return DrawView(br)
		End Using
	End Function
	Public Function FillView() As Rectangle
		Using br = New SolidBrush(Color.FromArgb(100, Color.Green))
			Return FillView(br)
		End Using
	End Function
	''' <summary>
	''' Unlike DrawView, this throws when no control is attached instead of using the viewer's own
	''' ranges.
	''' </summary>
	Public Function FillView(ByVal brush As Brush) As Rectangle
		If _zoomControl Is Nothing Then
			Throw New ExNullParamException(GetType(DaldatorZoomControl).Name)
		End If
		Return DrawZone(_zoomControl.RangeXzoom, _zoomControl.RangeYzoom, brush)
	End Function
	Public Function DrawView(ByVal brush As Brush) As Rectangle
		Dim _RangeX, _RangeY As RangeF
		If _zoomControl Is Nothing Then
			_RangeX = Me.RangeX
			_RangeY = Me.RangeY
		Else
			_RangeX = _zoomControl.RangeXzoom
			_RangeY = _zoomControl.RangeYzoom
		End If
		Return Me.FillRectangle(_RangeX, _RangeY, brush)
	End Function

	''' <summary>
	''' Each paint of the attached control resyncs the ranges and repaints the viewer.
	''' </summary>
	Private Sub DaldatorZoomScrollBarX_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _HelpControl.Paint
		If _InnerRefreshCall Then Return
		SetStateRangeXy()
		Me.Refresh()
	End Sub
	Private Sub DaldatorCarSystemControl1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

	End Sub
#Region "zoommoving"

	Private Sub DaldatorCarSystemControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
		If _zoomControl Is Nothing Then Return
		If Not _zoomControl.Zoomed Then Return
		' This tests the static Control.MouseButtons, so a drag starts only when the left button
		' alone is down; the right button does nothing.
		Select Case MouseButtons
			Case MouseButtons.Left
				_ZoomMove = True
				_RangeXzoom = _zoomControl.RangeXzoom
				_RangeYzoom = _zoomControl.RangeYzoom

				_StartPoint = GetMousePoint(True, False)
			Case MouseButtons.Right

		End Select
	End Sub

	Private Sub DaldatorCarSystemControl1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
		If _zoomControl Is Nothing Then Return

		' The cursor resets before the zoom checks, so it resets even when no drag was running.
		Me.Cursor = Cursors.Default

		If Not _zoomControl.Zoomed Then Return
		If Not _ZoomMove Then Return

		_ZoomMove = False

		_RangeXzoom = Nothing
		_RangeYzoom = Nothing
		_StartPoint = Nothing
		' This clears the movement drawing flag set during the drag, and refreshes the control
		' only when that call returns True.
		If TypeOf ZoomControl Is IOsiControl AndAlso CType(ZoomControl, IOsiControl).SetDrawPoints_MouseMovement(False) Then
			CType(ZoomControl, ICarSystemControl).Refresh()
		End If

	End Sub
	Public ReadOnly Property ZoomControl As IZoomControl Implements INTERFACEs.IZoomViewer.ZoomControl

		Get
			Return _zoomControl
		End Get


	End Property
	Private Sub DaldatorCarSystemControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
		If _zoomControl Is Nothing Then Return
		If Not _zoomControl.Zoomed Then Return

		Dim mp = GetMousePoint(True, False)
		'idee der maus wechsel in die bewegung 
		If _zoomControl.Zoomed AndAlso _zoomControl.Contains(mp) AndAlso Not _ZoomMove Then
			Me.Cursor = Cursors.Hand
			Return
		ElseIf _ZoomMove Then
			Me.Cursor = Cursors.Hand
		ElseIf Not _ZoomMove Then
			Me.Cursor = Cursors.Default
			Return
		End If


		Dim difX As Integer = mp.X - _StartPoint.X
		Dim difY As Integer = mp.Y - _StartPoint.Y
		Dim testX, testY As Boolean
		' The offset is always applied to the ranges captured at mouse down, so each move sets the
		' total shift from the start point, not an increment. Example: start X 10, mouse X 15
		' gives difX 5.
		Dim _RangeX = New RangeF(_RangeXzoom.Min, _RangeXzoom.Max)
		Dim moveX = _RangeX.Add(difX)

		Dim _RangeY = New RangeF(_RangeYzoom.Min, _RangeYzoom.Max)
		Dim moveY = _RangeY.Add(difY)

		If TypeOf ZoomControl Is IOsiControl Then
			CType(ZoomControl, IOsiControl).DrawPoints_MouseMovement = True
		End If
		' When limited, each axis is checked on its own, so at an edge the blocked axis keeps its
		' last zoom while the other still moves. When not limited, both test flags stay False and
		' both shifts apply.
		If _LimitedIfMousePositionOutOfRange Then
			testX = Not _zoomControl.RangeX.Contains(moveX)
		End If
		If _LimitedIfMousePositionOutOfRange Then
			testY = Not _zoomControl.RangeY.Contains(moveY)
		End If


		If Not testX Then _zoomControl.SetRangeXzoom(moveX)
		If Not testY Then _zoomControl.SetRangeYzoom(moveY)
		Me.Refresh()
		' The flag is set around the refresh so the Paint handler triggered by it does not resync
		' and refresh again.
		_InnerRefreshCall = True
		CType(_zoomControl, ICarSystemControl).Refresh()
		_InnerRefreshCall = False

	End Sub
#End Region

#Region "Non moving part"

#End Region

#Region "Correction Non moving part"

#End Region


End Class
