' Implements an axis scale strip next to the control held in _osi. Dragging on the strip shifts or
' spreads the displayed range, and clicking its top or bottom label band opens numeric editors for
' the range maximum and minimum. A drag starts in the MouseDown handler, which captures a start
' range and start value, and continues in the MouseMove handler, which turns mouse travel into a
' difference. setMouseRangeY then decides whether that difference changes the Y range, the X
' range, the X zoom window or an attached history scroll bar. Each Paint of _osi runs tryRefresh
' to pull fresh ScalingData and padding, and this control's Paint handler pushes that data into
' the base class before drawing. Hover flags set in OnMouseMove decide which editor opens on mouse
' up, and _IgnoreEvents silences the editor handlers while code changes the boxes.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Threading

Namespace DALDATOR.Framework.Core.Classes
  ''' <summary>
  ''' Abstract; the axis passed to the constructor fixes which branch of each handler applies for
  ''' the life of the instance, and only an x scale may carry a history scroll bar.
  ''' </summary>
  Public MustInherit Class DaldatorOsiScalingcore
    Inherits DaldatorCarSystemControl


#Region "scrollBarHistory"

    ''' <summary>
    ''' Optional scroll bar whose Value is moved by an x drag in history mode; it is assigned only
    ''' through SetScrollBarHistory, which enforces the axis rule.
    ''' </summary>
    WithEvents _scrollBarHistory As DaldatorOsiScrollBarHistory
    ''' <summary>
    ''' Baselines captured by setStartValues at drag start or on a mode switch; each _startValue_*
    ''' was measured against the matching _startRange_* at capture time.
    ''' </summary>
    Private _startValue_scrollBarHistory As Double
    Private _startValue_xZoom As Double
    Private _startRange_xZoom As RangeF
    Private _startValue_history As Double
    Private _startRange_history As RangeF

    ''' <summary>
    ''' Records which x drag mode moved last; setMouseRangeY compares it with the current mode and
    ''' re-captures the baselines when the mode changes, so the switch does not make the range jump.
    ''' </summary>
    Friend Enum xAction
      none
      historyMoved
      zoomMoved
    End Enum
    Private _xLastAction As xAction
    Private Sub disposeHistory()

      _scrollBarHistory = Nothing
    End Sub
    ''' <summary>
    ''' Nothing is always accepted and detaches the bar; a non-null bar on a y or z scale throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub SetScrollBarHistory(value As DaldatorOsiScrollBarHistory)
      If value IsNot Nothing Then
        If _axis <> Axis.x Then Throw New ArgumentException("History can be binded just with an X scaling")
      End If
      _scrollBarHistory = value
    End Sub
    ''' <summary>
    ''' Captures all drag baselines at the current mouse position. The order matters because
    ''' getMouseCarSystem measures the mouse against whatever _startRange holds at that moment.
    ''' First channel 0's X zoom range is used for the history value, then the osi's X zoom range
    ''' for the zoom value. Finally _startRange becomes the span of CarSysBounds and _startValue the
    ''' raw client X, which is what the MouseMove handler later subtracts from.
    ''' </summary>
    Private Sub setStartValues()

      _startRange = _osi.OsiChannel(0).RangeXzoom
      _startValue_history = getMouseCarSystem(Axis.x)
      _startRange_history = _startRange

      ' With no bar attached the scroll baseline is 0.
      If ScrollBarHistory Is Nothing Then
        _startValue_scrollBarHistory = 0
      Else
        _startValue_scrollBarHistory = ScrollBarHistory.Value
      End If

      _startRange = _osi.RangeXzoom
      _startValue_xZoom = getMouseCarSystem(Axis.x)
      _startRange_xZoom = _startRange

      _startRange = New RangeF(CarSysBounds.Left, CarSysBounds.Right)
      _startValue = PointToClient(MousePosition).X
    End Sub
    ''' <summary>
    ''' True for an x scale with an osi when either history shifting applies or the X range is
    ''' zoomed; it selects the history/zoom branch in both drag steps.
    ''' </summary>
    Private ReadOnly Property historyOrElseXzoomEnabled As Boolean
      Get
        If _osi Is Nothing Then Return False
        If _axis <> Axis.x Then Return False
        Return historyShiftingEnabled() OrElse _osi.RangeXzoomed

      End Get
    End Property
    ''' <summary>
    ''' Called without an argument, moveDiff is 0, so a zoomed X range always yields False. A
    ''' nonzero moveDiff yields True only when the zoom window cannot step further in that
    ''' direction, which lets the drag spill over into the history bar. Unzoomed, it is True
    ''' whenever bar, osi, x axis and online state are all present.
    ''' </summary>
    Private ReadOnly Property historyShiftingEnabled(Optional ByVal moveDiff As Integer = 0) As Boolean
      Get

        If _scrollBarHistory Is Nothing Then Return False
        If _osi Is Nothing Then Return False
        If _axis <> Axis.x Then Return False

        If Not _osi.IsOnline Then Return False

        If _osi.RangeXzoomed Then
          ' A nonzero value converts to True here; its sign then picks which step direction is
          ' checked.
          If moveDiff Then
            If moveDiff > 0 AndAlso Not _osi.RangeXzoomStepForwardPossible Then
              Return True
            ElseIf moveDiff < 0 AndAlso Not _osi.RangeXzoomStepBackwordPossible Then
              Return True
            End If
          End If

          Return False
        Else
          Return True
        End If
      End Get
    End Property
    ''' <summary>
    ''' The setter routes through SetScrollBarHistory, so the x-axis check applies to designer
    ''' assignments as well.
    ''' </summary>
    <DesignOnly(True)> _
    Public Property ScrollBarHistory() As DaldatorOsiScrollBarHistory
      Get
        Return _scrollBarHistory
      End Get
      Set(value As DaldatorOsiScrollBarHistory)
        SetScrollBarHistory(value)
      End Set
    End Property

#End Region
    ''' <summary>
    ''' Double-click restores the total range for this scale's axis; for z it shows the total clip.
    ''' The osi is refreshed so the plot and, through its Paint event, this scale redraw.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
      If _osi IsNot Nothing Then
        Select Case _axis
          Case Enums.Axis.x
            _osi.SetRangeXtotalClip()
          Case Enums.Axis.y
            _osi.SetRangeYtotalClip()
          Case Enums.Axis.z
            _osi.ShowTotalClip()
        End Select
        _osi.Refresh()
      End If
      MyBase.OnMouseDoubleClick(e)
    End Sub

#Region "InputTextBox"

    ''' <summary>
    ''' Two numeric editors, one for the range maximum (top) and one for the minimum (bottom); they
    ''' stay hidden until a click on a label band opens them.
    ''' </summary>
    Private WithEvents _TextBoxInput_Top, _TextBoxInput_Btm As InputTextBox
    Private Sub _TextBoxInput__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Btm._ValueChanged, _TextBoxInput_Top._ValueChanged
      If _IgnoreEvents Then Exit Sub
    End Sub
    ''' <summary>
    ''' Handles the boxes' _EditEdit event by hiding both inputs, which cancels any pending edit.
    ''' </summary>
    Private Sub _TextBoxInput__TryCanceled(ByVal sender As Object, ByVal e As InputTextBoxEditEndEventArgs) Handles _TextBoxInput_Btm._EditEdit, _TextBoxInput_Top._EditEdit
      If _IgnoreEvents Then Exit Sub
      HideInputs()
    End Sub
    ''' <summary>
    ''' Commits only when neither box still has focus, so moving focus from one box to the other
    ''' does not apply the range.
    ''' </summary>
    Private Sub _TextBoxInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Top.LostFocus, _TextBoxInput_Btm.LostFocus
      If _IgnoreEvents Then Exit Sub
      If Not _TextBoxInput_Top.Focused AndAlso Not _TextBoxInput_Btm.Focused Then
        tryAccept()
      End If
    End Sub
    Private Sub _TextBoxInput_Btm__Accepted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TextBoxInput_Top._Accepted, _TextBoxInput_Btm._Accepted
      If _IgnoreEvents Then Exit Sub
      tryAccept()
    End Sub
    ''' <summary>
    ''' Commits the pending text in both boxes with _IgnoreEvents set, so events raised by Accept do
    ''' not re-enter these handlers. It then applies both values through AcceptInputs.
    ''' </summary>
    Private Sub tryAccept()
      _IgnoreEvents = True
      With _TextBoxInput_Top
        If .AcceptRequired Then .Accept()
      End With
      With _TextBoxInput_Btm
        If .AcceptRequired Then .Accept()
      End With
      _IgnoreEvents = False
      AcceptInputs()
    End Sub
    ''' <summary>
    ''' _IgnoreEvents guards the editor and osi handlers during changes made by code. The two Shown
    ''' flags record which label band the mouse last hovered, and ToggelInput reads them.
    ''' </summary>
    Private _IgnoreEvents, _TopInputShown, _BottomInputShown As Boolean
    Private _NextFocusedTextBox As Control
#End Region

#Region "new"
    ''' <summary>
    ''' Its Height sets the height of the clickable top and bottom bands; it is read once in
    ''' newInput.
    ''' </summary>
    Private _LabelSize As Size
    Private _Visible As Boolean
    Private _toolTip As ToolTip
    ''' <summary>
    ''' Set once the drag hint tooltip has been shown, so OnMouseMove shows it once per entry into
    ''' the middle area rather than on every move.
    ''' </summary>
    Private _mouseScaleInfoShown As Boolean
    Private _EditImage As Bitmap

    ''' <summary>
    ''' Called once from the constructor. It creates the tooltip and both editors, enables both
    ''' bands and both mouse modes, then calls PerformLanguageChanged.
    ''' </summary>
    Private Sub newInput()
      _toolTip = New ToolTip
      _LabelSize = GetRangeYlabelSize(Nothing)
      _EditImage = My.Resources.Edit_8
      ctrInput()
      TopRectVisible = True
      BottomRectVisible = True
      RangeMouseAccessable = True
      RangeZoomMouseAccessable = True
      PerformLanguageChanged()
    End Sub
#End Region

#Region "reset language"
    Protected _msgScalingUpperRangeInfo As String
    Protected _msgScalingLowRangeInfo As String
    Protected _msgMouseScaleMove As String
    Protected _msgMouseScaleSpread As String

    ''' <summary>
    ''' English defaults are used unless the event carries a language; in that case each text is
    ''' looked up with its default as the fallback. The shown flags are cleared so the next hover
    ''' displays the new wording.
    ''' </summary>
    Private Sub Me__LanguageChanged(ByVal sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
      _msgScalingUpperRangeInfo = "Click to set new maximum scale"
      _msgScalingLowRangeInfo = "Click to set new minimum scale"
      _msgMouseScaleMove = "Use Mouse+Left to shift the minimum and maximum scale"
      _msgMouseScaleSpread = "Use Mouse+Left+Ctrl to spread or shrink minimum or maximum scale"

      If e.Language IsNot Nothing Then
        _msgScalingUpperRangeInfo = e.Language.[Get](Translate.ScalingUpperRangeInfo, _msgScalingUpperRangeInfo)
        _msgScalingLowRangeInfo = e.Language.[Get](Translate.ScalingLowRangeInfo, _msgScalingLowRangeInfo)
        _msgMouseScaleMove = e.Language.[Get](Translate.MouseScaleMove, _msgMouseScaleMove)
        _msgMouseScaleSpread = e.Language.[Get](Translate.MouseScaleSpread, _msgMouseScaleSpread)
      End If

      _TopInputShown = False
      _BottomInputShown = False
      _mouseScaleInfoShown = False
    End Sub
#End Region

#Region "draw"
    ''' <summary>
    ''' Both overrides draw the scale through the base class and then overlay the edit icons on the
    ''' visible label bands.
    ''' </summary>
    Public Overrides Sub DrawScalingY(foreColor As Color, backColor As Color,
                                      Optional grids() As Double = Nothing, Optional tickOption As ScalingTickOption = ScalingTickOption.options,
                                      Optional vTextAlign As ContentAlignment = ContentAlignment.MiddleCenter)
      MyBase.DrawScalingY(foreColor, backColor, grids, tickOption, vTextAlign)
      drawEditImages()
    End Sub
    Public Overrides Sub DrawScalingX(foreColor As Color, backColor As Color,
                                      Optional grids() As Double = Nothing, Optional tickOption As ScalingTickOption = ScalingTickOption.options,
                                      Optional vTextAlign As ContentAlignment = ContentAlignment.MiddleCenter)
      MyBase.DrawScalingX(foreColor, backColor, grids, tickOption, vTextAlign)
      drawEditImages()
    End Sub
    ''' <summary>
    ''' Icons are skipped while CopyingClip is set and when the range spans less than 1. With Unique
    ''' none the icon is right-aligned: a band 49 wide and an image W wide put it at x = 49 - W - 2.
    ''' In every other case it sits at the band's top-left corner plus (2, 4).
    ''' </summary>
    Private Sub drawEditImages()

      If CopyingClip Then Exit Sub
      If _scalingData.Range.Diff < 1 Then Exit Sub

      Dim rTop As Rectangle = TopRect()
      Dim rBottom As Rectangle = BottomRect()

      Dim edgeDis As New Point(2, 4)

      Select Case Unique
        Case Enums.UniqueState.none
          If TopRectVisible Then
            g.DrawImage(_EditImage, New Point(rTop.Width - _EditImage.Width - edgeDis.X, rTop.Location.Y + edgeDis.Y))
          End If
          If BottomRectVisible Then
            g.DrawImage(_EditImage, New Point(rBottom.Width - _EditImage.Width - edgeDis.X, rBottom.Location.Y + edgeDis.Y))
          End If
        Case Else
          If TopRectVisible Then
            g.DrawImage(_EditImage, rTop.Location + edgeDis)
          End If
          If BottomRectVisible Then
            g.DrawImage(_EditImage, rBottom.Location + edgeDis)
          End If
      End Select

    End Sub
#End Region

#Region "mouse move"
    ''' <summary>
    ''' The base call raises MouseMove first, so the drag handler has already run. Over a visible
    ''' band the cursor becomes a hand and that band's hint is shown once. Elsewhere the cursor
    ''' resets unless the left button is held. When zoomed on this axis with Ctrl access, only the
    ''' move hint is shown. With both accesses, move and spread hints are shown together. Ctrl
    ''' access alone shows an empty tip, and plain access alone shows none.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseMove(e)
      Dim labelSize As Size = GetRangeYlabelSize(Nothing)
      Dim mousePos As Point = PointToClient(MousePosition)

      Using g As Graphics = Me.CreateGraphics()

        Using br As New SolidBrush(Color.FromArgb(100, _scalingData.ForeColor))
          If TopRect.Contains(mousePos) Then
            Me.Cursor = Cursors.Hand
            If Not _TopInputShown Then
              _TopInputShown = True
              _toolTip.Hide(Me)
              If Not String.IsNullOrEmpty(_msgScalingUpperRangeInfo) AndAlso TopRectVisible Then
                _toolTip.Show(_msgScalingUpperRangeInfo, Me)
              End If
            End If
            _mouseScaleInfoShown = False
            _BottomInputShown = False
          Else
            If BottomRect.Contains(mousePos) Then
              Me.Cursor = Cursors.Hand
              If Not _BottomInputShown Then
                _BottomInputShown = True
                _toolTip.Hide(Me)
                If Not String.IsNullOrEmpty(_msgScalingLowRangeInfo) AndAlso BottomRectVisible Then
                  _toolTip.Show(_msgScalingLowRangeInfo, Me)
                End If
              End If
              _mouseScaleInfoShown = False
              _TopInputShown = False
            Else

              If MouseButtons <> Windows.Forms.MouseButtons.Left Then
                Me.Cursor = Cursors.Default
              End If
              If _mouseScaleInfoShown = False Then
                _mouseScaleInfoShown = True
                _toolTip.Hide(Me)
                Dim rMouse As Boolean = RangeMouseAccessable
                Dim rMouseWithCtrl As Boolean = RangeZoomMouseAccessable
                If rMouse OrElse rMouseWithCtrl Then
                  If rMouseWithCtrl AndAlso _axis = Axis.x AndAlso _osi IsNot Nothing AndAlso _osi.RangeXzoomed Then
                    _toolTip.Show(_msgMouseScaleMove, Me)
                  ElseIf rMouseWithCtrl AndAlso _axis = Axis.y AndAlso _osi IsNot Nothing AndAlso _osi.RangeYzoomed Then
                    _toolTip.Show(_msgMouseScaleMove, Me)
                  ElseIf Not rMouse Then
                    _toolTip.Show(String.Empty, Me)
                  ElseIf rMouse Then
                    If rMouseWithCtrl Then
                      _toolTip.Show(_msgMouseScaleMove & vbNewLine & _msgMouseScaleSpread, Me)
                    End If
                  End If
                End If
              End If
              _BottomInputShown = False
              _TopInputShown = False
            End If
          End If

        End Using
      End Using
    End Sub
#End Region

#Region "mouse leave"
    ''' <summary>
    ''' Clears all hover flags so that re-entering the control shows the right hint again.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As System.EventArgs)
      MyBase.OnMouseLeave(e)
      _BottomInputShown = False
      _TopInputShown = False
      _mouseScaleInfoShown = False
      _toolTip.Hide(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Returns an empty rectangle when hidden, so Contains never matches. For example, CarSysBounds
    ''' (0,0,50,200) with a label height of 15 gives a top band of (1,1,49,15) and a bottom band of
    ''' (1,185,49,15).
    ''' </summary>
    Private ReadOnly Property TopRect() As Rectangle
      Get
        If Not TopRectVisible Then Return Nothing

        Dim r As Rectangle = CarSysBounds
        Return New Rectangle(1 + r.Left,
                             1 + r.Top,
                             r.Width - 1,
                             _LabelSize.Height)
      End Get
    End Property
    Private ReadOnly Property BottomRect() As Rectangle
      Get
        If Not BottomRectVisible Then Return Nothing

        Dim r As Rectangle = CarSysBounds

        Return New Rectangle(1 + r.Left,
                             r.Bottom - _LabelSize.Height,
                             r.Width - 1,
                             _LabelSize.Height)
      End Get
    End Property

    Private _topRectVisible As Boolean
    Public Property TopRectVisible() As Boolean
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _topRectVisible
      End Get
      Set(value As Boolean)
        If _topRectVisible <> value Then
          _topRectVisible = value
        End If
      End Set
    End Property
    Private _bottomRectVisible As Boolean
    Public Property BottomRectVisible() As Boolean
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _bottomRectVisible
      End Get
      Set(value As Boolean)
        If _bottomRectVisible <> value Then
          _bottomRectVisible = value
        End If
      End Set
    End Property
    Private _rangeMouseAccessable As Boolean
    ''' <summary>
    ''' Reads True while history shifting applies, whatever was set, so an online, unzoomed x scale
    ''' with a bar stays draggable.
    ''' </summary>
    Public Property RangeMouseAccessable As Boolean
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _rangeMouseAccessable OrElse historyShiftingEnabled()
      End Get
      Set(value As Boolean)
        If _rangeMouseAccessable <> value Then
          _rangeMouseAccessable = value
        End If
      End Set
    End Property
    Private _rangeZoomMouseAccessable As Boolean
    ''' <summary>
    ''' Governs drags while this scale's axis is zoomed (see IsMouseAccessable) and selects which
    ''' tooltip text is shown.
    ''' </summary>
    Public Property RangeZoomMouseAccessable As Boolean
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _rangeZoomMouseAccessable
      End Get
      Set(value As Boolean)
        If _rangeZoomMouseAccessable <> value Then
          _rangeZoomMouseAccessable = value
        End If
      End Set
    End Property


#Region "mouse hit map"
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseWheel(e)
    End Sub
#End Region

#Region "mouseScale --X--"

    ''' <summary>
    ''' Client position at mouse down. A MouseMove at the same spot does nothing, and ShowInputs
    ''' opens an editor only if the release happens at this spot, so a drag never opens one.
    ''' </summary>
    Private _mouseDownMousPosition As Point

    ''' <summary>
    ''' Captures the drag baseline. For y, the start range is the osi's Y zoom when zoomed and
    ''' otherwise the selected channel's Y range; the start value is the mouse position in those
    ''' units. For x in history/zoom mode, setStartValues captures everything; otherwise the
    ''' selected channel's X range is used. The handler exits before setting _mouseScalingRunning
    ''' when there is no osi, an editor is open, access is off or no channel is selected.
    ''' </summary>
    Private Sub DaldatorOsiScalingY_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
      ' Recorded before any exit so ShowInputs can compare against it even when no drag starts.
      _mouseDownMousPosition = PointToClient(MousePosition)
      If _osi Is Nothing Then Exit Sub
      If IsInputTexoBoxShown Then Exit Sub
      If Not IsMouseAccessable() Then Exit Sub

      Select Case _axis
        Case Axis.y
          If _osi.RangeYzoomed Then
            _startRange = _osi.RangeYzoom
          Else
            If _osi.SelectedChannel(Unique) Is Nothing Then Exit Sub
            _startRange = _osi.SelectedChannel(Unique).RangeYzoom
          End If

          _startValue = getMouseCarSystem(Axis.y)

        Case Axis.x
          If historyOrElseXzoomEnabled Then
            setStartValues()
          Else
            If _osi.SelectedChannel(Unique) Is Nothing Then Exit Sub

            _startRange = _osi.SelectedChannel(Unique).RangeX
            _startValue = getMouseCarSystem(Axis.x)

          End If
      End Select

      Me.Cursor = Cursors.Hand
      _mouseScalingRunning = True
    End Sub

    ''' <summary>
    ''' Releasing the left button outside this control ends the drag here instead of in MouseUp. The
    ''' difference is the start value minus the current value, both measured against _startRange; a
    ''' start of 40 and a current value of 30 give 10.
    ''' </summary>
    Private Sub DaldatorOsiScalingY_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

      If _osi Is Nothing OrElse Not _mouseScalingRunning Then Exit Sub
      If MouseButtons <> Windows.Forms.MouseButtons.Left Then
        setMouseScalingEnd()
        Exit Sub
      End If

      If Not mouseEnabled Then Exit Sub

      If _mouseDownMousPosition = PointToClient(MousePosition) Then Exit Sub

      Dim diff As Double = _startValue - getMouseCarSystem(_axis)
      setMouseRange__X__Y(_startRange, diff)
    End Sub

    ''' <summary>
    ''' Outside history/zoom mode, holding Ctrl on an unzoomed axis spreads one end of the range,
    ''' and otherwise the whole range shifts by moveDiff. The end is chosen by which half of
    ''' _startRange the start value lay in. With a range of 0..100 (middle 50), a start of 80 and a
    ''' diff of 10, Max becomes 110; a start of 20 instead moves Min to 10. A reversed range swaps
    ''' the ends. Exactly on the middle, a negative diff moves Max and a positive one moves Min. In
    ''' history/zoom mode the range is left for setMouseRangeY to pick.
    ''' </summary>
    Private Sub setMouseRange__X__Y(startRange As RangeF, moveDiff As Double)

      Dim newRange As RangeF = startRange

      Dim invert As Double
      invert = 1

      If Not historyOrElseXzoomEnabled Then
        If (Not (_axis = Axis.x AndAlso _osi.RangeXzoomed)) AndAlso
            (Not (_axis = Axis.y AndAlso _osi.RangeYzoomed)) AndAlso
              ModifierKeys = Keys.Control Then
          Dim middle As Double = _startRange.Min + (_startRange.Diff / 2)
          Dim value As Double = _startValue * invert

          If value > middle * invert Then
            If _startRange.Diff >= 0 Then
              newRange.Max += moveDiff
            ElseIf _startRange.Diff < 0 Then
              newRange.Min += moveDiff
            End If
          ElseIf value < middle * invert Then
            If _startRange.Diff >= 0 Then
              newRange.Min += moveDiff
            ElseIf _startRange.Diff < 0 Then
              newRange.Max += moveDiff
            End If
          Else
            Select Case moveDiff
              Case Is < 0
                newRange.Max += moveDiff
              Case Is > 0
                newRange.Min += moveDiff
            End Select
          End If

        Else
          newRange.Shift(moveDiff)
        End If
      End If


      setMouseRangeY(newRange, moveDiff)

    End Sub
    ''' <summary>
    ''' Applies a proposed range and refreshes the osi only when a setter reports a change. Ranges
    ''' narrower than 2 units are dropped, so a spread cannot shrink the scale to almost nothing.
    ''' </summary>
    Private Sub setMouseRangeY(newRange As RangeF, moveDiff As Single)
      If Not mouseEnabled Then Exit Sub
      If Math.Abs(newRange.Diff) < 2.0 Then Exit Sub

      Dim setOk As Boolean = False

      Select Case _axis
        Case Axis.y
          ' When the zoomed Y range would leave RangeY, the baseline is re-captured at the current
          ' zoom and mouse position. Further movement then starts from the limit instead of piling
          ' up beyond it.
          If _osi.RangeYzoomed Then
            If _osi.RangeY.Contains(newRange) Then
              setOk = _osi.SetRangeYzoom(newRange)
            Else
              _startRange = _osi.RangeYzoom
              _startValue = getMouseCarSystem(Axis.y)
            End If
          Else
            setOk = _osi.SetRangeY(newRange, Unique)
          End If
        Case Axis.x
          Dim xZoomEnabled As Boolean = False
          Dim xZoom As Boolean = False

          ' Chooses the mode. A zoomed, online osi zooms unless the zoom cannot step further in
          ' the drag direction, in which case the history bar moves. A zoomed, offline osi always
          ' zooms. Unzoomed with history shifting, the bar moves. newRange becomes the matching
          ' baseline range.
          If historyOrElseXzoomEnabled Then
            Dim newDiff As Double

            If _osi.RangeXzoomed Then
              Select Case _osi.IsOnline

                Case True
                  If moveDiff > 0 AndAlso Not _osi.RangeXzoomStepForwardPossible Then
                    newRange = _startRange_history
                    xZoomEnabled = True
                    xZoom = False
                  ElseIf moveDiff < 0 AndAlso Not _osi.RangeXzoomStepBackwordPossible Then
                    newRange = _startRange_history
                    xZoomEnabled = True
                    xZoom = False
                  Else
                    newRange = _startRange_xZoom
                    xZoomEnabled = False
                    xZoom = True
                  End If

                Case False
                  newRange = _startRange_xZoom
                  xZoomEnabled = False
                  xZoom = True
              End Select

            Else
              If historyShiftingEnabled() Then
                newRange = _startRange_history
                xZoomEnabled = True
                xZoom = False
              End If
            End If


            ' On a mode switch the baselines are re-captured at the current mouse position and
            ' moveDiff is reset to 0, so the new mode starts without a jump.
            If _xLastAction = xAction.zoomMoved AndAlso xZoomEnabled Then
              moveDiff = 0
              setStartValues()

            ElseIf _xLastAction = xAction.historyMoved AndAlso xZoom Then
              moveDiff = 0
              setStartValues()
            End If

            ' Converts moveDiff, measured against the CarSysBounds span that setStartValues leaves
            ' in _startRange, through LinearEq.GetY with a 0-based range as wide as newRange. The
            ' result shifts newRange and replaces moveDiff for the scroll bar step.
            newDiff = New LinearEq().GetY(moveDiff, _startRange, New RangeF(0, newRange.Diff))

            newRange.Shift(newDiff)

            moveDiff = newDiff

            If xZoom Then
              _xLastAction = xAction.zoomMoved
            ElseIf xZoomEnabled Then
              _xLastAction = xAction.historyMoved
            End If


          ElseIf Not historyShiftingEnabled() Then
            xZoom = _osi.RangeXzoomed
            If Not xZoom Then
              setOk = OsiControl.SetRangeX(newRange)
            End If
          End If

          ' Pulls a zoom window that left the total X range back inside without changing its
          ' width. With a total of 0..1000, a window of -20..180 shifts by 20 to 0..200, and
          ' 900..1050 shifts by -50. Only an ascending total range is clamped; if the window still
          ' does not fit, the baseline is re-captured instead.
          If xZoom Then
            Dim totalX As RangeF = _osi.RangeX
            Dim shift As Double = 0
            Dim diffX As Double = totalX.Diff

            If diffX >= 0 Then
              If newRange.Min < totalX.Min Then
                shift = totalX.Min - newRange.Min
              ElseIf newRange.Max > totalX.Max Then
                shift = totalX.Max - newRange.Max
              End If
            End If

            If shift <> 0 Then
              newRange.Shift(shift)
            End If

            If totalX.Contains(newRange) Then
              ' Set while dragging; setMouseScalingEnd clears it and refreshes when that call
              ' returns True.
              _osi.DrawPoints_MouseMovement = True
              setOk = _osi.SetRangeXzoom(newRange)
            Else
              _startRange = OsiControl.RangeXzoom
              _startValue = getMouseCarSystem(Axis.x)
            End If

          ElseIf xZoomEnabled Then
            If ScrollBarHistory Is Nothing Then Exit Sub
            If Not ScrollBarHistory.Enabled Then Exit Sub


            moveDiff *= -1

            Dim max As Integer = ScrollbarEx.GetValueMax(ScrollBarHistory)
            Dim min As Integer = ScrollbarEx.GetValueMin(ScrollBarHistory)
            Dim value As Double = _startValue_scrollBarHistory - moveDiff

            If moveDiff > 0 AndAlso value < 0 Then
              value = 0
            End If

            If value > max Then
              value = max
            End If

            Dim r As New RangeF(min, max)

            If r.Contains(value) Then
              Try

                setOk = CInt(ScrollBarHistory.Value) <> value
                ScrollBarHistory.Value = value

              Catch ex As Exception
                MsgBox(String.Concat(ex.Message, vbNewLine, vbNewLine, "Mouse function on this control will be disabled for the history"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                SetScrollBarHistory(Nothing)

                Exit Sub
              End Try
            End If
          End If

      End Select

      If setOk Then
        _osi.Refresh()
      End If

    End Sub
    ''' <summary>
    ''' Ends the drag on any button release.
    ''' </summary>
    Private Sub DaldatorOsiScalingY_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
      If _osi IsNot Nothing Then
        setMouseScalingEnd()
      End If
    End Sub
    ''' <summary>
    ''' Converts the mouse client position into a value on _startRange across CarSysBounds through
    ''' the Renderer. It returns 0 without a selected channel and for z.
    ''' </summary>
    Private Function getMouseCarSystem(ByVal axis As Axis) As Double
      If Not mouseEnabled Then Return 0.0
      Select Case axis
        Case Axis.x
          Return Renderer.GetCarSysX(CarSysBounds, _startRange, PointToClient(MousePosition).X, False)
        Case Axis.y
          Return Renderer.GetCarSysY(CarSysBounds, _startRange, PointToClient(MousePosition).Y, False)
      End Select
      Return 0.0
    End Function
    ''' <summary>
    ''' Stops the drag and restores the default cursor. The osi is refreshed only when clearing the
    ''' mouse-movement drawing mode returns True.
    ''' </summary>
    Private Sub setMouseScalingEnd()

      If _osi Is Nothing Then Exit Sub

      _mouseScalingRunning = False

      Me.Cursor = Cursors.Default
      'if its small valued fake changes
      If _osi.SetDrawPoints_MouseMovement(False) Then
        _osi.Refresh()
      End If
    End Sub
    ''' <summary>
    ''' True only with an osi and a selected channel for this scale's Unique; it gates both drag
    ''' steps and all mouse value reads.
    ''' </summary>
    Private ReadOnly Property mouseEnabled As Boolean
      Get
        If OsiControl Is Nothing Then Return False

        If OsiControl.SelectedChannel(Unique) Is Nothing Then Return False

        Return True
      End Get
    End Property
    ''' <summary>
    ''' _startValue is the mouse value at drag start measured against _startRange. Both are
    ''' re-captured when a move runs into a limit or the x mode changes.
    ''' </summary>
    Private _startValue As Single
    Private _startRange As RangeF
    ''' <summary>
    ''' True between an accepted MouseDown and setMouseScalingEnd; the MouseMove handler does
    ''' nothing otherwise.
    ''' </summary>
    Friend _mouseScalingRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function IsMouseAccessable() As Boolean
      Select Case _axis
        Case Axis.y
          If _osi.RangeYzoomed Then
            If Not RangeZoomMouseAccessable Then Return False
          Else
            If Not RangeMouseAccessable Then Return False
          End If
        Case Axis.x
          If _osi.RangeXzoomed Then
            If Not RangeZoomMouseAccessable Then Return False
          Else
            If Not RangeMouseAccessable Then Return False
          End If
      End Select

      Return True
    End Function
#End Region

#Region "inputs"

    ''' <summary>
    ''' Builds both editors hidden and numeric, committing on Enter and cancelling on Escape, and
    ''' adds them as child controls; ShowInputs later undocks and positions them.
    ''' </summary>
    Sub ctrInput()
      'Text box Time or value 
      _TextBoxInput_Top = New InputTextBox
      _TextBoxInput_Btm = New InputTextBox

      With _TextBoxInput_Top
        .SetInputMode(TextBoxInputMode.numeric)
        .Dock = DockStyle.Top
        .Visible = False
        .TextAlign = HorizontalAlignment.Center
        .SetShowToolTip(False)
        .AcceptOnEnter = True
        .CancelOnEscape = True
      End With

      With _TextBoxInput_Btm
        .SetInputMode(TextBoxInputMode.numeric)
        .Dock = DockStyle.Bottom
        .Visible = False
        .TextAlign = HorizontalAlignment.Center
        .SetShowToolTip(False)
        .AcceptOnEnter = True
        .CancelOnEscape = True
      End With

      Me.Controls.Add(_TextBoxInput_Top)
      Me.Controls.Add(_TextBoxInput_Btm)
    End Sub

    ''' <summary>
    ''' Disposes the editors and the tooltip along with this control and clears the fields.
    ''' </summary>
    Private Sub OsiScalingInput_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

      If _TextBoxInput_Top IsNot Nothing Then
        _TextBoxInput_Top.Dispose()
        _TextBoxInput_Top = Nothing
      End If
      If _TextBoxInput_Btm IsNot Nothing Then
        _TextBoxInput_Btm.Dispose()
        _TextBoxInput_Btm = Nothing
      End If
      If _toolTip IsNot Nothing Then
        _toolTip.Dispose()
        _toolTip = Nothing
      End If
    End Sub
    ''' <summary>
    ''' When the selected channel or the zoom changes while an editor is open, the values shown no
    ''' longer match, so the editors are hidden. Queuing on the thread pool runs HideInputs later on
    ''' another thread, where it marshals back to the UI thread through Invoke.
    ''' </summary>
    Private Sub _osi__SelectedChannelChanged(sender As Object, e As EventArgs) Handles _osi._SelectedChannelChanged, _osi._ZoomRangeChanged

      If Not IsInputTexoBoxShown Then Exit Sub
      If _IgnoreEvents Then Exit Sub
      ThreadPool.QueueUserWorkItem(Sub() HideInputs())
    End Sub
    Protected Overrides Sub OnClick(e As EventArgs)
      MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' The base call raises MouseUp first, which ends any drag, before the hover flags decide which
    ''' editor opens. A click away from both bands hides them.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseUp(e)
      'toggle input controls
      ToggelInput()
    End Sub
    Private Sub ToggelInput()
      If _osi Is Nothing Then
        Exit Sub
      End If

      If _osi.OsiChannels Is Nothing OrElse _osi.OsiChannels.Count = 0 Then Exit Sub

      If IsInputTop Then
        ShowInputs(_TextBoxInput_Top)
      ElseIf IsInputBottom Then
        ShowInputs(_TextBoxInput_Btm)
      Else
        HideInputs()
      End If

      Refresh()
    End Sub

    ''' <summary>
    ''' Opens both editors at once with _IgnoreEvents set, fills them from the selected channel's
    ''' max and min on this axis, and focuses the one clicked. It does nothing if the mouse moved
    ''' since mouse down. The Finally block clears _IgnoreEvents on every exit.
    ''' </summary>
    Private Sub ShowInputs(ByVal selectedInput As TextBox)

      Dim channel As IOsiChannel = Nothing

      Try
        _IgnoreEvents = True
        If _osi Is Nothing Then Exit Sub
        If _osi.OsiChannels Is Nothing Then Exit Sub
        If _osi.OsiChannels.Count = 0 Then Exit Sub
        If _mouseDownMousPosition <> PointToClient(MousePosition) Then Exit Sub

        channel = OsiControl.SelectedChannel(Unique)

        If channel Is Nothing Then Exit Sub

        'TOP- als top und selected TE-Bereich
        With _TextBoxInput_Top
          ' Docking is cleared so the explicit Location and Width take effect.
          .Dock = DockStyle.None
          .Location = New Point(_TextBoxInput_Btm.Location.X, CarSysBounds.Top)
          .Width = Me.Width
          .SetValue(IIf(_axis = Axis.x, channel.RangeX.Max, channel.RangeY.Max))
          .ForeColor = Color.White
          ' Black on an x scale and the channel's pen colour on a y scale.
          .BackColor = IIf(_axis = Axis.x, Color.Black, channel.Pen.Color)

          .Font = Font
          .BorderStyle = BorderStyle.FixedSingle
          .Visible = True
        End With


        'Btm - als bottom und selected TE-Bereich
        With _TextBoxInput_Btm
          .Dock = DockStyle.None
          ' Places the box so its bottom edge lies one pixel below CarSysBounds.Bottom.
          .Location = New Point(_TextBoxInput_Btm.Location.X, CarSysBounds.Bottom - .Height + 1)
          .Width = Me.Width
          .SetValue(IIf(_axis = Axis.x, channel.RangeX.Min, channel.RangeY.Min))
          .ForeColor = Color.White
          .BackColor = IIf(_axis = Axis.x, Color.Black, channel.Pen.Color)
          .Font = Font
          .BorderStyle = BorderStyle.FixedSingle
          .Visible = True
        End With

        selectedInput.Select()

      Finally
        channel = Nothing
        _IgnoreEvents = False
      End Try

    End Sub
    ''' <summary>
    ''' Reads both values before HideInputs, which cancels any edit still pending. It builds the
    ''' range with the bottom box as Min and the top box as Max and applies it to this axis, per
    ''' Unique for y.
    ''' </summary>
    Private Sub AcceptInputs()

      If _osi Is Nothing Then Exit Sub
      If _osi.OsiChannels Is Nothing Then Exit Sub
      If _osi.OsiChannels.Count = 0 Then Exit Sub

      Dim rangeNew As New RangeF(_TextBoxInput_Btm.Value, _TextBoxInput_Top.Value)

      HideInputs()

      Select Case _axis
        Case Axis.x
          _osi.SetRangeX(rangeNew)

        Case Axis.y
          _osi.SetRangeY(rangeNew, Unique)
      End Select

      _osi.Refresh()

    End Sub
    ''' <summary>
    ''' Callable from any thread. Off the UI thread it returns if the control is hidden or detached,
    ''' and otherwise re-invokes itself through Invoke, handing exceptions to
    ''' Basics.HandleException. On the UI thread it cancels pending edits with _IgnoreEvents set and
    ''' hides both boxes.
    ''' </summary>
    Private Sub HideInputs()

      If InvokeRequired Then
        Try
          If Not Visible Then Exit Sub
          If Parent Is Nothing Then Exit Sub
          Invoke(New ThreadStart(AddressOf HideInputs))
        Catch ex As Exception
          Basics.HandleException(Me, ex)
          'the osi or its parent may already be disposed while a text box changes its value or loses its focus
        End Try
      Else
        _IgnoreEvents = True
        With _TextBoxInput_Top
          If .AcceptRequired Then .Cancel()
        End With
        With _TextBoxInput_Btm
          If .AcceptRequired Then .Cancel()
        End With

        _TextBoxInput_Top.Visible = False
        _TextBoxInput_Btm.Visible = False

        _IgnoreEvents = False
      End If

    End Sub
    Private ReadOnly Property IsInputTop() As Boolean
      Get
        Return _TopInputShown
      End Get
    End Property
    Private ReadOnly Property IsInputBottom() As Boolean
      Get
        Return _BottomInputShown
      End Get
    End Property
    ''' <summary>
    ''' True if either editor is visible; MouseDown refuses to start a drag while it is.
    ''' </summary>
    Private ReadOnly Property IsInputTexoBoxShown As Boolean
      Get
        If _TextBoxInput_Top Is Nothing Then Return False
        If _TextBoxInput_Btm Is Nothing Then Return False

        If _TextBoxInput_Top.Visible Then Return True
        If _TextBoxInput_Btm.Visible Then Return True
        Return False
      End Get
    End Property

#End Region


#Region "osi"
    ''' <summary>
    ''' Supplies ranges, channels and paint events; assigned through SetOsiControl and released on
    ''' dispose.
    ''' </summary>
    WithEvents _osi As ImpacosiControl

    ''' <summary>
    ''' Fixes the axis; x also sets centred labels and option ticks. _ScalingData_IsEmpty stays True
    ''' until GetScalingData first succeeds, so Paint draws nothing before then.
    ''' </summary>
    Public Sub New(ByVal axis As Axis)
      MyBase.New()
      DoubleBuffered = True

      _axis = axis

      Select Case axis
        Case Axis.x
          SetRangeXtextAlign(ContentAlignment.MiddleCenter)
          SetRangeXticksOption(ScalingTickOption.options)
        Case Enums.Axis.y
      End Select

      _ScalingData_IsEmpty = True
      SetShadowSelectedChannel(True)
      newInput()

    End Sub
    Private Sub DaldatorScalingXControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      _osi = Nothing
      disposeHistory()
    End Sub
    Private Sub _osi__RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles _osi._RangeTotalChanged

    End Sub
    ''' <summary>
    ''' Refreshes an x scale when the osi opens; other axes ignore the event.
    ''' </summary>
    Private Sub _osi__Opened(sender As Object, e As EventArgs) Handles _osi._Opened
      If _axis <> Axis.x Then Exit Sub

      Dim displayFormat As RxdisplayFormat = _osi.RangeXdisplayFormat

      tryRefresh()
    End Sub

    ''' <summary>
    ''' Each repaint of the osi re-syncs this scale through tryRefresh.
    ''' </summary>
    Private Sub _osi_Paint(sender As Object, e As EventArgs) Handles _osi.Paint
      tryRefresh()
    End Sub
    ''' <summary>
    ''' Repaints only when the scaling data differs from the cached copy or the padding had to
    ''' change, so osi repaints with unchanged data leave this scale alone.
    ''' </summary>
    Private Sub tryRefresh()
      Dim newScalingData As ScalingData = GetScalingData()

      If _scalingData = newScalingData Then
        If syncCarSysPadding() Then
          Refresh()
        End If
      Else
        _scalingData = newScalingData
        syncCarSysPadding()
        Refresh()
      End If

    End Sub
    ''' <summary>
    ''' Mirrors the osi's plot padding along this scale's axis, plus one pixel. Osi padding with
    ''' left 40 and right 10 yields an x padding of (41, 0, 11, 0). Returns True only when the
    ''' padding actually changed.
    ''' </summary>
    Private Function syncCarSysPadding() As Boolean
      'align scrollbar to carSystem padding
      Dim newPadding As Padding

      Select Case _axis
        Case Enums.Axis.x
          newPadding = New Padding(_osi.CarSysPadding.Left + 1, 0, _osi.CarSysPadding.Right + 1, 0)
        Case Enums.Axis.y
          newPadding = New Padding(0, _osi.CarSysPadding.Top + 1, 0, _osi.CarSysPadding.Bottom + 1)
        Case Enums.Axis.z
      End Select


      If CarSysPadding <> newPadding Then
        SetCarSysPadding(newPadding)

        Return True
      End If

      Return False
    End Function

    ''' <summary>
    ''' Pushes the cached ScalingData into the base class's range, unit and grid settings, then
    ''' draws. Counted x data uses DateTime.MinValue as its start date and draws over a faint black
    ''' background. Other x data gets the BackColor gradient when shadowing is on and CopyingClip is
    ''' off.
    ''' </summary>
    Private Sub DaldatorScalingcore_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
      If Not Me.Visible OrElse _osi Is Nothing Then Exit Sub

      If _ScalingData_IsEmpty Then
        Exit Sub
      End If
      Select Case _axis
        Case Enums.Axis.x
          SetRangeX(_scalingData.RangeZoom)
          SetRangeXunit(_scalingData.Unit)
          SetRangeXgridCount(_scalingData.GridCount)
          SetRangeXgridUserStep(_scalingData.GridUserStep)
          SetRangeXgridAuto(_osi IsNot Nothing AndAlso _osi.RangeXgridAuto)
          If _scalingData.Counted Then
            SetRangeXstartDate(DateTime.MinValue)
          Else
            SetRangeXstartDate(_scalingData.StartDate)
          End If
          RangeXdisplayFormat = _osi.RangeXdisplayFormat


          If _scalingData.Counted Then
            If CopyingClip Then
              DrawScalingX(Color.Black, Color.Transparent,, RangeXticksOption, RangeXtextAlign)
            Else
              DrawScalingX(Color.Black, Color.FromArgb(10, Color.Black),, RangeXticksOption, RangeXtextAlign)
            End If

          Else
            If CopyingClip OrElse Not ShadowSelectedChannel Then
              DrawScalingX(Color.Black, Color.Transparent,, RangeXticksOption, RangeXtextAlign)
            Else
              DrawBackColor(_axis, e, BackColor)

              DrawScalingX(Color.Black, Color.Transparent,, RangeXticksOption, RangeXtextAlign)
            End If

          End If
        Case Enums.Axis.y


          ' A y scale bound to a Unique side with no channels shows only a tinted background.
          If Unique <> UniqueState.none AndAlso _osi.OsiChannelCount(Unique) = 0 Then
            DrawBackColor(_axis, e, Color.FromArgb(30, _scalingData.ForeColor))

          Else
            RangeYdisplayFormat = _osi.RangeYdisplayFormat

            SetRangeY(_scalingData.RangeZoom)
            SetRangeYunit(_scalingData.Unit)
            SetRangeYgridCount(_scalingData.GridCount)
            SetRangeYgridUserStep(_scalingData.GridUserStep)

            Dim tickOption As ScalingTickOption
            ' The higher-side scale keeps big ticks; all others use the default tick options.
            If Unique = UniqueState.higher Then
              tickOption = ScalingTickOption.keepBig
            Else
              tickOption = ScalingTickOption.options
            End If

            If CopyingClip OrElse Not ShadowSelectedChannel Then
              DrawScalingY(_scalingData.ForeColor, Color.Transparent,, tickOption, ContentAlignment.MiddleCenter)
            Else
              ' The tint marks a scale whose selected channel is among the osi's channels;
              ' otherwise the plain BackColor gradient is drawn.
              If _osi.OsiChannels.Contains(_osi.SelectedChannel(Unique)) Then
                DrawBackColor(_axis, e, Color.FromArgb(30, _scalingData.ForeColor))
              Else
                DrawBackColor(_axis, e, BackColor)
              End If
              DrawScalingY(_scalingData.ForeColor, Color.Transparent,, tickOption, ContentAlignment.MiddleCenter)
            End If
          End If
      End Select


    End Sub


    Friend _ShadowSelectedChannel As Boolean

    ''' <summary>
    ''' Setting BackColor repaints at once, since Paint uses it for the gradient.
    ''' </summary>
    Public Overrides Property BackColor As Color
      Get
        Return MyBase.BackColor
      End Get
      Set(value As Color)
        MyBase.BackColor = value
        Refresh()
      End Set
    End Property
    ''' <summary>
    ''' Fills the clip area white, then paints a gradient over the client area. For y it runs from
    ''' white on the left to backColor on the right; otherwise it runs from backColor at the top to
    ''' white at the bottom. The outline uses width and height minus one so the right and bottom
    ''' edges stay inside the control.
    ''' </summary>
    Public Sub DrawBackColor(axis As Axis, e As PaintEventArgs, backColor As Color)

      'REM..TimeBase rectangle
      Dim c1 As Color = Color.White
      Dim c2 As Color = backColor


      Dim color1, color2 As Color

      color1 = IIf(axis = Axis.y, c1, c2)
      color2 = IIf(axis = Axis.y, c2, c1)

      Dim mode As LinearGradientMode = IIf(axis = Enums.Axis.y, LinearGradientMode.Horizontal, LinearGradientMode.Vertical)

      Using br As New LinearGradientBrush(ClientRectangle, color1, color2, mode)

        Using p As New Pen(backColor)

          e.Graphics.FillRectangle(Brushes.White, ClipRectangle)
          e.Graphics.FillRectangle(br, ClientRectangle)
          e.Graphics.DrawRectangle(p, ClientRectangle.X, ClientRectangle.Y, ClientRectangle.Width - 1, ClientRectangle.Height - 1)
        End Using
      End Using

    End Sub


    ''' <summary>
    ''' Rebinding to the same osi does nothing. Otherwise open editors are hidden before the switch,
    ''' the cached scaling data is reset, and the new osi is refreshed so its Paint event reaches
    ''' tryRefresh.
    ''' </summary>
    Public Overridable Sub SetOsiControl(value As IOsiControl, Optional unique As UniqueState = UniqueState.lower)
      If _osi Is value Then Exit Sub
      HideInputs()
      _osi = value
      _Unique = unique
      _scalingData = Nothing
      If value IsNot Nothing Then value.Refresh()
      Refresh()
    End Sub
    Public ReadOnly Property OsiControl As IOsiControl
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _osi
      End Get
    End Property

    'GetScalingData() darf keinesfalls durch eine Eigenschaft ersetzt werden!
    '_scalingData werden in Paint gesucht, um nicht für jede Kanal einzeln suchen zu muessen wenn zu einem PaintEvent gleich mehrere Kanäle zeigen aktualisiert werden sollen.
    Friend Function GetScalingData() As ScalingData

      ' x takes channel 0's X data, with a single-space unit when counted; y takes the selected
      ' channel's Y data with the osi's Y unit for this Unique. Without channels the osi's own
      ' data is used with a zero range, black and an empty unit. Returns Nothing when there is no
      ' osi or no matching channel, leaving _ScalingData_IsEmpty unchanged.
      If _osi Is Nothing Then Return Nothing

      Dim result As New ScalingData

      If _osi.OsiChannels.Count > 0 Then
        Dim channel As OsiChannel = Nothing

        Select Case _axis
          Case Axis.x
            If _osi.OsiChannelCount > 0 Then
              channel = _osi.OsiChannel(0)
            End If
          Case Axis.y
            channel = _osi.SelectedChannel(Unique)
        End Select

        If channel Is Nothing Then Return Nothing

        Select Case _axis
          Case Axis.x
            result = channel.RangeXdata
            If result.Counted Then
              result.Unit = " "
            End If
          Case Axis.y
            result = channel.RangeYdata
            result.Unit = OsiControl.RangeYunit(Unique)
        End Select
      Else

        Dim currentOsi As DaldatorCarSystemControl = _osi

        If currentOsi Is Nothing Then Return Nothing

        Select Case _axis
          Case Axis.x
            result = currentOsi.RangeXdata
          Case Axis.y
            result = currentOsi.RangeYdata
        End Select

        result.Range = New RangeF(0, 0)
        result.RangeZoom = result.Range
        result.ForeColor = Color.Black
        result.Unit = ""
      End If

      _ScalingData_IsEmpty = False
      Return result


    End Function

    ''' <summary>
    ''' Cached data last pulled by tryRefresh; read by Paint and drawEditImages.
    ''' </summary>
    Friend _scalingData As ScalingData

    Friend _axis As Axis


    ''' <summary>
    ''' The channel side (lower, higher or none) this scale serves; it is passed to SelectedChannel,
    ''' SetRangeY, the channel counts and the units.
    ''' </summary>
    Public ReadOnly Property Unique As UniqueState
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _Unique
      End Get
    End Property
    Private _Unique As UniqueState
    Friend _ScalingData_IsEmpty As Boolean
#End Region

#Region "VisibleScaling"

#Region "ShadowSelectedChannel"
    ''' <summary>
    ''' Repaints only on an actual change; when off, Paint skips the background gradients.
    ''' </summary>
    Public Sub SetShadowSelectedChannel(value As Boolean)
      If _ShadowSelectedChannel = value Then Exit Sub
      _ShadowSelectedChannel = value

      Refresh()
    End Sub
    Public ReadOnly Property ShadowSelectedChannel As Boolean
      <System.Diagnostics.DebuggerNonUserCode()> _
      Get
        Return _ShadowSelectedChannel
      End Get
    End Property
#End Region
#End Region


  End Class


End Namespace
