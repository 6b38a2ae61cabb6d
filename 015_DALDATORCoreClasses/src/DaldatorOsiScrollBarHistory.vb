' Drives a horizontal scroll bar that scrolls an attached IOsiControl through its history by
' setting the control's shadow X shift; a shadow of -1 means the live position. SetOsiControl
' binds the control, and setStateX derives Minimum, Maximum and LargeChange from channel 0's
' RangeXshiftBase and RangeX.Diff. Each repaint of the bound control recomputes the limits, or
' resets the bar when ScrollbarEx reports the maximum as critical. Value changes push the new
' position to the control and refresh it, while ShowNow, ShowStart and setStateX detach that
' handler around their own assignments. Language changes are relayed through the ILanguageProperty
' event.
Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Public Class DaldatorOsiScrollBarHistory
	Inherits HScrollBar
	Implements Interfaces.ILanguageProperty

	''' <summary>Interface defining Language Detection By Configuration</summary>
	Private _Language As Interfaces.ILanguage
	Public Event _LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Implements Interfaces.ILanguageProperty._LanguageChanged

	Private Sub DaldatorPointStreamTrendViewerExplorer__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub PerformLanguageChanged() Implements Interfaces.ILanguageProperty.PerformLanguageChanged
		OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
	End Sub

	Public Sub SetLanguage(ByVal value As Interfaces.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
		' Only a different instance raises the event; assigning the current one again, including
		' Nothing, does nothing.
		If (Object.ReferenceEquals(_Language, value)) Then Return
		_Language = value
		OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overridable Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
		RaiseEvent _LanguageChanged(Me, e)
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public ReadOnly Property Language() As Interfaces.ILanguage Implements Interfaces.ILanguageProperty.Language
		Get
			Return _Language
		End Get
	End Property


	Private WithEvents _control As Control
	Private WithEvents _osi As DALDATOR.Core.INTERFACEs.IOsiControl
	Private _mouseButtons_left_detected As Boolean

	Public Sub New()
		MyBase.New()
		Me.setStateScrollBar()
		' Raises the language event while no language is set yet, after the bar has been put into
		' its empty state.
		Me.PerformLanguageChanged()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Clearing the WithEvents fields also unhooks the Paint and open/close handlers from the
		' bound control.
		If (Me.IsDisposed) Then Return
		Me._osi = Nothing
		Me._control = Nothing
		MyBase.Dispose(disposing)
	End Sub

	Public Sub SetOsiControl(ByVal value As DALDATOR.Core.INTERFACEs.IOsiControl)
		' The Finally block recomputes the bar state even when the same control is passed again
		' and the method returns early.
		Try
			If (Object.ReferenceEquals(_osi, value)) Then Return
			Me._osi = value
			' The same object is stored as a Control so that its Paint event reaches
			' _control_Paint.
			Me._control = value
		Finally
			Me.setStateScrollBar()
		End Try
	End Sub

	Private Sub Me_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ValueChanged
		' Every value change becomes the control's shadow shift before the refresh, so the view
		' follows the thumb.
		setRangeXshiftShadow(Me.Value)
		If (_osi Is Nothing) Then Return
		_osi.Refresh()
	End Sub

	Private Const _const_WM_LBUTTONDOWN As String = "WM_LBUTTONDOWN"

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' After normal processing, a left-button-down message clears the drag flag through
		' OnMouseUp.
		MyBase.WndProc(m)
		Select Case WM_Message.GetString(m)
			Case _const_WM_LBUTTONDOWN
				Me.OnMouseUp(Nothing)
		End Select
	End Sub

	Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseUp(e)
		Me._mouseButtons_left_detected = False
	End Sub

	Private Sub _osi__Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osi._Closed, _osi._Opened
		' Opening or closing resets the frozen start, so the next setStateX uses 0 as Minimum.
		Me._freezedPointStartValue = 0
	End Sub

	Private Sub _control_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _control.Paint
		' Only preview and review modes with history visible take part; every other mode leaves
		' the bar untouched.
		Select Case _osi.OpenMode
			Case OsiOpenMode.Preview, OsiOpenMode.Review
				If (_osi.RangeXshiftShadowingVisible = False) Then Return
			Case Else
				Return
		End Select
		Dim success As Boolean = True
		Try
			' While the left button is held over the bar, no critical check runs; the flag latches
			' whether scrolling is allowed, and the Finally block still updates the maximum
			' because success stays True.
			If (Me._mouseButtons_left_detected OrElse (MouseButtons = Windows.Forms.MouseButtons.Left AndAlso Me.HScrollBarFocused)) Then
				Me._mouseButtons_left_detected = Me.ValueEnabled
				Return
			End If
			Dim correction As Integer
			' Chooses the margin for ScrollbarEx.MaximumCritical: 1 near the start, 10 percent of
			' LargeChange when it is at least 10, else LargeChange - 1. With LargeChange 25 and
			' Value 100, 25 * 10 / 100 is 2.5 and the Integer assignment rounds it to 2.
			If (Me.LargeChange - 1) > Me.Value Then
				correction = 1
			ElseIf Me.LargeChange >= 10 Then
				correction = Me.LargeChange * 10 / 100
			Else
				correction = Me.LargeChange - 1
			End If
			If (ScrollbarEx.MaximumCritical(Me, correction)) Then
				' A critical maximum triggers a full reset to the live position, and success =
				' False keeps the Finally block from following it with a maximum-only update.
				Me.setStateScrollBar()
				success = False
			End If
		Finally
			If (success) Then
				Me.setStateScrollBarMaximum()
			End If
		End Try
	End Sub
	Public Sub ShowNow()
		' Moving silently to the minimum first makes the jump to the maximum a real change
		' whenever the two differ, so ValueChanged fires and the control refreshes.
		RemoveHandler Me.ValueChanged, AddressOf Me_ValueChanged
		Me.Value = ScrollbarEx.GetValueMin(Me)
		AddHandler Me.ValueChanged, AddressOf Me_ValueChanged
		Me.Value = ScrollbarEx.GetValueMax(Me)
		' The shadow is then cleared to -1, which MaximumReached treats as the live end.
		Me.setRangeXshiftShadow(-1)
		Me.setState_xRangeZoom(HorizontalAlignment.Right)
	End Sub

	Public Sub ShowStart()
		' Leave ValueChanged Event
		RemoveHandler Me.ValueChanged, AddressOf Me_ValueChanged
		Me.Value = ScrollbarEx.GetValueMax(Me)
		' Ende zu Leavende Event
		AddHandler Me.ValueChanged, AddressOf Me_ValueChanged
		' The start value must lie within Minimum and Maximum; assigning it fires ValueChanged,
		' and it is frozen as the Minimum that later setStateX calls use.
		Dim startValue As Double = PointStartValue
		If (startValue <= Me.Maximum AndAlso startValue >= Me.Minimum) Then
			Me.Value = startValue
			Me._freezedPointStartValue = Me.Value
			Me.setState_xRangeZoom(System.Windows.Forms.HorizontalAlignment.Left)
		End If
	End Sub

	Public ReadOnly Property PointStartValue() As Double
		Get
			' Reads the first sample of the RAM data; a negative X yields 0, otherwise that X is
			' the start value.
			Dim data As New OsiRamData(OsiControl, OsiRamPointsRange.NotSet, False)
			If data.RamFirstSample.X < 0 Then Return 0
			If (data.RamFirstSample.X > OsiControl.OsiChannel(0).RangeX.Min) Then

			End If
			PointStartValue = data.RamFirstSample.X
		End Get
	End Property

	Public ReadOnly Property ShowStartEnabled() As Boolean
		Get
			Return Not PointStartValue = Me.Value
		End Get
	End Property

	Public ReadOnly Property ShowNowEnabled() As Boolean
		Get
			' Show now is offered only while scrolled back, since a shadow of -1 means live.
			Return Not Me.MaximumReached
		End Get
	End Property

	Public ReadOnly Property HistoryEnabled() As Boolean
		Get
			Return Me.HistoryVisible AndAlso Me.ValueEnabled
		End Get
	End Property

	Public ReadOnly Property HistoryVisible() As Boolean
		Get
			' Requires a bound control with at least one channel whose history interval is
			' positive.
			Return _osi IsNot Nothing AndAlso _osi.OsiChannelCount > 0 AndAlso _osi.OsiChannel(0).RangeXshiftShadowingVisible
		End Get
	End Property

	Public ReadOnly Property MaximumReached() As Boolean
		Get
			Return Me.OsiControl.RangeXshiftShadow = -1
		End Get
	End Property

	Public ReadOnly Property MinimumReached() As Boolean
		Get
			Return Me.OsiControl.RangeXshiftShadow = 0
		End Get
	End Property

	Private Sub setState_xRangeZoom(ByVal direction As HorizontalAlignment)
		' Works only on a zoomed control; the returns below leave the zoom untouched when its edge
		' already lies outside the control's pixel range on the requested side, and any other
		' alignment throws.
		If Me.OsiControl.RangeXzoomed = False Then Return
		Dim correctRangePixel As RangeF
		Dim correctPixel As Integer
		Select Case direction
			Case HorizontalAlignment.Left
				correctPixel = Me.OsiControl.RangeXpixel.Min - Me.OsiControl.RangeXzoomPixel.Min
				If correctPixel > 0 Then Return
			Case HorizontalAlignment.Right
				correctPixel = Me.OsiControl.RangeXpixel.Max - Me.OsiControl.RangeXzoomPixel.Max
				If correctPixel < 0 Then Return
			Case Else
				Throw New ArgumentException(New ArgumentException().Message, "direction")
		End Select
		correctRangePixel = Me.OsiControl.RangeXzoomPixel
		correctRangePixel.Shift(correctPixel)
		Select Case direction
			' The zoom is applied only when the candidate's edge equals the control's pixel edge
			' on that side, and a True result from SetRangeXzoomPixel triggers a refresh.
			Case HorizontalAlignment.Left : If (Not correctRangePixel.Min = Me.OsiControl.RangeXpixel.Min) Then Return
			Case HorizontalAlignment.Right : If (Not correctRangePixel.Max = Me.OsiControl.RangeXpixel.Max) Then Return
		End Select
		If Me.OsiControl.SetRangeXzoomPixel(correctRangePixel) Then
			Me.OsiControl.Refresh()
		End If
	End Sub

	Private Sub setStateScrollBarMaximum()
		setStateX("setStateScrollBarMaximum")
	End Sub

	Private Sub setStateScrollBar()
		setStateX("setStateScrollBar")
	End Sub

	Private _isBusy_setStateX As Boolean

	Private _freezedPointStartValue As Integer
	Private Sub setStateX(ByVal taskt As String)
		' The full reset first returns the control to the live position; the maximum-only variant
		' keeps the current shadow.
		If taskt = "setStateScrollBar" Then
			Me.setRangeXshiftShadow(-1)
		End If
		Dim _osichannel As DALDATOR.Core.INTERFACEs.IOsiChannel = Nothing
		With _osi
			If _osi IsNot Nothing AndAlso .OsiChannelCount > 0 Then _osichannel = .OsiChannel(0)
		End With
		' Without enabled history the channel is ignored and the bar collapses to Minimum 0,
		' Maximum 0 and LargeChange 1.
		If Not Me.HistoryEnabled Then _osichannel = Nothing
		Dim xRangeMin As Double
		Dim xRangeDiff As Double
		Dim xRangeMax As Double
		Dim xRangeValue As Double

		If _osichannel Is Nothing Then
			xRangeMin = 0
			xRangeDiff = 1
			xRangeMax = 0
			xRangeValue = 0
		Else
			If (taskt = "setStateScrollBarMaximum") Then
			End If
			xRangeMin = Me._freezedPointStartValue
			xRangeDiff = _osichannel.RangeX.Diff
			' With a frozen start of 0, RangeXshiftBase 1000 and Diff 200, Maximum is 1200; limits
			' above Integer.MaxValue abort because CInt could not hold them.
			xRangeMax = _osichannel.RangeXshiftBase + xRangeDiff
			If xRangeMax > Integer.MaxValue Then Return
			xRangeValue = ScrollbarEx.GetValueMax(CInt(xRangeMin), CInt(xRangeMax), CInt(xRangeDiff))

			xRangeDiff = ScrollbarEx.GetLargChangeMax(CInt(xRangeMin), CInt(xRangeMax), CInt(xRangeValue))
			If (taskt = "setStateScrollBarMaximum") Then
			End If
		End If
		' A negative LargeChange or inverted limits leave the bar unchanged.
		If xRangeDiff < 0 Then Return
		If xRangeMin > xRangeMax Then
			Return
		End If

		If xRangeValue > xRangeMax Then xRangeValue = xRangeMax
		If xRangeValue < xRangeMin Then xRangeValue = xRangeMin

		' The handler is detached so these assignments push no shadow shift and cause no refresh;
		' only the full reset writes Value.
		RemoveHandler Me.ValueChanged, AddressOf Me_ValueChanged
		Me.Minimum = CInt(xRangeMin)
		Me.Maximum = CInt(xRangeMax)
		Me.LargeChange = CInt(xRangeDiff)
		Me.SmallChange = CInt(xRangeDiff)
		If (taskt = "setStateScrollBar") Then
			Me.Value = xRangeValue
		End If
		AddHandler Me.ValueChanged, AddressOf Me_ValueChanged
	End Sub

	Private Sub setRangeXshiftShadow(ByVal value As Integer)
		If _osi Is Nothing Then Return
		_osi.SetRangeXshiftShadow(value)

	End Sub

	Private ReadOnly Property HScrollBarFocused() As Boolean
		Get
			Dim location As Point = Me.PointToClient(MousePosition)
			' The mouse counts as over the bar when it lies inside the client area inset by one
			' pixel on each side.
			Dim bounds As Rectangle = New Rectangle(1, 1, Me.Width - 2, Me.Height - 2)
			With bounds
				Return .Contains(location)
			End With
		End Get
	End Property

	Public ReadOnly Property OsiControl() As DALDATOR.Core.INTERFACEs.IOsiControl
		Get
			Return _osi
		End Get
	End Property

	Public ReadOnly Property ValueEnabled() As Boolean
		Get
			If Me._osi Is Nothing Then Return False
			If Not Me._osi.IsOpen Then Return False
			' Scrolling requires an open control whose first channel has a positive base shift.
			Return Me._osi.OsiChannel(0).RangeXshiftBase > 0
		End Get
	End Property

End Class
