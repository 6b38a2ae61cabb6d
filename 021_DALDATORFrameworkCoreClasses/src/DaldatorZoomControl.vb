' Keeps two ranges per axis for a chart control: a total range held in private fields and a zoom
' range stored in the base control's RangeX/RangeY, which this class reads back as
' RangeXzoom/RangeYzoom. Setting a total resets the zoom to it. The zoom setters normalise
' orientation, enforce a minimum width, classify each change as in, out or move, and raise the
' matching events. Zoom-in/out and step methods compute new zoom ranges from the current ones. A
' left-mouse drag draws a zoom net whose corners become the zoom on release. A freeze flag, set
' when the draw area gets an active tool, turns zooming off until a zoom action clears it.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace DALDATOR.Framework.Core.Classes

    ''' <summary>
    ''' Chart control that adds total/zoom range handling and mouse zooming on top of
    ''' DaldatorCarSystemControl and implements IZoomControl; the attribute only supplies its
    ''' designer toolbox icon.
    ''' </summary>
    <Global.System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\Zoom16x16.png")> _
    Public Class DaldatorZoomControl
        Inherits DaldatorCarSystemControl
        Implements IZoomControl

#Region "RANGE TOTAL"
        ''' <summary>
        ''' Total X range as last passed to SetRangeX; RangeX returns it plus RangeXspread, while
        ''' the visible zoom lives in MyBase.RangeX.
        ''' </summary>
        Private _RangeX_TOTAL As RangeF

        ''' <summary>
        ''' Raised per axis from SetRangeX and SetRangeY, and once more with Axis.XY from
        ''' SetRangeTotal when either axis changed.
        ''' </summary>
        Public Event _RangeTotalChanged(ByVal sender As Object, ByVal e As Core.EventArgs.AxisEventArgs) Implements INTERFACEs.IZoomControl._RangeTotalChanged

        Protected Friend Overridable Sub OnRangeTotalChanged(ByVal e As AxisEventArgs) 'Friend -> don´t mix up with ScorePlot Event!!
            RaiseEvent _RangeTotalChanged(Me, e)
        End Sub

#End Region

#Region "ZOOM ENABLEd"
        ''' <summary>
        ''' Raised per axis by SetRangeXzoomEnabled/SetRangeYzoomEnabled and then with Axis.XY by
        ''' SetZoomEnabled, so one SetZoomEnabled call that flips both axes fires it three times.
        ''' </summary>
        Event _ZoomEnabledChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements INTERFACEs.IZoomControl._ZoomEnabledChanged

        Protected Overridable Sub OnZoomEnabledChanged(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomEnabledChanged(Me, e)
        End Sub

#End Region

#Region "ZoomFreezed"
        ''' <summary>
        ''' Raised with Axis.X or Axis.Y when one axis flag flips, and again with Axis.XY from
        ''' SetZoomFreezed if either flipped.
        ''' </summary>
        Event _ZoomFreezedChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Implements INTERFACEs.IZoomControl._ZoomFreezedChanged

        Protected Overridable Sub OnZoomFreezedChanged(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomFreezedChanged(Me, e)
        End Sub


#End Region

#Region "_ZoomIn"
        ''' <summary>
        ''' Raised with the changed axis by the zoom setters whenever the new zoom is narrower than
        ''' the old one, and with Axis.XY by SetZoomIn when either axis zoomed.
        ''' </summary>
        Event _ZoomIn(ByVal sender As Object, ByVal e As AxisEventArgs) Implements INTERFACEs.IZoomControl._ZoomIn

        Protected Overridable Sub OnZoomIn(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomIn(Me, e)
        End Sub

#End Region

        ''' <summary>
        ''' Raised by the zoom setters when the new zoom has the same absolute width as the old one,
        ''' e.g. after a step.
        ''' </summary>
        Event _ZoomMoved(ByVal sender As Object, ByVal e As AxisEventArgs) Implements IZoomControl._ZoomMoved

        Protected Overridable Sub OnZoomMoved(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomMoved(Me, e)
        End Sub

#Region "ZoomOut"
        ''' <summary>
        ''' Raised with the changed axis when the new zoom is wider than the old one, and with
        ''' Axis.XY by SetZoomOut when either axis zoomed.
        ''' </summary>
        Event _ZoomOut(ByVal sender As Object, ByVal e As AxisEventArgs) Implements INTERFACEs.IZoomControl._ZoomOut

        Protected Overridable Sub OnZoomOut(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomOut(Me, e)
        End Sub

#End Region

#Region "_RangeZoomChanged"
        ''' <summary>
        ''' Raised after every applied zoom change, when an axis's zoom-enabled flag flips, and with
        ''' Axis.XY from SetZoomRange and ShowTotalClip.
        ''' </summary>
        Event _ZoomRangeChanged(ByVal sender As Object, ByVal e As Core.EventArgs.AxisEventArgs) Implements INTERFACEs.IZoomControl._ZoomRangeChanged

        Protected Overridable Sub OnZoomRangeChanged(ByVal e As AxisEventArgs)
            RaiseEvent _ZoomRangeChanged(Me, e)
        End Sub

#End Region

#Region "DrawArea : IDrawAreaBase"
        ''' <summary>
        ''' Held WithEvents only so that _ActiveToolChanged can be handled below; SetDrawArea keeps
        ''' it in step with the base's draw area.
        ''' </summary>
        Private WithEvents _DrawArea As IDrawAreaBase

        ''' <summary>
        ''' The base is updated first, then the field; assigning a WithEvents field moves the
        ''' handler from the old area to the new one.
        ''' </summary>
        Public Overrides Sub SetDrawArea(ByVal value As IDrawAreaBase)
            MyBase.SetDrawArea(value)
            Me._DrawArea = value
        End Sub

        Private Sub _DrawArea__ActiveToolChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DrawArea._ActiveToolChanged
            If Me.DrawArea Is Nothing Then Exit Sub
            ' Any tool above None freezes zoom on both axes, and None unfreezes. While frozen,
            ' RangeXzoomEnabled and RangeYzoomEnabled read False, which blocks mouse zooming and
            ' gives the default cursor on the next Refresh.
            Me.SetZoomFreezed(Me.DrawArea.ActiveTool > DaldatorMultipleRangeTools.None)
        End Sub

#End Region

#Region "ZOOM FREEZED"

        ''' <summary>
        ''' Per-axis freeze flags; the zoom-enabled properties AND their stored flags with the
        ''' negation of these.
        ''' </summary>
        Private _RangeXzoomFreezed As Boolean
        Private _RangeYzoomFreezed As Boolean
        ''' <summary>
        ''' Both axis setters always run, each raising its own axis event on change; the XY event
        ''' follows only if at least one flipped. Most zoom actions call this with False first, so
        ''' any explicit zoom lifts a tool-driven freeze.
        ''' </summary>
        Public Overridable Sub SetZoomFreezed(ByVal value As Boolean)
            Dim vX As Boolean = Me.SetRangeXzoomFreezed(value) 'X
            Dim vY As Boolean = Me.SetRangeYzoomFreezed(value) 'Y
            If Not vX AndAlso Not vY Then Exit Sub


            'RaiseEvent Event
            Me.OnZoomFreezedChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))

        End Sub
        ''' <summary>
        ''' Returns True only when the flag actually changed; SetZoomFreezed uses that to decide on
        ''' the combined XY event.
        ''' </summary>
        Public Overridable Function SetRangeXzoomFreezed(ByVal value As Boolean) As Boolean

            If Me._RangeXzoomFreezed = value Then Return False

            Me._RangeXzoomFreezed = value

            Me.OnZoomFreezedChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.X))

            'return value:
            Return True

        End Function
        Public Overridable Function SetRangeYzoomFreezed(ByVal value As Boolean) As Boolean

            If Me._RangeYzoomFreezed = value Then Return False

            Me._RangeYzoomFreezed = value

            Me.OnZoomFreezedChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.Y))

            'return value:
            Return True

        End Function
        ''' <summary>
        ''' True if either axis is frozen.
        ''' </summary>
        Public ReadOnly Property ZoomFreezed() As Boolean
            Get
                Return Me.RangeXzoomFreezed OrElse Me.RangeYzoomFreezed
            End Get
        End Property
        Public ReadOnly Property RangeXzoomFreezed() As Boolean
            Get
                Return Me._RangeXzoomFreezed
            End Get
        End Property
        Public ReadOnly Property RangeYzoomFreezed() As Boolean
            Get
                Return Me._RangeYzoomFreezed
            End Get
        End Property
#End Region

#Region "_RangeYoverrided"
        ''' <summary>
        ''' When True, RangeY reports _RangeYsyncRange instead of the stored total and SetRangeY
        ''' writes there; the base total in _RangeY_TOTAL is then changed only through
        ''' SetRangeYbase.
        ''' </summary>
        Private _RangeYoverrided As Boolean

        ''' <summary>
        ''' Unlike the two-argument overload, no range is re-applied and no _RangeYoverridedChanged
        ''' event is raised, so RangeY switches its source without any zoom update.
        ''' </summary>
        Public Overridable Function SetRangeYoverrided(ByVal value As Boolean) As Boolean
            ' Only the flag is switched; the result tells whether it changed.
            If Me._RangeYoverrided = value Then Return False
            Me._RangeYoverrided = value 'Diese Property -beeinflusst-> RangeY-Property...
            Return True
        End Function

        ''' <summary>
        ''' Y range shown as the total while the override is on; RangeY returns it instead of
        ''' _RangeY_TOTAL.
        ''' </summary>
        Private _RangeYsyncRange As RangeF
        ''' <summary>
        ''' Switches the override and re-applies a Y range through SetRangeY, so the zoom and
        ''' RangeTotalChanged follow. It returns True and raises _RangeYoverridedChanged only if
        ''' SetRangeY reported a change.
        ''' </summary>
        Public Overridable Function SetRangeYoverrided(ByVal value As Boolean, ByVal syncRange As RangeF) As Boolean


            'check changes:
            If Me._RangeYoverrided = value AndAlso syncRange = Nothing Then Return False
            ' Together with the check above, an unchanged flag counts as no change when the range
            ' is a default (Nothing) range or already equals the current RangeY.
            If Me._RangeYoverrided = value AndAlso Me.RangeY = syncRange Then Return False


            'set:
            Me._RangeYoverrided = value

            Dim vChanged As Boolean = Nothing
            Select Case value
                Case True
                    ' The flag is already True here, so SetRangeY compares against and writes
                    ' _RangeYsyncRange. Resetting it to this fixed range first means syncRange is
                    ' stored unless it equals that exact range.
                    Me._RangeYsyncRange = New RangeF(-2147483648.0, -2147483648.0)
                    vChanged = Me.SetRangeY(syncRange)
                Case False
                    ' The flag is already False here, so RangeY reads the base total. Clearing
                    ' _RangeY_TOTAL and writing tmp back through SetRangeY re-runs zoom coherence
                    ' and RangeTotalChanged for the base range.
                    Dim tmp As RangeF = Me.RangeY
                    Me._RangeY_TOTAL = New RangeF(-2147483648.0, -2147483648.0)
                    vChanged = Me.SetRangeY(tmp)
            End Select

            'raise event:
            If Not vChanged Then Return False
            ' Raised only when the re-applied range changed, so a flag flip whose range stays
            ' equal is reported as False.
            Me.OnRangeYoverridedChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.Y))
            Return vChanged

        End Function

#Region "_RangeYoverridedChanged"

        ''' <summary>
        ''' Raised with Axis.Y by the two-argument SetRangeYoverrided when its re-applied range
        ''' changed.
        ''' </summary>
        Event _RangeYoverridedChanged(ByVal sender As Object, ByVal e As Core.EventArgs.AxisEventArgs) Implements INTERFACEs.IZoomControl._RangeYoverridedChanged

        Protected Friend Overridable Sub OnRangeYoverridedChanged(ByVal e As AxisEventArgs) 'Friend -> don´t mix up with ScorePlot Event!!!
            RaiseEvent _RangeYoverridedChanged(Me, e)
        End Sub

#End Region

#End Region

        ''' <summary>
        ''' While the override is on, the base total is only stored: no zoom update and no event,
        ''' because RangeY shows the sync range; the result says whether the value differed.
        ''' Otherwise this is plain SetRangeY.
        ''' </summary>
        Public Overridable Function SetRangeYbase(ByVal value As RangeF) As Boolean '(To be changed by DaldatorMultiplePoint/BarValue.FactorY)

            'check:
            If Me.RangeYoverrided Then

                'change yBASE:
                Dim yBaseChanged As Boolean = (Me._RangeY_TOTAL <> value)
                Me._RangeY_TOTAL = value
                Return yBaseChanged
            End If

            'call handled SetRangeY:
            Return Me.SetRangeY(value)

        End Function

        ''' <summary>
        ''' Writes to whichever field RangeY currently reads, so the equality check compares against
        ''' the visible total. A zoom that no longer equals the new total is reset to it; e.g. total
        ''' (0,100) zoomed to (20,60), then SetRangeY((0,50)) also sets the zoom to (0,50), and the
        ''' zoom events come from SetRangeYzoom.
        ''' </summary>
        Public Overrides Function SetRangeY(ByVal value As RangeF) As Boolean 'This Method is overridden, called and handled


            'check:
            If Me.RangeYoverrided Then
                If Me._RangeYsyncRange = value Then Return False
                Me._RangeYsyncRange = value

            Else
                If Me._RangeY_TOTAL = value Then Return False
                Me._RangeY_TOTAL = value

            End If

            'coherence Y-Zoom:
            If Not Me.RangeY = Me.RangeYzoom Then Me.SetRangeYzoom(value)


            'RaiseEvent's (increasing-decreasing-moved-rangeChanged):
            Me.OnRangeTotalChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.Y))
            ' increasing/decreasing/movedEvent-handling is done within setRangeYzoom...
            Return True

        End Function

#Region "RangeY/RangeYzoom"
        ''' <summary>
        ''' Base Y total; RangeY returns it unless the override is on, and RangeYbase always returns
        ''' it.
        ''' </summary>
        Private _RangeY_TOTAL As RangeF
        ''' <summary>
        ''' Overrides the base so that RangeY means the total; the zoom stays reachable as
        ''' MyBase.RangeY through RangeYzoom.
        ''' </summary>
        Public Overrides ReadOnly Property RangeY() As Core.Structures.RangeF 'Overrides!!
            Get
                Select Case Me._RangeYoverrided
                    Case True
                        Return Me._RangeYsyncRange
                    Case Else
                        Return Me._RangeY_TOTAL
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Always the stored base total, whatever the override says.
        ''' </summary>
        Public Overloads ReadOnly Property RangeYbase() As Core.Structures.RangeF
            Get
                Return Me._RangeY_TOTAL
            End Get
        End Property
        ''' <summary>
        ''' Read by SetRangeY and SetRangeYbase to choose between sync range and base total.
        ''' </summary>
        Public Overloads ReadOnly Property RangeYoverrided() As Boolean
            Get
                Return Me._RangeYoverrided
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Moves the X zoom toward the start of the total by stepPercent of its width, keeping the
        ''' width. It returns False when the zoom equals the total, is empty, lies outside the total
        ''' or already touches that end. The result of SetRangeXzoom is not passed on, so True only
        ''' means a step range was computed.
        ''' </summary>
        Public Overridable Function SetRangeXzoomStepBackword(Optional ByVal stepPercent As Single = 0.25) As Boolean

            ' x = x - stepPercent
            Me.SetZoomFreezed(False)

            'get stepZoom:
            Dim vRangeStep As RangeF = Nothing
            If Not Me.getRangeStep(Me.RangeX, Me.RangeXzoom, vRangeStep, -1, stepPercent) Then
                Return False
            End If

            'set stepZoom:
            Me.SetRangeXzoom(vRangeStep)
            Return True

        End Function
        ''' <summary>
        ''' Mirror of the backward step with direction +1; e.g. a zoom 40 wide steps by 0.25 × 40 =
        ''' 10 toward the end of the total.
        ''' </summary>
        Public Overridable Function SetRangeXzoomStepForward(Optional ByVal stepPercent As Single = 0.25) As Boolean

            ' x = x + stepPercent
            Me.SetZoomFreezed(False)

            'get stepZoom:
            Dim vRangeStep As RangeF = Nothing
            If Not Me.getRangeStep(Me.RangeX, Me.RangeXzoom, vRangeStep, 1, stepPercent) Then
                Return False
            End If

            'set stepZoom:
            Me.SetRangeXzoom(vRangeStep)
            Return True

        End Function
        ''' <summary>
        ''' Uses direction +1 like the forward X step, so it moves toward the larger end of the
        ''' total once the total is normalised to ascending.
        ''' </summary>
        Public Overridable Function SetRangeYzoomStepDown(Optional ByVal stepPercent As Single = 0.25) As Boolean

            ' y = y + stepPercent
            Me.SetZoomFreezed(False)

            'get stepZoom:
            Dim vRangeStep As RangeF = Nothing
            If Not Me.getRangeStep(Me.RangeY, Me.RangeYzoom, vRangeStep, 1, stepPercent) Then
                Return False
            End If

            'set stepZoom:
            Me.SetRangeYzoom(vRangeStep)
            Return True

        End Function
        ''' <summary>
        ''' Uses direction -1, moving toward the smaller end of the normalised Y total.
        ''' </summary>
        Public Overridable Function SetRangeYzoomStepUp(Optional ByVal stepPercent As Single = 0.25) As Boolean

            ' y = y - stepPercent
            Me.SetZoomFreezed(False)

            'get stepZoom:
            Dim vRangeStep As RangeF = Nothing
            If Not Me.getRangeStep(Me.RangeY, Me.RangeYzoom, vRangeStep, -1, stepPercent) Then
                Return False
            End If

            'set stepZoom:
            Me.SetRangeYzoom(vRangeStep)
            Return True

        End Function
        ''' <summary>
        ''' Computes in rangeStep a copy of rangeZoom shifted by direction × stepPercent × its width
        ''' and clipped to rangeTot. Both ranges are flipped first if the total runs downward, so
        ''' the arithmetic works on ascending ranges, and the result is flipped back. The step is an
        ''' Integer: a zoom 3 wide with 0.25 gives 0.75, rounded to 1, while a zoom 1 wide gives
        ''' 0.25, rounded to 0, so the same range comes back with True.
        ''' </summary>
        Private Function getRangeStep(ByVal rangeTot As RangeF, ByVal rangeZoom As RangeF, ByRef rangeStep As RangeF, ByVal direction As Integer, ByVal stepPercent As Single) As Boolean
            'Return: if neue stepRange eingehalten werden muss; outRange: out: neue stepRange

            If rangeTot = rangeZoom Then Return False

            'reverse:
            Dim vReverse As Boolean = rangeTot.Diff < 0
            ' Both ranges are flipped together so that Min and Max keep their meaning for the
            ' containment test and the edge distances below.
            If vReverse Then
                rangeTot = rangeTot.Reverse
                rangeZoom = rangeZoom.Reverse
            End If

            ' An empty total or zoom, or a zoom not inside the total, ends the step with False.
            If rangeTot.Diff = 0 Then Return False 'SEHR sehr vorsichtig sein
            If rangeZoom.Diff = 0 Then Return False
            If Not rangeTot.Contains(rangeZoom) Then Return False

            ' Signed step: negative moves toward the total's Min, positive toward its Max.
            Dim stepAbsValue As Integer = direction * stepPercent * rangeZoom.Diff

        ' Retried at most once: the second pass has direction 0, so if it still loses width, the
        ' Case Else returns False.
        calculateStepValue:

            'step at limits!!:
            stepAbsValue = stepAbsValue

            'calculate stepRange:
            rangeStep = rangeZoom

            ' If clipping to the total shortened the range, the step ran past an end; the Select
            ' below replaces it with the exact distance to that end.
            rangeStep = rangeStep.Shift(stepAbsValue)
            rangeStep = rangeStep.Intersect(rangeTot)
            If rangeStep.Diff = rangeZoom.Diff Then GoTo getRangesTarget

            Select Case direction
                ' Distance from the zoom's Min to the total's Min, which is zero or negative since
                ' the zoom lies inside; zero means the zoom is already at the start. E.g. total
                ' Min 0, zoom (3,43) and a step of -10: clipping loses width, so the step becomes
                ' 0 - 3 = -3 and the range lands on (0,40).
                Case -1 'stepUp/stepBackword
                    'calculate stepValue:
                    stepAbsValue = rangeTot.Min - rangeZoom.Min 'stepValue auf minimum setzen
                    'check direction:
                    If stepAbsValue = 0 Then Return False
                    direction = 0 'direction zum Kontrollieren der Schleife setzen

                ' Distance to the total's Max, e.g. total Max 100 and zoom (70,98) give 2, so the
                ' zoom ends on (72,100) instead of overshooting.
                Case 1 'stepDown/stepForward
                    'calculate stepValue:
                    stepAbsValue = rangeTot.Max - rangeZoom.Max 'stepValue auf maximum setzen
                    'check direction:
                    If stepAbsValue = 0 Then Return False
                    direction = 0 'direction zum Kontrollieren der Schleife setzen

                ' Reached on the retry pass (direction 0) or with a direction other than ±1.
                Case Else
                    Return False 'Kein weiterer Versuch da grundsätzliche Einstellungsfehler!
            End Select

            'Verarbeiten:
            GoTo calculateStepValue
            '--------------------------------------------------------

        getRangesTarget:

            'revert range:
            If vReverse Then rangeStep = rangeStep.Reverse

            'return value:
            Return True

        End Function

        ''' <summary>
        ''' True only while X is zoomed and the zoom's Min lies above the total's Min; Min values
        ''' are compared as stored, without the orientation handling the Y versions use.
        ''' </summary>
        Public Overridable ReadOnly Property RangeXzoomStepBackwordPossible() As Boolean
            Get

                ' x = x - stepPercent


                If Not Me.RangeXzoomed Then Return False

                'check: (Range is smaller than total and can be decreased:
                Return Me.RangeXzoom.Min > Me.RangeX.Min

            End Get
        End Property
        ''' <summary>
        ''' True only while X is zoomed and the zoom's Max lies below the total's Max.
        ''' </summary>
        Public Overridable ReadOnly Property RangeXzoomStepForwardPossible() As Boolean
            Get

                ' x = x + stepPercent


                If Not Me.RangeXzoomed Then Return False

                'check: (Range is smaller than total and can be increased:
                Return Me.RangeXzoom.Max < Me.RangeX.Max

            End Get
        End Property
        ''' <summary>
        ''' Taking the smaller end of each range makes the test work for both ascending and
        ''' descending Y axes.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYzoomStepUpPossible() As Boolean
            Get

                ' y = y - stepPercent

                If Not Me.RangeYzoomed Then Return False

                'Check: RangeZoom can be increased (means: y-Value can be decreased:
                Return Math.Min(Me.RangeYzoom.Min, Me.RangeYzoom.Max) > Math.Min(Me.RangeY.Min, Me.RangeY.Max)

            End Get
        End Property
        ''' <summary>
        ''' Compares the larger ends, so it also holds for descending Y axes.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYzoomStepDownPossible() As Boolean
            Get

                ' y = y + stepPercent

                If Not Me.RangeYzoomed Then Return False

                'Check: RangeZoom can be decreased (means: y-Value can be increased:
                Return Math.Max(Me.RangeYzoom.Min, Me.RangeYzoom.Max) < Math.Max(Me.RangeY.Min, Me.RangeY.Max)

            End Get
        End Property

#Region "ZoomOut/ZoomIn"
        ''' <summary>
        ''' Both axes are always tried; the XY ZoomOut event follows the per-axis ones only if
        ''' either axis changed.
        ''' </summary>
        Public Overridable Function SetZoomOut(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'zoom all...:
            Dim vZoomedX As Boolean = Me.SetRangeXzoomOut(zoomPercent)
            Dim vZoomedY As Boolean = Me.SetRangeYzoomOut(zoomPercent)
            If Not vZoomedX AndAlso Not vZoomedY Then Return False
            'return value:
            Me.OnZoomOut(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))
            Return True

        End Function
        ''' <summary>
        ''' After the unfreeze the freeze flag reads False, so the call goes on only when the X
        ''' zoom-enabled flag is set. The zoom is widened by zoomPercent of its width at each end,
        ''' clipped to the total, and SetRangeXzoom's result is returned.
        ''' </summary>
        Public Overridable Function SetRangeXzoomOut(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'set RangeZoomFreezed False..:
            Me.SetZoomFreezed(value:=False)

            'check ZoomEnabled..:
            If Not Me.RangeXzoomEnabled AndAlso Not Me.RangeXzoomFreezed Then Return False

            'get ZoomRangeReq:
            Dim vRangeZoomReq As RangeF = Nothing
            ' A False here means the ranges were unusable or the result fell below the minimum
            ' width; no event is raised.
            If Not Me.getRangeZoom(Me.RangeX, Me.RangeXzoom, Me.RangeXzoomMinDif, vRangeZoomReq, +1, zoomPercent) Then Return False

            'set ZoomRangeReq:
            Return Me.SetRangeXzoom(vRangeZoomReq)

        End Function
        ''' <summary>
        ''' Y counterpart of SetRangeXzoomOut, using the Y total, zoom and minimum width.
        ''' </summary>
        Public Overridable Function SetRangeYzoomOut(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'set RangeZoomFreezed False..:
            Me.SetZoomFreezed(value:=False)

            'check ZoomEnabled..:
            If Not Me.RangeYzoomEnabled AndAlso Not Me.RangeYzoomFreezed Then Return False

            'get ZoomRangeReq:
            Dim vRangeZoomReq As RangeF = Nothing
            If Not Me.getRangeZoom(Me.RangeY, Me.RangeYzoom, Me.RangeYzoomMinDif, vRangeZoomReq, +1, zoomPercent) Then Return False

            'set ZoomRangeReq:
            Return Me.SetRangeYzoom(vRangeZoomReq)

        End Function
        ''' <summary>
        ''' Both axes are always tried; the XY ZoomIn event follows the per-axis ones only if either
        ''' axis changed.
        ''' </summary>
        Public Overridable Function SetZoomIn(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'zoom all...:
            Dim vZoomedX As Boolean = Me.SetRangeXzoomIn(zoomPercent)
            Dim vZoomedY As Boolean = Me.SetRangeYzoomIn(zoomPercent)
            If Not vZoomedX AndAlso Not vZoomedY Then Return False
            'return value:
            Me.OnZoomIn(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))
            Return True

        End Function
        ''' <summary>
        ''' Narrows the X zoom by zoomPercent of its width at each end; getRangeZoom refuses a
        ''' result narrower than RangeXzoomMinDif, so zooming in stops there.
        ''' </summary>
        Public Overridable Function SetRangeXzoomIn(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'set rangeZoomFreezed False..:
            Me.SetZoomFreezed(value:=False)

            'check ZoomEnabled..:
            If Not Me.RangeXzoomEnabled AndAlso Not Me.RangeXzoomFreezed Then Return False

            'get ZoomRangeReq :
            Dim vRangeZoomReq As RangeF = Nothing
            If Not Me.getRangeZoom(Me.RangeX, Me.RangeXzoom, Me.RangeXzoomMinDif, vRangeZoomReq, -1, zoomPercent) Then Return False

            'set ZoomRangeReq:
            Return Me.SetRangeXzoom(vRangeZoomReq)

        End Function
        ''' <summary>
        ''' Y counterpart of SetRangeXzoomIn.
        ''' </summary>
        Public Overridable Function SetRangeYzoomIn(Optional ByVal zoomPercent As Single = 0.1) As Boolean

            'set RangeZoomFreezed False..:
            Me.SetZoomFreezed(value:=False)

            'check ZoomEnabled..:
            If Not Me.RangeYzoomEnabled AndAlso Not Me.RangeYzoomFreezed Then Return False

            'get RangeZoomReq :
            Dim vRangeZoomReq As RangeF = Nothing
            If Not Me.getRangeZoom(Me.RangeY, Me.RangeYzoom, Me.RangeYzoomMinDif, vRangeZoomReq, -1, zoomPercent) Then Return False

            'set ZoomRangeReq:
            Return Me.SetRangeYzoom(vRangeZoomReq)

        End Function
        ''' <summary>
        ''' Grows (direction +1) or shrinks (-1) rangeZoom by the same amount at both ends, clips it
        ''' to rangeTot and rejects results narrower than rangeZoomMinDif. E.g. total (0,100), zoom
        ''' (20,60) and 0.1: out gives 4 and (16,64); in gives -4 and (24,56). Orientation is
        ''' handled as in getRangeStep.
        ''' </summary>
        Private Function getRangeZoom(ByVal rangeTot As RangeF, ByVal rangeZoom As RangeF, ByVal rangeZoomMinDif As Integer, ByRef outRange As RangeF, ByVal direction As Integer, ByVal zoomPercent As Single) As Boolean
            'Return: if neue zoomRange eingehalten werden muss; outRange: out: neue zoomRange

            'vReverse
            Dim vReverse As Boolean = rangeTot.Diff < 0
            If vReverse Then
                rangeTot = rangeTot.Reverse
                rangeZoom = rangeZoom.Reverse
            End If

            If rangeTot.Diff = 0 Then Return False 'SEHR sehr vorsichtig sein
            If rangeZoom.Diff = 0 Then Return False
            If Not rangeTot.Contains(rangeZoom) Then Return False

            ' Stored as an Integer, so the amount is rounded: zooming in on a zoom 3 wide with 0.1
            ' gives -0.3, which rounds to 0 and returns the same range, so the following zoom
            ' setter sees no change and returns False.
            Dim vZoomValue As Integer = direction * zoomPercent * rangeZoom.Diff  '-10 when zoomOut; +10 when zoomIn; default 0.3 x Diff

            'limit zoomValue:
            If direction > 0 Then
                ' Zoom-out widens by at least 1 per side, so small ranges can still grow: a width
                ' of 3 with 0.1 gives 0.3, rounded to 0, raised to 1.
                If vZoomValue < 1 Then vZoomValue = 1 '0000003
            End If

            'set zoomed outRange..:
            vZoomValue = vZoomValue   'New: normally:  calculate Zoom Value
            ' Copy of the zoom changed symmetrically; the intersect that follows keeps a zoom-out
            ' inside the total, so at an edge only the free side grows, e.g. zoom (0,40) out by 4
            ' becomes (0,44).
            outRange = rangeZoom
            outRange.Min -= vZoomValue
            outRange.Max += vZoomValue
            'intersect zoomed range...:
            outRange = outRange.Intersect(rangeTot)
            'check if below ren:
            If outRange.Diff < rangeZoomMinDif Then Return False

            'revert:
            If vReverse Then outRange = outRange.Reverse

            'return:
            Return True

        End Function
#End Region

#Region "ZOOM INFO & Helper"
        ''' <summary>
        ''' True if either axis can still be narrowed.
        ''' </summary>
        Public ReadOnly Property ZoomInPossible() As Boolean
            Get
                Return Me.RangeXzoomInPossible OrElse Me.RangeYzoomInPossible
            End Get
        End Property
        ''' <summary>
        ''' True while the zoom's absolute width exceeds the minimum width; with a minimum of 0, any
        ''' non-empty zoom qualifies.
        ''' </summary>
        Public ReadOnly Property RangeXzoomInPossible() As Boolean
            Get
                Return Math.Abs(Me.RangeXzoom.Diff) > Me.RangeXzoomMinDif
            End Get
        End Property
        Public ReadOnly Property RangeYzoomInPossible() As Boolean
            Get
                Return Math.Abs(Me.RangeYzoom.Diff) > Me.RangeYzoomMinDif
            End Get
        End Property
        Public ReadOnly Property ZoomOutPossible() As Boolean
            Get
                Return Me.RangeXzoomOutPossible OrElse Me.RangeYzoomOutPossible
            End Get
        End Property
        ''' <summary>
        ''' Zoom-out needs the axis enabled, and so not frozen, and a zoom that differs from the
        ''' total.
        ''' </summary>
        Public ReadOnly Property RangeXzoomOutPossible() As Boolean
            Get
                Return Me.RangeXzoomEnabled AndAlso Me.RangeXzoomed
            End Get
        End Property
        Public ReadOnly Property RangeYzoomOutPossible() As Boolean
            Get
                Return Me.RangeYzoomEnabled AndAlso Me.RangeYzoomed
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Each axis setter raises its own per-axis events. ZoomRangeChanged with Axis.XY is added
        ''' only if at least one axis changed, and the freeze state is not touched here.
        ''' </summary>
        Public Overridable Sub SetZoomRange(ByVal newRangeXzoom As RangeF, ByVal newRangeYzoom As RangeF)

            'change ZoomXY:
            Dim vChangedX As Boolean = Me.SetRangeXzoom(newRangeXzoom)
            Dim vChangedY As Boolean = Me.SetRangeYzoom(newRangeYzoom)
            If Not vChangedX AndAlso Not vChangedY Then Exit Sub 'No Changes!!, vChangedXy True -> change

            'rangeZoomChanged:
            Me.OnZoomRangeChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))

        End Sub

        ''' <summary>
        ''' Sets both totals, each resetting its zoom and raising its per-axis events, then one
        ''' RangeTotalChanged with Axis.XY if either changed.
        ''' </summary>
        Public Sub SetRangeTotal(ByVal xRange As RangeF, ByVal yRange As RangeF)

            'change XY:
            ' coherence ZoomXy:
            ' RangeChanged:
            ' RangeXzoomOutEvent...:
            ' RangeXzoom-(Out/In/Moved-)Event...:


            Dim vChangedX As Boolean = Me.SetRangeX(xRange)
            Dim vChangedY As Boolean = Me.SetRangeY(yRange)
            If Not vChangedX AndAlso Not vChangedY Then Exit Sub 'No Changes!!, RangeCalibChanged True -> change
            Me.OnRangeTotalChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))

        End Sub
        ''' <summary>
        ''' Unfreezes, then sets each zoom back to its full total; the X target is RangeX, which
        ''' includes RangeXspread. The XY ZoomRangeChanged follows only if either axis changed.
        ''' </summary>
        Public Overridable Function ShowTotalClip() As Boolean

            Me.SetZoomFreezed(value:=False)

            Dim vClipedX As Boolean = Me.SetRangeXtotalClip
            Dim vClipedY As Boolean = Me.SetRangeYtotalClip
            If Not vClipedX AndAlso Not vClipedY Then Return False
            Me.OnZoomRangeChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.XY))
            Return True

        End Function

        Public Overridable Function SetRangeXtotalClip() As Boolean
            ' Zoom back to the whole X total; returns False when it is already shown.
            Return Me.SetRangeXzoom(Me.RangeX)
        End Function
        Public Overridable Function SetRangeYtotalClip() As Boolean
            Return Me.SetRangeYzoom(Me.RangeY)
        End Function

#Region "RANGE YZOOM"
        ''' <summary>
        ''' Smallest width the Y zoom setter allows: narrower requests are widened, and getRangeZoom
        ''' refuses to go below it.
        ''' </summary>
        Private _RangeYzoomMinDif As Integer
        ''' <summary>
        ''' After a change, the current zoom is re-applied with the force flag set, so SetRangeYzoom
        ''' skips its equality checks and the new minimum takes effect at once. Finally clears the
        ''' flag when SetRangeYzoom returned before clearing it itself, e.g. on an OutOfRange end or
        ''' an empty total.
        ''' </summary>
        Public Overridable Sub SetRangeYzoomMinDif(ByVal value As Integer)
            If Me._RangeYzoomMinDif = value Then Exit Sub
            Me._RangeYzoomMinDif = value

            'coherence rangeZoom:
            Me.ForceNextSetXxx()
            Try : Me.SetRangeYzoom(Me.RangeYzoom)
            Finally : Me.DeForceNextSetXxx()
            End Try
        End Sub
        ''' <summary>
        ''' Applies a new Y zoom to MyBase.RangeY. It rejects unchanged (unless forced) or
        ''' OutOfRange input and an empty total, turns value ascending and widens it to
        ''' RangeYzoomMinDif. It then turns value to the total's direction, compares its width with
        ''' the old zoom and raises ZoomIn, ZoomOut or ZoomMoved, then ZoomRangeChanged. The value
        ''' is not clipped to the total here.
        ''' </summary>
        Public Overridable Function SetRangeYzoom(ByVal value As RangeF) As Boolean


            'check:
            If value = Me.RangeYzoom AndAlso Not Me._forceNextSetXXX Then Return False

            'check OutOfRange: (einklinken bei setRange erost)
            If value.Min = Constants.OutOfRange OrElse value.Max = Constants.OutOfRange Then Return False


            'get oldRange:
            Dim oldRange As RangeF
            ' oldRange serves only the empty-total guard below.
            oldRange = Me.RangeY

            'reverse old:
            If oldRange.Diff < 0 Then oldRange.Reverse()


            'check oldRange.diff:
            If oldRange.Diff = 0 Then Return False ' don't ÷ a range if its diff is 0!!!!


            'reverse value:
            Dim oldReversed As Boolean = False
            ' oldReversed records a descending input so that the equality check further down does
            ' not discard it, since such input may still need re-orienting.
            If value.Diff < 0 Then
                value.Reverse()
                oldReversed = True
            End If

            'check if value.Diff is non-negative!
            '   -> else take al Sign from RangeX/RangeXzoom
            If value.Diff = 0 Then
                ' A zero-width zoom is passed to Spread with the minimum width, or with 1 when the
                ' minimum is 0 or less.
                If Me.RangeYzoomMinDif > 0 Then 'zoomMinDif is positive, but NOT null!
                    value.Spread(Me.RangeYzoomMinDif)
                Else
                    value.Spread(1)
                End If

            ElseIf value.Diff < Me.RangeYzoomMinDif Then  'value is negative...
                ' Diff is read again after Max has been raised, so the amount taken off Min is
                ' computed from the already widened range.
                value.Max += _RangeYzoomMinDif - value.Diff
                value.Min -= _RangeYzoomMinDif - value.Diff
            End If



            'set, only if NOT forced:
            If Me._forceNextSetXXX Then
                ' A forced call clears the flag and skips the equality test; otherwise an
                ' ascending value equal to the current zoom ends here.
                Me.DeForceNextSetXxx()
            Else
                If MyBase.RangeY = value AndAlso Not oldReversed Then Return False
            End If

            'reverse value:
            Select Case Me.RangeY.Diff
                ' The stored zoom takes the total's direction, so on a descending total the now
                ' ascending value is flipped back and zoom and total run the same way.
                Case Is < 0
                    If value.Diff > 0 Then value.Reverse()
                Case Is > 0
                    If value.Diff < 0 Then value.Reverse()
            End Select


#Region "Determine zoomType:"
            'check for ZoomIn, ZoomOut or MovedRange:
            Dim vChangedRangeX_Abs As Integer = Math.Abs(value.Diff)
            ' Widths are rounded to Integers here (the X version uses Double), so widths that
            ' round equal, e.g. 10.2 and 10.4, count as a move rather than a zoom.
            Dim vChangedRangeY_Abs As Integer = Math.Abs(Me.RangeYzoom.Diff)
            Dim vRangeZoomIn As Boolean = vChangedRangeX_Abs < vChangedRangeY_Abs
            Dim vRangeZoomOut As Boolean = vChangedRangeX_Abs > vChangedRangeY_Abs
            Dim vRangeMoved As Boolean = vChangedRangeX_Abs = vChangedRangeY_Abs
#End Region


            'set:
            MyBase.SetRangeY(value)
            ' One event-args instance is shared by the zoom-type event and ZoomRangeChanged.
            Dim e As New Core.EventArgs.AxisEventArgs(Me, Axis.Y)

            'Coherence -> Zoom *Events:
            If vRangeZoomIn Then Me.OnZoomIn(e)
            If vRangeZoomOut Then Me.OnZoomOut(e)
            If vRangeMoved Then Me.OnZoomMoved(e)

            'raise event:
            Me.OnZoomRangeChanged(e) 'Beide Events (RangeXzoom/RangeYzoom) zusammenfassen


            Return True


        End Function
        ''' <summary>
        ''' Sets the Y total to run from 0 to the span in milliseconds, e.g. 2 seconds gives (0,
        ''' 2000).
        ''' </summary>
        Public Overridable Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
            Dim vNewRange As New RangeF(0, value.TotalMilliseconds)
            Me.SetRangeY(vNewRange)
        End Sub
        ''' <summary>
        ''' The Double is taken as milliseconds and converted to the Integer millisecond argument of
        ''' TimeSpan, so fractions are rounded: 1500.4 gives 1.5 seconds.
        ''' </summary>
        Public Overridable Sub SetRangeYtimeSpan(ByVal value As Double)
            Me.SetRangeYtimeSpan(New TimeSpan(0, 0, 0, 0, value))
        End Sub
        ''' <summary>
        ''' The zoom is the base control's RangeY; this class overrides RangeY to mean the total, so
        ''' MyBase is needed to reach it.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYzoom() As RangeF
            Get
                Return MyBase.RangeY
            End Get
        End Property
        Public Overridable ReadOnly Property RangeYzoomMinDif() As Integer
            Get
                Return Me._RangeYzoomMinDif
            End Get
        End Property
        ''' <summary>
        ''' Width of the Y total as whole milliseconds; the absolute value keeps descending axes
        ''' positive.
        ''' </summary>
        Public ReadOnly Property RangeYtimeSpan() As TimeSpan
            Get
                Return New TimeSpan(0, 0, 0, 0, Math.Abs(Me.RangeY.Diff))
            End Get
        End Property
        ''' <summary>
        ''' True whenever the zoom differs from the total, including differences in direction or
        ''' from min-width widening.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYzoomed() As Boolean
            Get
                Return Me.RangeY <> Me.RangeYzoom
            End Get
        End Property
        ''' <summary>
        ''' A frozen axis reads as disabled even when its stored flag is set.
        ''' </summary>
        Public Overridable ReadOnly Property RangeYzoomEnabled() As Boolean
            Get
                Return Me._RangeYzoomEnabled AndAlso Not Me.RangeYzoomFreezed
            End Get
        End Property
#End Region

#Region "RANGE XZOOM"
        ''' <summary>
        ''' Smallest width the X zoom setter allows; see the Y counterpart.
        ''' </summary>
        Private _RangeXzoomMinDif As Integer
        ''' <summary>
        ''' Same re-apply pattern as SetRangeYzoomMinDif: the forced call lets the new minimum
        ''' reshape the current X zoom, and Finally clears the flag on early returns.
        ''' </summary>
        Public Overridable Sub SetRangeXzoomMinDif(ByVal value As Integer)
            If Me._RangeXzoomMinDif = value Then Exit Sub
            Me._RangeXzoomMinDif = value

            'coherence rangeZoom:
            Me.ForceNextSetXxx()
            Try : Me.SetRangeXzoom(Me.RangeXzoom)
            Finally : Me.DeForceNextSetXxx()
            End Try
        End Sub
        ''' <summary>
        ''' X counterpart of SetRangeYzoom with two differences: an empty total does not stop the
        ''' call, and a zero-width request on a zero-width total skips the widening. Width
        ''' comparisons use Double, and the value is not clipped to the total.
        ''' </summary>
        Public Overridable Function SetRangeXzoom(ByVal value As RangeF) As Boolean

            'check:
            If value = Me.RangeXzoom AndAlso Not Me._forceNextSetXXX Then Return False

            'check OutOfRange: (einklinken bei setRange erost)
            If value.Min = Constants.OutOfRange OrElse value.Max = Constants.OutOfRange Then Return False


            'get oldRange:
            Dim oldRange As RangeF = Me.RangeX

            'reverse old:
            If oldRange.Diff < 0 Then oldRange.Reverse()

            'check oldRange.diff:
            If oldRange.Diff = 0 Then '= 0 -> impossible
            End If

            'reverse value:
            Dim valueReversed As Boolean = (value.Diff < 0)
            ' valueReversed keeps a descending input from being discarded by the equality check
            ' further down.
            If valueReversed Then
                value.Reverse()
            End If

            'if value.DIff is 0 => check if Me.RangeX is 0...
            If value.Diff = 0 Then
                ' Both value and total are empty: apply value as is, without spreading it.
                If Me.RangeX.Diff = 0 Then GoTo setValue
            End If

            'check if value.Diff is non-negative!
            '   -> else take al Sign from RangeX/RangeXzoom
            If value.Diff = 0 Then
                ' A zero-width zoom is passed to Spread with the minimum width, or with 1 when the
                ' minimum is 0 or less.
                If Me.RangeXzoomMinDif > 0 Then 'zoomMinDif is positive, but NOT null!
                    value.Spread(Me.RangeXzoomMinDif)
                Else
                    value.Spread(1)
                End If
            ElseIf value.Diff < Me.RangeXzoomMinDif Then  'value is negative...
                ' As in the Y version, Diff is re-read after Max rises, so Min moves by the
                ' remaining shortfall of the widened range.
                value.Max += Me.RangeXzoomMinDif - value.Diff
                value.Min -= Me.RangeXzoomMinDif - value.Diff
            End If

setValue:
            'set, only if NOT forced:
            If Me._forceNextSetXXX Then
                ' A forced call clears the flag and skips the equality test.
                Me.DeForceNextSetXxx()
            Else
                If MyBase.RangeX = value AndAlso Not valueReversed Then Return False
            End If


            'reverse value:
            Select Case Me.RangeX.Diff
                ' Turns the stored zoom to the X total's direction, so a descending total keeps a
                ' descending zoom.
                Case Is < 0
                    If value.Diff > 0 Then value.Reverse()
                Case Is > 0
                    If value.Diff < 0 Then value.Reverse()
            End Select


#Region "Determine zoomType:"
            'check for ZoomIn, ZoomOut or MovedRange:
            Dim vChangedRangeX_Abs As Double = Math.Abs(value.Diff)
            ' Old zoom width; compared with the new width to pick ZoomIn, ZoomOut or ZoomMoved.
            Dim vChangedRangeY_Abs As Double = Math.Abs(Me.RangeXzoom.Diff)
            Dim vRangeZoomIn As Boolean = vChangedRangeX_Abs < vChangedRangeY_Abs
            Dim vRangeZoomOut As Boolean = vChangedRangeX_Abs > vChangedRangeY_Abs
            Dim vRangeMoved As Boolean = vChangedRangeX_Abs = vChangedRangeY_Abs
#End Region

            'set changed XYrangeZoom ... :
            MyBase.SetRangeX(value)
            ' One event-args instance is shared by the zoom-type event and ZoomRangeChanged.
            Dim e As New Core.EventArgs.AxisEventArgs(Me, Axis.X)

            'Coherence -> Zoom *Events:
            If vRangeZoomIn Then Me.OnZoomIn(e)
            If vRangeZoomOut Then Me.OnZoomOut(e)
            If vRangeMoved Then Me.OnZoomMoved(e)

            'raise event:
            Me.OnZoomRangeChanged(e) ' for coherence use Me._ZoomRangeChanged


            'return value:
            Return True

        End Function
        ''' <summary>
        ''' Stores the total and calls SetRangeXzoom with the raw value on every total change, so
        ''' any zoom is discarded. Unlike SetRangeY there is no zoom check first, and SetRangeXzoom
        ''' returns False when the zoom already equals the value. RangeTotalChanged for X follows in
        ''' either case.
        ''' </summary>
        Public Overrides Function SetRangeX(ByVal value As Core.Structures.RangeF) As Boolean 'Overrides !!!

            ' Set XY...


            If Me._RangeX_TOTAL = value Then Return False
            Me._RangeX_TOTAL = value

            'coherence -> RangeXzoom...:
            Me.SetRangeXzoom(value)

            'RaiseEvent's (increasing-decreasing-moved-rangeChanged...):
            Me.OnRangeTotalChanged(New Core.EventArgs.AxisEventArgs(Me, Axis.X))
            Return True

        End Function
        ''' <summary>
        ''' The stored total plus RangeXspread, combined with RangeF's + operator; RangeXzoomed and
        ''' the step tests therefore include that spread.
        ''' </summary>
        Public Overrides ReadOnly Property RangeX() As Core.Structures.RangeF  'OVERRIDES !! 
            Get
                Return Me._RangeX_TOTAL + Me.RangeXspread 'Correction of RangeTotal -  When spread > 0  -> "Don't hang..."
            End Get
        End Property
        Public Overridable Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
            Dim vNewRange As New RangeF(0, value.TotalMilliseconds)
            Me.SetRangeX(vNewRange)
        End Sub
        Public Overridable Sub SetRangeXtimeSpan(ByVal value As Double)
            Me.SetRangeXtimeSpan(New TimeSpan(0, 0, 0, 0, value))
        End Sub
        ''' <summary>
        ''' The zoom is the base control's RangeX, since RangeX is overridden here to mean the
        ''' total.
        ''' </summary>
        Public Overridable ReadOnly Property RangeXzoom() As RangeF
            Get
                Return MyBase.RangeX '=> RangeXzoom  and  RangeX are equal ...
            End Get
        End Property
        ''' <summary>
        ''' Takes the base's scaling data and sets its RangeZoom to the current X zoom before
        ''' returning it.
        ''' </summary>
        Public Overrides ReadOnly Property RangeXdata() As Core.Structures.ScalingData
            Get
                Dim vRangeXdata As Core.Structures.ScalingData = MyBase.RangeXdata
                vRangeXdata.RangeZoom = Me.RangeXzoom
                Return vRangeXdata
            End Get
        End Property
        ''' <summary>
        ''' Same for Y: the base's scaling data gets the current Y zoom as RangeZoom.
        ''' </summary>
        Public Overrides ReadOnly Property RangeYdata() As Core.Structures.ScalingData
            Get
                Dim vRangeYdata As Core.Structures.ScalingData = MyBase.RangeYdata
                vRangeYdata.RangeZoom = Me.RangeYzoom
                Return vRangeYdata
            End Get
        End Property
        Public Overridable ReadOnly Property RangeXzoomMinDif() As Integer
            Get
                Return Me._RangeXzoomMinDif
            End Get
        End Property
        Public ReadOnly Property RangeXtimeSpan() As TimeSpan
            Get
                ' Width of the X total, including RangeXspread, as whole milliseconds.
                Return New TimeSpan(0, 0, 0, 0, Math.Abs(Me.RangeX.Diff))
            End Get
        End Property
        Public Overridable ReadOnly Property RangeXzoomed() As Boolean
            Get
                ' True whenever the zoom differs from the total, which RangeXspread alone can
                ' cause.
                Return Me.RangeX <> Me.RangeXzoom
            End Get
        End Property
        Public Overridable ReadOnly Property RangeXzoomEnabled() As Boolean
            Get
                ' A frozen axis reads as disabled even when its stored flag is set.
                Return Me._RangeXzoomEnabled AndAlso Not Me.RangeXzoomFreezed
            End Get
        End Property
#End Region

#Region "ZoomScrollBarX/ZoomScrollBarY"
        ''' <summary>
        ''' Linked scroll bars, kept Friend so other types in the assembly can read the fields
        ''' directly.
        ''' </summary>
        Friend _ZoomScrollBarX As IZoomScrollBar
        Friend _ZoomScrollBarY As IZoomScrollBar
        ''' <summary>
        ''' Stores the bar and hands it this control via SetZoomControl. Passing the same bar again
        ''' does nothing, and Nothing clears the link without notifying the previous bar.
        ''' </summary>
        Public Sub SetZoomScrollBarX(ByVal value As IZoomScrollBar)
            If Me._ZoomScrollBarX Is value Then Exit Sub
            Me._ZoomScrollBarX = value
            If value Is Nothing Then Exit Sub
            value.SetZoomControl(Me)
        End Sub
        Public Sub SetZoomScrollBarY(ByVal value As IZoomScrollBar)
            If Me._ZoomScrollBarY Is value Then Exit Sub
            Me._ZoomScrollBarY = value
            If value Is Nothing Then Exit Sub
            value.SetZoomControl(Me)
        End Sub
        ''' <summary>
        ''' Same linking pattern as the scroll bars, also passing vLimitedIfOutOfRange on to the
        ''' viewer.
        ''' </summary>
        Public Sub SetZoomViewer(ByVal value As IZoomViewer, Optional ByVal vLimitedIfOutOfRange As Boolean = True)
            If Me._ZoomViewer Is value Then Exit Sub
            Me._ZoomViewer = value
            If value Is Nothing Then Exit Sub
            value.SetZoomControl(Me, vLimitedIfOutOfRange)
        End Sub
        Public ReadOnly Property ZoomScrollBarX() As IZoomScrollBar
            Get
                Return Me._ZoomScrollBarX
            End Get
        End Property
        Public ReadOnly Property ZoomScrollBarY() As IZoomScrollBar
            Get
                Return Me._ZoomScrollBarY
            End Get
        End Property
        Friend _ZoomViewer As IZoomViewer
        Public ReadOnly Property ZoomViewer() As IZoomViewer
            Get
                Return Me._ZoomViewer
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Empty paint handler; painting is left to the base control.
        ''' </summary>
        Private Sub DaldatorCarSystemPaintControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        End Sub
        ''' <summary>
        ''' A left press starts a zoom net, and a right press may show the whole total.
        ''' Control.MouseButtons holds all buttons currently down, so a press while another button
        ''' is held matches neither case.
        ''' </summary>
        Private Sub DaldatorZoomControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

            If Not Me.ZoomEnabled Then Exit Sub

            Select Case System.Windows.Forms.Control.MouseButtons
                Case Windows.Forms.MouseButtons.Left
                    Me.SetStateZoomStart(e)

                Case Windows.Forms.MouseButtons.Right
                    Me.HandleMouseDownRight(e)

            End Select

        End Sub
        ''' <summary>
        ''' Acts only while a net is running: stores the pointer position in chart units and in
        ''' pixels as the net's current corner, then Refresh repaints and updates the cursor.
        ''' </summary>
        Private Sub DaldatorZoomControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

            If Not Me.ZoomEnabled Then Exit Sub
            If Not Me.ZoomNetRunning Then Exit Sub

            'set state:
            Dim p_net As OsiPointF = Me.GetMousePoint(True, False)
            ' CType throws an InvalidCastException unless Renderer is a CarSystemRenderer.
            Dim p_pixel As Point = CType(Me.Renderer, CarSystemRenderer).GetMousePoint(Me)
            Me._curPointF = p_net
            Me._curPixel = p_pixel

            'refresh:
            Me.Refresh()

        End Sub
        ''' <summary>
        ''' Turns the finished net into zoom ranges for the enabled axes, then always clears the net
        ''' state and repaints.
        ''' </summary>
        Private Sub DaldatorZoomControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

            'Ranges setzen
            If Not Me.ZoomEnabled Then Exit Sub
            If Not Me.ZoomNetRunning Then Exit Sub

            'Get MouseZoomNetRangeF(s):
            Dim rangeX As New RangeF(Me.ZoomNetStartPoint.X, Me.ZoomNetCurPoint.X)
            Dim rangeY As New RangeF(Me.ZoomNetStartPoint.Y, Me.ZoomNetCurPoint.Y)

            'Set ZoomX:
            If Me.RangeXzoomEnabled AndAlso Me.RangeYzoomEnabled Then

                'check for negative difs/0 dif of ZoomNet:
                If rangeX.Diff = 0 OrElse rangeY.Diff = 0 Then GoTo forceUpDate

                'set zoomRange:
                Me.SetZoomRange(rangeX, rangeY) 'ZoomXY setzen und Events feuern

            ElseIf Me.RangeXzoomEnabled Then
                ' With only X enabled, the net's Y extent is ignored, and a zero X width (a click
                ' without a drag) changes nothing.
                If rangeX.Diff <> 0 Then Me.SetRangeXzoom(rangeX) 'nur in X Richtung heran zoomen...

            ElseIf Me.RangeYzoomEnabled Then
                ' With only Y enabled, the net's X extent is ignored.
                If rangeY.Diff <> 0 Then Me.SetRangeYzoom(rangeY) 'nur in Y Richtung...heran zoomen...
            End If

' Reached on every path, including a zero-width net, so the net state is always cleared and the
' control repainted.
forceUpDate:
            'set state:
            Me.SetStateInnerVarsZoomEnd(e)

            'refresh:
            Try : Me.Refresh()
            Catch ex As Exception
                ' A paint failure is shown to the user instead of propagating out of the mouse
                ' event.
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

        End Sub

        ''' <summary>
        ''' Wheel input has no zoom effect; only the enabled check runs.
        ''' </summary>
        Private Sub DaldatorZoomControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

            If Not Me.ZoomEnabled Then Exit Sub

        End Sub
        ''' <summary>
        ''' Right-click restores the full totals only when ShowTotalClipByMouseDownRight is set; the
        ''' constructor turns it off.
        ''' </summary>
        Protected Overridable Sub HandleMouseDownRight(ByVal e As System.Windows.Forms.MouseEventArgs)

            If Not Me.ShowTotalClipByMouseDownRight Then Exit Sub

            Me.ShowTotalClip()
            Me.Refresh()

        End Sub

        ''' <summary>
        ''' Start and current corners begin at the press point in chart units and pixels, so a click
        ''' without movement leaves a zero-width net, which MouseUp ignores.
        ''' </summary>
        Protected Overridable Sub SetStateZoomStart(ByVal e As System.Windows.Forms.MouseEventArgs)
            Me._zoomNetRunning = True
            Me._startPointF = Me.GetMousePoint(False, False) 'ohne Mouse-Bar!!
            Me._startPixel = CType(Me.Renderer, CarSystemRenderer).GetMousePoint(Me)
            Me._curPointF = Me._startPointF
            Me._curPixel = Me._startPixel
        End Sub

        ''' <summary>
        ''' Resets all net state to defaults; Nothing on a Boolean is False, which ends
        ''' ZoomNetRunning and stops MouseMove and MouseUp from acting.
        ''' </summary>
        Protected Overridable Sub SetStateInnerVarsZoomEnd(ByVal e As System.Windows.Forms.MouseEventArgs)

            'set:
            Me._curPointF = Nothing
            Me._curPixel = Nothing
            Me._startPointF = Nothing
            Me._startPixel = Nothing
            Me._zoomNetRunning = Nothing

        End Sub
        ''' <summary>
        ''' Net in chart units as a normalised rectangle built from start and current corner.
        ''' </summary>
        Public ReadOnly Property ZoomNetRectangle() As Drawing.RectangleF
            Get
                Return Basics.GetNormalizedRectangle(Me.ZoomNetStartPoint, Me.ZoomNetCurPoint)
            End Get
        End Property
#Region "ZoomNetRunning/ZoomNetStartPoint/ZoomNetCurPoint"
        ''' <summary>
        ''' True from a left press until MouseUp; MouseMove and MouseUp act only while it is set.
        ''' </summary>
        Private _zoomNetRunning As Boolean
        Public ReadOnly Property ZoomNetRunning() As Boolean
            Get
                Return Me._zoomNetRunning
            End Get
        End Property
        Private _startPointF As Structures.OsiPointF
        Public Overridable ReadOnly Property ZoomNetStartPoint() As Structures.OsiPointF
            Get
                Return Me._startPointF
            End Get
        End Property
        Private _curPointF As Structures.OsiPointF
        Public Overridable ReadOnly Property ZoomNetCurPoint() As Structures.OsiPointF
            Get
                Return Me._curPointF
            End Get
        End Property
        Private _startPixel As Point
        Public Overridable ReadOnly Property ZoomPxlStartPoint() As Point
            Get
                Return Me._startPixel
            End Get
        End Property
        Private _curPixel As Point
        Public Overridable ReadOnly Property ZoomPxlCurPoint() As Point
            Get
                Return Me._curPixel
            End Get
        End Property
        ''' <summary>
        ''' Net in pixels as a normalised rectangle built from start and current pixel corner.
        ''' </summary>
        Public ReadOnly Property ZoomPxlRectangle() As System.Drawing.Rectangle
            Get
                Return Basics.GetNormalizedRectangle(Me.ZoomPxlStartPoint, Me.ZoomPxlCurPoint)
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Copies the base's initial ranges into the totals, and through them into the zoom, then
        ''' makes both axes zoomable and unfrozen, with right-click total view off.
        ''' </summary>
        Public Sub New()

            Me.SetRangeX(MyBase.RangeX)
            Me.SetRangeY(MyBase.RangeY)
            Me.SetZoomFreezed(False)
            ' The stored flags start False, so this flips both and raises the enabled and
            ' range-changed events.
            Me.SetZoomEnabled(True)
            Me.SetShowTotalClipByMouseDownRight(False)
            Me.SetRangeXgridCount(3)
            Me.SetRangeXzoomMinDif(0)

        End Sub

        ''' <summary>
        ''' Skips a second disposal once the control is already disposed.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Exit Sub
            MyBase.Dispose(disposing)
        End Sub

#Region "ZoomEnabled"
        Private _RangeXzoomEnabled As Boolean
        Private _RangeYzoomEnabled As Boolean

        ''' <summary>
        ''' Unfreezes, sets both axes, and adds an XY ZoomEnabledChanged after the per-axis ones if
        ''' either flag changed.
        ''' </summary>
        Public Overridable Function SetZoomEnabled(ByVal value As Boolean) As Boolean

            'set rangeZoomFreezed false...:
            Me.SetZoomFreezed(value:=False)

            'set xy:
            Dim vChangedX As Boolean = Me.SetRangeXzoomEnabled(value)
            Dim vChangedY As Boolean = Me.SetRangeYzoomEnabled(value)
            If Not vChangedX AndAlso Not vChangedY Then Return False

            'raise ZoomEnabledChanged:
            Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.XY))

            'return:
            Return True

        End Function

        ''' <summary>
        ''' Unfreezes first even when the flag is unchanged. On a change, ZoomRangeChanged for X is
        ''' raised before ZoomEnabledChanged.
        ''' </summary>
        Public Overridable Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean

            'set rangeZoomFreezed false...:
            Me.SetZoomFreezed(value:=False)

            If Me._RangeXzoomEnabled = value Then Return False

            Me._RangeXzoomEnabled = value

            Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.X))
            Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.X))
            Return True
        End Function
        ''' <summary>
        ''' Y counterpart of SetRangeXzoomEnabled, with the same unfreeze and event order.
        ''' </summary>
        Public Overridable Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean

            'set rangeZoomFreezed false...:
            Me.SetZoomFreezed(value:=False)

            If Me._RangeYzoomEnabled = value Then Return False

            Me._RangeYzoomEnabled = value

            Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.Y))
            Me.OnZoomEnabledChanged(New AxisEventArgs(Me, Axis.Y))
            Return True

        End Function

        ''' <summary>
        ''' Switches to Y-only zooming: returns False when already Y-only, otherwise True, while
        ''' each setter raises events only for a flag it actually flips.
        ''' </summary>
        Public Overridable Function SetZoomYenabled() As Boolean

            'only Y:
            If Me.ZoomYenabled Then Return False

            Me.SetRangeYzoomEnabled(True)
            Me.SetRangeXzoomEnabled(False)
            Return True

        End Function
        ''' <summary>
        ''' True only when Y is enabled and X is not; a frozen axis counts as disabled.
        ''' </summary>
        Public ReadOnly Property ZoomYenabled() As Boolean
            Get
                If Me.RangeXzoomEnabled Then Return False
                Return Me.RangeYzoomEnabled
            End Get
        End Property
        ''' <summary>
        ''' Switches to X-only zooming, mirroring SetZoomYenabled.
        ''' </summary>
        Public Overridable Function SetZoomXenabled() As Boolean

            'only X:
            If Me.ZoomXenabled Then Return False

            Me.SetRangeXzoomEnabled(True)
            Me.SetRangeYzoomEnabled(False)
            Return True

        End Function
        Public ReadOnly Property ZoomXenabled() As Boolean
            Get
                If Me.RangeYzoomEnabled Then Return False
                Return Me.RangeXzoomEnabled
            End Get
        End Property
#End Region

#Region "Cursor"
        ''' <summary>
        ''' Updates the cursor to the current zoom state before every repaint.
        ''' </summary>
        Public Overrides Sub Refresh()
            Me.SetStateCursor()
            MyBase.Refresh()
        End Sub

        ''' <summary>
        ''' Picks a cursor from the enabled axes: cross for both, VSplit for X only, HSplit for Y
        ''' only, default otherwise. The Static last cursor is kept per instance and starts as
        ''' Nothing, so the first call always assigns; later calls assign only on a change.
        ''' </summary>
        Public Overridable Function SetStateCursor() As Cursor
            Static vLastCursor As Cursor

            'get cursor by zoom state:
            Dim vCursor As Cursor = Me.Cursor
            If Me.RangeXzoomEnabled AndAlso Me.RangeYzoomEnabled Then
                vCursor = Cursors.Cross
            ElseIf Me.RangeXzoomEnabled Then
                vCursor = Cursors.VSplit
            ElseIf Me.RangeYzoomEnabled Then
                vCursor = Cursors.HSplit
            Else
                vCursor = Cursors.Default
            End If

            'set only when changed:
            If vLastCursor <> vCursor Then
                Me.Cursor = vCursor
                vLastCursor = vCursor
            End If
            Return vLastCursor

        End Function
#End Region

        ''' <summary>
        ''' Draws the chart-unit net in black on a transparent background.
        ''' </summary>
        Public Overloads Function DrawZoomNet() As Rectangle
            Return Me.DrawZoomNet(Me.ZoomNetStartPoint, Me.ZoomNetCurPoint, Color.Black, Color.Transparent)
        End Function
        ''' <summary>
        ''' Draws the pixel net in black on a transparent background.
        ''' </summary>
        Public Function DrawZoomPxl() As Rectangle
            Return Me.DrawZoomPxl(Me.ZoomPxlStartPoint, Me.ZoomPxlCurPoint, Color.Black, Color.Transparent)
        End Function
        Public Overloads Function DrawZoomNet(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
            Return Me.DrawZoomNet(Me.ZoomNetStartPoint, Me.ZoomNetCurPoint, foreColor, backColor)
        End Function
        Public Function DrawZoomPxl(ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
            Return Me.DrawZoomPxl(Me.ZoomPxlStartPoint, Me.ZoomPxlCurPoint, foreColor, backColor)
        End Function
        ''' <summary>
        ''' Returns an empty Rectangle when the corners coincide or zooming is off. A disabled axis
        ''' is stretched over its whole total, so an X-only net spans the full Y extent and vice
        ''' versa, matching the single-axis zoom MouseUp applies.
        ''' </summary>
        Public Overrides Function DrawZoomNet(ByVal p1 As Structures.OsiPointF, ByVal p2 As Structures.OsiPointF, ByVal foreColor As System.Drawing.Color, ByVal backColor As System.Drawing.Color) As System.Drawing.Rectangle

            'checks: p1 = p2 ->kein Dreieck faßbar... : => exit
            If p1 = p2 Then Return Nothing
            'check if Me can be zoomed: => exit
            If Not Me.ZoomEnabled Then Return Nothing

            'correction of x1y1/x2y2:
            If Not Me.RangeXzoomEnabled Then
                p1.X = Me.RangeX.Min
                p2.X = Me.RangeX.Max
            End If
            If Not Me.RangeYzoomEnabled Then
                ' CSng narrows the Y ends to the Single type of the point's Y.
                p1.Y = CSng(Me.RangeY.Min)
                p2.Y = CSng(Me.RangeY.Max)
            End If

            'ZoomNet zeichnen..:
            Return MyBase.DrawZoomNet(p1, p2, foreColor, backColor)

        End Function

        ''' <summary>
        ''' True if either axis shows less or other than its total.
        ''' </summary>
        Public Overridable ReadOnly Property Zoomed() As Boolean
            Get
                Return Me.RangeXzoomed OrElse Me.RangeYzoomed
            End Get
        End Property
        ''' <summary>
        ''' True if either axis may zoom; frozen axes count as disabled.
        ''' </summary>
        Public Overridable ReadOnly Property ZoomEnabled() As Boolean
            Get
                Return Me.RangeXzoomEnabled OrElse Me.RangeYzoomEnabled
            End Get
        End Property

        ''' <summary>
        ''' When set, a right press restores the full totals on both axes.
        ''' </summary>
        Private _ShowTotalClipByMouseDownRight As Boolean
        Public Sub SetShowTotalClipByMouseDownRight(ByVal value As Boolean)
            Me._ShowTotalClipByMouseDownRight = value
        End Sub
        Public ReadOnly Property ShowTotalClipByMouseDownRight() As Boolean
            Get
                Return Me._ShowTotalClipByMouseDownRight
            End Get
        End Property
    End Class

End Namespace
