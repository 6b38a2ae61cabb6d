' Shows the full range of an attached zoom control and lets the user drag its zoomed area with the
' mouse. SetZoomControl stores the zoom control twice, once as the zoom interface and once as a
' Control, so the viewer can handle its Paint event. It then copies its full ranges, repaints and
' registers the viewer with it. When the zoom control paints, the viewer resyncs and repaints
' unless the paint came from the viewer's own drag. A drag runs through MouseDown, which records
' the start state, then MouseMove, which shifts the zoom ranges by the mouse offset, then MouseUp,
' which clears that state.
Imports DALDATOR.Framework.Core.Interfaces
Imports DALDATOR.Framework.Core.Interfaces.CarSystem
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Structures

Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.Interfaces.Math
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.Type
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Framework.Core.Classes
<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\Viewer16x16.png")> _
Public Class DaldatorZoomViewer
    Inherits DaldatorCarSystemControl
    Implements IZoomViewer

    ''' <summary>
    ''' _HelpControl holds the same object as _zoomControl, typed as Control, so its Paint event can
    ''' be handled through WithEvents.
    ''' </summary>
    Friend WithEvents _zoomControl As IZoomControl
    Friend WithEvents _HelpControl As Control

    ''' <summary>
    ''' Zoom ranges captured at MouseDown. MouseMove offsets these rather than the current zoom
    ''' range, so each step is measured from where the drag began.
    ''' </summary>
    Friend _RangeXzoom As RangeF
    Friend _RangeYzoom As RangeF

    ''' <summary>
    ''' _StartPoint is the mouse point at drag start, _ZoomMove is True while dragging, and
    ''' _InnerRefreshCall is True while the viewer itself refreshes the zoom control.
    ''' </summary>
    Friend _StartPoint As OsiPointF
    Friend _ZoomMove As Boolean
    Friend _InnerRefreshCall As Boolean

    ''' <summary>
    ''' When True, a drag step that would push a zoom range outside the zoom control's full range is
    ''' dropped for that axis.
    ''' </summary>
    Friend _LimitedIfMousePositionOutOfRange As Boolean

    Public Sub New()

        MyBase.New()
        CreateInstance()

    End Sub

    Public Sub New(ByVal vZoomControl As IZoomControl, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = True)

        MyBase.New()
        CreateInstance(vZoomControl, vLimitedIfMousePositionOutOfRange)

    End Sub

    ''' <summary>
    ''' An Optional Boolean defaulting to Nothing is False. With the parameterless constructor the
    ''' control is Nothing and the flag False, which equal the field defaults, so SetZoomControl
    ''' returns at its first check.
    ''' </summary>
    Private Sub CreateInstance(Optional ByVal value As IZoomControl = Nothing, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = Nothing)
        SetZoomControl(value, vLimitedIfMousePositionOutOfRange)
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing unhooks their Handles handlers before base
    ''' disposal. The IsDisposed guard makes a second Dispose do nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not IsDisposed Then

            Me._zoomControl = Nothing
            Me._HelpControl = Nothing

            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Sub SetZoomControl(ByVal value As IZoomControl, Optional ByVal vLimitedIfMousePositionOutOfRange As Boolean = True) Implements IZoomViewer.SetZoomControl

        ' Returns early when both the control and the flag are unchanged, so a repeated call
        ' causes no resync, repaint or re-registration.
        If _zoomControl Is value AndAlso vLimitedIfMousePositionOutOfRange = Me._LimitedIfMousePositionOutOfRange Then Exit Sub

        Me._zoomControl = value
        Me._HelpControl = value
        Me._LimitedIfMousePositionOutOfRange = vLimitedIfMousePositionOutOfRange
        ' Ranges are synced and the viewer repainted before the zoom control is told about this
        ' viewer.
        Me.SetStateRangeXy()
        Me.Refresh()

        If Not value Is Nothing Then

            value.SetZoomViewer(Me, True)
        End If
    End Sub

    ''' <summary>
    ''' Copies the zoom control's full X and Y range into this viewer when either one differs, and
    ''' returns True. It returns False when there is no zoom control or both ranges already match,
    ''' because Return Nothing in a Boolean function yields False.
    ''' </summary>
    Public Function SetStateRangeXy() As Boolean

        If _zoomControl Is Nothing Then
            Return False
        End If

        Dim bSate As Boolean

        ' ist schon etwas gesetzt worden
        bSate = (Not RangeX = Me._zoomControl.RangeX OrElse Not RangeY = Me._zoomControl.RangeY)

        If Not bSate Then
            Return Nothing
        End If

        ' alten zoomstatus löschen, prefix für die repaint aktion
        Me.SetRangeX(_zoomControl.RangeX)
        Me.SetRangeY(_zoomControl.RangeY)

        Return bSate
    End Function

    ''' <summary>
    ''' The default overlay is green at alpha 100 of 255, so the plot underneath stays visible. The
    ''' Using block disposes the brush after the overload returns.
    ''' </summary>
    Public Function DrawView() As Rectangle Implements IZoomViewer.DrawView

        Using brush As New SolidBrush(Color.FromArgb(100, Color.Green))

            Return DrawView(brush)
        End Using
    End Function

    Public Function FillView() As Rectangle Implements IZoomViewer.FillView

        Using brush As New SolidBrush(Color.FromArgb(100, Color.Green))

            Return FillView(brush)
        End Using
    End Function

    ''' <summary>
    ''' Needs a zoom control and throws without one. Unlike DrawView, it has no fallback and paints
    ''' through DrawZone.
    ''' </summary>
    Public Function FillView(ByVal brush As Brush) As Rectangle Implements IZoomViewer.FillView

        If _zoomControl Is Nothing Then
            Throw New ExNullParamException(GetType(DaldatorZoomControl).Name)
        End If

        Return DrawZone(_zoomControl.RangeXzoom, _zoomControl.RangeYzoom, brush)
    End Function

    ''' <summary>
    ''' With no zoom control it falls back to the viewer's own full range, so the whole plot is
    ''' covered.
    ''' </summary>
    Public Function DrawView(ByVal brush As Brush) As Rectangle Implements IZoomViewer.DrawView

        Dim rXViewRange As RangeF
        Dim rYViewRange As RangeF

        If _zoomControl Is Nothing Then

            rXViewRange = Me.RangeX
            rYViewRange = Me.RangeY

        Else

            rXViewRange = _zoomControl.RangeXzoom
            rYViewRange = _zoomControl.RangeYzoom

        End If

        ' den anzeigebereich ausfüllen
        Return Me.FillRectangle(rXViewRange, rYViewRange, brush)

    End Function

    ''' <summary>
    ''' Handles the zoom control's Paint. It is skipped while MouseMove refreshes the zoom control,
    ''' because the viewer has already repainted itself there and would otherwise resync and refresh
    ''' a second time per drag step.
    ''' </summary>
    Private Sub DaldatorZoomScrollBarX_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _HelpControl.Paint

        If Not _InnerRefreshCall Then

            Me.SetStateRangeXy()
            Me.Refresh()
        End If
    End Sub

    Private Sub DaldatorCarSystemControl1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

    ''' <summary>
    ''' Reads the shared Control.MouseButtons rather than e.Button. The Select matches only when
    ''' Left alone is held, so pressing Left together with another button starts no drag. A drag
    ''' also needs the zoom control to be zoomed.
    ''' </summary>
    Private Sub DaldatorCarSystemControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If Not _zoomControl Is Nothing Then

            Select Case MouseButtons

                Case Windows.Forms.MouseButtons.Left

                    If Not _zoomControl.Zoomed Then Exit Sub

                    ' Zoombereich kann verschoben werden
                    _ZoomMove = True

                    ' sich den start wert der range merken
                    Me._RangeXzoom = _zoomControl.RangeXzoom
                    Me._RangeYzoom = _zoomControl.RangeYzoom

                    ' erste maus position merken
                    Me._StartPoint = GetMousePoint(True, False)

            End Select
        End If
    End Sub

    Private Sub DaldatorCarSystemControl1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Not _zoomControl Is Nothing Then

            ' The cursor is reset on any release while a zoom control exists, even if no drag took
            ' place.
            Me.Cursor = Cursors.Default

            ' evtl. move of zoom befehl ausführen
            If _zoomControl.Zoomed AndAlso _ZoomMove Then

                ' jetzt kann der zoom set rangeX,y nicht aufgerufen werden
                _ZoomMove = False

                ' position resetten
                Me._RangeXzoom = Nothing
                Me._RangeYzoom = Nothing
                Me._StartPoint = Nothing

                ' draw points wieder herstellen wenn notwendig
                If TypeOf Me.ZoomControl Is IOsiControl _
                    AndAlso (CType(Me.ZoomControl, IOsiControl).SetDrawPoints_MouseMovement(False)) Then

                    ' jetzt noch einmal neu zeichnen um statist. dem carsys. zu sagen das
                    ' RangeX sich geändert hat aus drawvisiblepoint sonst kann es zu verschiebungen
                    ' kommen durch die unterschiedliche pixel berechnung
                    CType(Me.ZoomControl, ICarSystemControl).Refresh()

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' While zoomed, the cursor logic works as follows. Hovering over the zoomed area without
    ''' dragging sets a hand cursor and exits. Dragging sets a hand cursor and continues. Anything
    ''' else sets the default cursor and exits. So only an active drag reaches the range update
    ''' below.
    ''' </summary>
    Private Sub DaldatorCarSystemControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If Not _zoomControl Is Nothing Then

            Dim pAct As OsiPointF

            ' ist der zoom modus aktiv
            If _zoomControl.Zoomed Then

                ' den mauszeiger änderrn bei move über der zoom fläche
                pAct = GetMousePoint(True, False)

                If _zoomControl.Zoomed AndAlso CType(_zoomControl, ICarSystem).Contains(pAct) AndAlso Not _ZoomMove Then

                    Me.Cursor = Cursors.Hand

                    Exit Sub

                ElseIf _ZoomMove Then

                    Me.Cursor = Cursors.Hand

                ElseIf Not _ZoomMove Then

                    Me.Cursor = Cursors.Default

                    Exit Sub

                End If

                ' nur im ZoomMove modus die controlparameter ändern
                Dim iOffsetX As Integer = CInt(pAct.X - Me._StartPoint.X)
                Dim iOffsetY As Integer = CInt(pAct.Y - Me._StartPoint.Y)

                Dim RangeXmove As RangeF = New RangeF(Me._RangeXzoom.Min, Me._RangeXzoom.Max).Add(iOffsetX)
                Dim RangeYmove As RangeF = New RangeF(Me._RangeYzoom.Min, Me._RangeYzoom.Max).Add(iOffsetY)

                ' jetzt noch einmal neu zeichnen um statist. dem carsys. zu sagen das
                ' RangeX sich geändert hat aus drawvisiblepoint sonst kann es zu verschiebungen
                ' kommen durch die unterschiedliche pixel berechnung
                If TypeOf Me.ZoomControl Is IOsiControl Then

                    ' nur im verschiebemodus und nicht inderung
                    CType(Me.ZoomControl, IOsiControl).DrawPoints_MouseMovement = True
                End If

                ' position im zoomcontrol setzen. Immer zuletzt setzen, da der 
                ' zoomcontrol seinen viewer aktuallisiert und die daten 
                Dim b1 As Boolean = (Me._LimitedIfMousePositionOutOfRange AndAlso Not Me._zoomControl.RangeX.Contains(RangeXmove))
                Dim b2 As Boolean = (Me._LimitedIfMousePositionOutOfRange AndAlso Not Me._zoomControl.RangeY.Contains(RangeYmove))

                If Not b1 Then Me._zoomControl.SetRangeXzoom(RangeXmove)
                If Not b2 Then Me._zoomControl.SetRangeYzoom(RangeYmove)

                ' The viewer repaints first. The zoom control's refresh then runs with
                ' _InnerRefreshCall set, so the Paint handler above does not resync and refresh
                ' again. The flag is cleared afterwards.
                Me.Refresh()

                ' call als innercall markieren um ein repaint zu vermeiden
                Me._InnerRefreshCall = True
                CType(Me._zoomControl, ICarSystemControl).Refresh()
                Me._InnerRefreshCall = False

            End If
        End If
    End Sub

    Public ReadOnly Property ZoomControl() As IZoomControl Implements IZoomViewer.ZoomControl
        Get
            Return _zoomControl
        End Get
    End Property
End Class
End Namespace
