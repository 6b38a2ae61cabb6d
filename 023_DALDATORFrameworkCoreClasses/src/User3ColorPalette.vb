' A user control that keeps one User3ColorPaletteData value and turns it into a 256-row RGB lookup
' table for display. That value holds a colour schema index, a pyrometer range, a TMB range and a
' threshold range. Every setter builds a new data value and passes it through
' SetUser3ColorPaletteData, which rebuilds the table and raises _EColorByteArrayChanged. The
' on-screen controls are not updated there: SetState runs from the constructor and on every
' Application.Idle, and pushes the current data into the trackbar, the scaling view, the number
' boxes and the schema buttons. Each SetState step remembers the last data it showed in a Static
' local and skips work when nothing changed, and it detaches its own change handlers while writing
' so that programmatic updates do not loop back into the setters.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Exceptions
Imports DALDATOR.Framework.Core.Extensions
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing.Imaging

Public Class User3ColorPalette
    Implements IUser3ColorPalette

#Region "Variables"
	''' <summary>
	''' Assigned only in SetUser3ColorPaletteData, always as a whole new value, so equality checks
	''' against it detect every change.
	''' </summary>
	Private _vUser3ColorPaletteData As User3ColorPaletteData
    Public Event _EColorByteArrayChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IUser3ColorPalette._EColorByteArrayChanged
    ''' <summary>
    ''' 256 rows (one per byte value) by 3 columns (R, G, B), replaced by a fresh array each time
    ''' CreateColorByteArray runs.
    ''' </summary>
    Private _vColorByteArray(,) As Byte
    ''' <summary>
    ''' Minimum gap between threshold bottom and top; with 1, the top box must exceed the bottom box
    ''' by at least 1 before the pair is accepted.
    ''' </summary>
    Private _ConstMinDif As Integer = 1
    Private _ConstMinStep As Integer = 1
    ''' <summary>
    ''' Scale between data units and trackbar units: data is divided by it before reaching the
    ''' trackbar and the trackbar's inner range is multiplied by it on the way back, e.g. a
    ''' pyrometer range of 0..1000 appears on the trackbar as 0..100.
    ''' </summary>
    Private _ConstTestFactor As Integer = 10
    ''' <summary>
    ''' Set by OnPaint so the next idle pass redraws the scaling view even when the data has not
    ''' changed.
    ''' </summary>
    Private _vForceScalingUpdate As Boolean
#End Region

#Region "Constructor"
	Public Sub New()
		MyBase.New()
        Me.InitializeComponent()
        Me.DoubleBuffered = True
        DaldatorTrackBarDoubleControl1.BackColor = Color.Transparent

		AddHandler Me.NumericUpDown_SwitchContactTop.ValueChanged, AddressOf NumericUpDown_ValueChanged
		AddHandler Me.NumericUpDown_SwitchContactBottom.ValueChanged, AddressOf NumericUpDown_ValueChanged

		Me.RadioButton_Schema1.BackColor = Color.Transparent
		Me.RadioButton_Schema2.BackColor = Color.Transparent
		Me.RadioButton_Schema1.BackgroundImageLayout = ImageLayout.Stretch
		Me.RadioButton_Schema2.BackgroundImageLayout = ImageLayout.Stretch
		AddHandler Me.RadioButton_Schema1.CheckedChanged, AddressOf RadioButton_CheckedChanged
		AddHandler Me.RadioButton_Schema2.CheckedChanged, AddressOf RadioButton_CheckedChanged
		' The schema previews depend only on ColorSchemaArray, so they can be painted before any
		' data exists.
		DrawImage(Me.RadioButton_Schema1.BackgroundImage, Me.RadioButton_Schema1.Size, Me.ColorSchemaArray(0))
		DrawImage(Me.RadioButton_Schema2.BackgroundImage, Me.RadioButton_Schema2.Size, Me.ColorSchemaArray(1))

		' Default state in the argument order used by LoadFromSettings: schema 0, pyrometer 0..10,
		' TMB 0..10, threshold 4..6; this call also builds the first colour table.
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(0, New Range(0, 10), New Range(0, 10), New Range(4, 6)))
		' Called once directly so the controls are filled before the first idle event arrives.
		SetState()

		' Application.Idle is a static event, so the Disposed handler removes this subscription;
		' otherwise SetState would keep running against a disposed control.
		AddHandler Application.Idle, AddressOf Application_Idle
    End Sub
#End Region

#Region "Events"
	''' <summary>
	''' Fires for the button being unchecked as well as the one being checked; only the checked one
	''' sets an index, and SetColorSchemaIndex ignores a repeated value.
	''' </summary>
	Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		If Me.RadioButton_Schema1.Checked = True Then
			Me.SetColorSchemaIndex(0)
		End If
		If Me.RadioButton_Schema2.Checked = True Then
			Me.SetColorSchemaIndex(1)
		End If
	End Sub
	Private Sub DaldatorTrackBarDoubleControl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DaldatorTrackBarDoubleControl1.ValueChanged
		' Converts trackbar units back to data units (see _ConstTestFactor).
		Me.SetThresholdRange(Me.DaldatorTrackBarDoubleControl1.InnerRange * _ConstTestFactor)
	End Sub
    Private Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
        ' All UI refresh happens here rather than in the setters, so several changes between idle
        ' periods cost a single refresh.
        SetState()
    End Sub
	Private Sub NumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' While top is not above bottom by at least _ConstMinDif (e.g. bottom 50, top 50), the
		' change is ignored; SetState_Button marks that state pink instead of letting
		' SetThresholdRange throw.
		If Me.NumericUpDown_SwitchContactTop.Value <= Me.NumericUpDown_SwitchContactBottom.Value + (_ConstMinDif - 1) Then Exit Sub
		Me.SetThresholdRange(New Range(Me.NumericUpDown_SwitchContactBottom.Value, Me.NumericUpDown_SwitchContactTop.Value))
	End Sub
    Private Sub User3ColorPalette_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
		RemoveHandler Application.Idle, AddressOf Application_Idle
	End Sub
#End Region

#Region "INTERFACE"
    Private Sub SetColorSchemaIndex(ByVal value As Integer) Implements DALDATOR.Core.INTERFACEs.IUser3ColorPalette.SetColorSchemaIndex
		' The early exit avoids rebuilding the table for an unchanged index; otherwise a copy of
		' the data with only the schema index replaced is stored.
		If _vUser3ColorPaletteData.ColorSchemaIndex = value Then Exit Sub
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(Me._vUser3ColorPaletteData, value))
    End Sub
	Public Sub SetPyrometerRange(ByVal value As Range) Implements IUser3ColorPalette.SetPyrometerRange
		If _vUser3ColorPaletteData.PyrometerRange = value Then Exit Sub
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(Me._vUser3ColorPaletteData, value, User3ColorPaletteDataInputRangeName.Pyrometer))
	End Sub
	Public Sub SetTMB(ByVal value As Range) Implements IUser3ColorPalette.SetTMB
		If _vUser3ColorPaletteData.TMB = value Then Exit Sub
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(Me._vUser3ColorPaletteData, value, User3ColorPaletteDataInputRangeName.TMB))
	End Sub
	Public Sub SetThresholdRange(ByVal value As Range) Implements IUser3ColorPalette.SetThresholdRange
		If _vUser3ColorPaletteData.ThresholdRange = value Then Exit Sub
		' A zero-width or reversed range, e.g. 60..60, is rejected with an exception before
		' anything is stored.
		If value.Diff <= 0 Then Throw New ExNullParamException("@User3ColorPalette.SetThresholdRange(ByVal value As Range)")
		value.Intersect(_vUser3ColorPaletteData.PyrometerRange)
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(Me._vUser3ColorPaletteData, value, User3ColorPaletteDataInputRangeName.Threshold))
	End Sub
	Public Sub LoadFromSettings(ByVal vSettings As IBaseSettings) Implements IUser3ColorPalette.LoadFromSettings
		Dim vUser3ColorPaletteData As User3ColorPaletteData = _vUser3ColorPaletteData
		' The current pyrometer bounds and schema index are passed as the defaults for the three
		' keys.
		Dim vThresholdTop As Integer = vSettings.Get(ThermalImagingKeys.VideoPalette_ThresholdTop, vUser3ColorPaletteData.PyrometerRange.Max)
		Dim vThresholdBtm As Integer = vSettings.Get(ThermalImagingKeys.VideoPalette_ThresholdBtm, vUser3ColorPaletteData.PyrometerRange.Min)
		Dim vSchemaIdx As Integer = vSettings.Get(ThermalImagingKeys.VideoPalette_SchemaIdx, vUser3ColorPaletteData.ColorSchemaIndex)
		Dim vThresholdRange As New Range(vThresholdBtm, vThresholdTop)
		' A loaded range whose bottom is not below its top leaves the data untouched; otherwise
		' schema and threshold are replaced while pyrometer and TMB are kept, without the
		' Intersect step or the exception of SetThresholdRange.
		If vThresholdRange.Diff <= 0 Then GoTo Out
		Me.SetUser3ColorPaletteData(New User3ColorPaletteData(vSchemaIdx, _vUser3ColorPaletteData.PyrometerRange, _vUser3ColorPaletteData.TMB, vThresholdRange))
Out:
	End Sub
	Public Sub SaveToSettings(ByVal vSettings As IBaseSettings) Implements IUser3ColorPalette.SaveToSettings
		' Stored as strings under the same three keys LoadFromSettings reads.
		vSettings.Set(ThermalImagingKeys.VideoPalette_ThresholdTop, Me._vUser3ColorPaletteData.ThresholdRange.Max.ToString())
		vSettings.Set(ThermalImagingKeys.VideoPalette_ThresholdBtm, Me._vUser3ColorPaletteData.ThresholdRange.Min.ToString())
		vSettings.Set(ThermalImagingKeys.VideoPalette_SchemaIdx, Me._vUser3ColorPaletteData.ColorSchemaIndex.ToString())
	End Sub
#End Region

#Region "INTERFACE (ColorByteArray)"
    Public Sub SetUser3ColorPaletteData(ByVal value As User3ColorPaletteData) Implements IUser3ColorPalette.SetUser3ColorPaletteData
        ' Empty values and values equal to the current one are ignored, so the table is rebuilt
        ' and the event raised only on a real change; the controls catch up on the next idle pass.
        If value.IsEmpty Then Exit Sub
        If _vUser3ColorPaletteData = value Then Exit Sub
        Me._vUser3ColorPaletteData = value
        Me.CreateColorByteArray()
	End Sub
	Private Sub CreateColorByteArray()
        ' A Static local in an instance method is kept per control instance, so this guard
        ' compares against the data this control last turned into a table.
        Static InputBuffer As User3ColorPaletteData
        If InputBuffer = _vUser3ColorPaletteData Then Exit Sub
        InputBuffer = _vUser3ColorPaletteData
        Dim vByteArray(,) As Byte = Nothing
        ' Bounds 255 and 2 give 256 rows for byte values 0..255 and 3 colour channels.
        ReDim vByteArray(255, 2)

        Dim vPyrometerRange As Range = InputBuffer.PyrometerRange
        Dim vColorByteRange As New Range(0, 255)
        Dim vThresholdRange As Range = InputBuffer.ThresholdRange
        Dim vTMB As Range = InputBuffer.TMB

        Dim vLinearEq As New LinearEq
        Dim vValueOld As Integer
        For i As Integer = 0 To vColorByteRange.Max
            ' Each byte index is converted by LinearEq.GetY against the 0..255 byte range and the
            ' TMB range, and the result is kept as an Integer.
            vValueOld = vLinearEq.GetY(i, vColorByteRange, vTMB)
            Dim vColor As Color
            ' With threshold 4..6, a value of 3 takes ColorBottom, 4 through 6 take ColorMiddle
            ' (both bounds inclusive), and 7 takes ColorTop.
            Select Case vValueOld
                Case Is < vThresholdRange.Min : vColor = Me.ColorBottom
                Case Is > vThresholdRange.Max : vColor = Me.ColorTop
                Case Else : vColor = Me.ColorMiddle
            End Select
            vByteArray(i, 0) = vColor.R
            vByteArray(i, 1) = vColor.G
            vByteArray(i, 2) = vColor.B
        Next
        vLinearEq = Nothing

		' These end rows are overwritten after the loop, so byte 255 is ColorTopUndefined and byte
		' 0 is ColorBottomUndefined whatever the thresholds are; writing them before the loop
		' would lose them.
		vByteArray(vColorByteRange.Max, 0) = ColorTopUndefined.R
		vByteArray(vColorByteRange.Max, 1) = ColorTopUndefined.G
		vByteArray(vColorByteRange.Max, 2) = ColorTopUndefined.B

		vByteArray(0, 0) = ColorBottomUndefined.R
		vByteArray(0, 1) = ColorBottomUndefined.G
		vByteArray(0, 2) = ColorBottomUndefined.B

		' A new array replaces the field, so arrays handed out earlier by ColorByteArray keep
		' their old content; the event follows the swap so handlers read the new table.
		Me._vColorByteArray = vByteArray
		vByteArray = Nothing
		Me.OnColorByteArrayChanged(EventArgs.Empty)
	End Sub
	Protected Overridable Sub OnColorByteArrayChanged(ByVal e As EventArgs)
		' Always passes EventArgs.Empty, whatever e holds.
		RaiseEvent _EColorByteArrayChanged(Me, EventArgs.Empty)
	End Sub
	Private Sub OnColorByteArrayChanged1(ByVal e As System.EventArgs) Implements DALDATOR.Core.INTERFACEs.IUser3ColorPalette.OnColorByteArrayChanged
		' Interface entry point that forwards to the overridable method.
		Me.OnColorByteArrayChanged(e)
	End Sub
#End Region

#Region "SetState"
	Public Sub SetState() Implements IUser3ColorPalette.SetState
		' Each step keeps its own Static buffer, so one step skipping its update does not stop the
		' others.
		Me.SetState_Trackbar()
		Me.SetState_Scaling()
		Me.SetState_Button()
        Me.SetState_Schema()
    End Sub
#Region "SetState_Trackbar"
    Private Sub SetState_Trackbar()
        Static _StateBuffer As User3ColorPaletteData
        If _StateBuffer = _vUser3ColorPaletteData Then Exit Sub
        _StateBuffer = _vUser3ColorPaletteData
		Dim vPyrometerRange As Range = _StateBuffer.PyrometerRange
		Dim vThresholdRange As Range = _StateBuffer.ThresholdRange
        vPyrometerRange /= _ConstTestFactor
        vThresholdRange /= _ConstTestFactor
		With Me.DaldatorTrackBarDoubleControl1
			' Detached so that SetDefaultValues cannot raise ValueChanged and feed the value just
			' written back into SetThresholdRange.
			RemoveHandler .ValueChanged, AddressOf DaldatorTrackBarDoubleControl1_ValueChanged
			.SetDefaultValues(vPyrometerRange.Max, vPyrometerRange.Min,
							  vThresholdRange.Max, vThresholdRange.Min,
							  _ConstMinDif, _ConstMinStep)
            AddHandler .ValueChanged, AddressOf DaldatorTrackBarDoubleControl1_ValueChanged
        End With
	End Sub
#End Region
#Region "SetState_Scaling"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Any repaint of this control flags the scaling view so the next SetState_Scaling redraws
        ' it even without a data change.
        _vForceScalingUpdate = True
    End Sub
    Private Sub SetState_Scaling()
        Static _StateBuffer As User3ColorPaletteData
        With Me.DaldatorScalingControl1
			' Unchanged data skips the redraw unless OnPaint has set the force flag, which is
			' cleared here.
			If _StateBuffer = _vUser3ColorPaletteData Then
				If Not _vForceScalingUpdate Then Exit Sub
				_vForceScalingUpdate = False
			End If
			_StateBuffer = _vUser3ColorPaletteData
			' The X axis is fixed at 0..10; the Y axis follows the pyrometer range.
			.SetRangeX(New Range(0, 10))
            .SetRangeY(_StateBuffer.PyrometerRange)
            Dim vColorTop As Color = ColorTop()
            Dim vColorMiddle As Color = ColorMiddle()
            Dim vColorBottom As Color = ColorBottom()
            Dim vBrushTop As New SolidBrush(vColorTop)
            Dim vBrushMiddle As New SolidBrush(vColorMiddle)
            Dim vBrushBottom As New SolidBrush(vColorBottom)
			.DrawEmpty()
			' Zones are painted in order: bottom colour over the whole pyrometer range, middle
			' colour over the threshold, then top colour from threshold max to pyrometer max,
			' leaving the bottom colour visible only below the threshold.
			.DrawZone(.RangeX, _StateBuffer.PyrometerRange.RoundF, vBrushBottom)
			.DrawZone(.RangeX, _StateBuffer.ThresholdRange.RoundF, vBrushMiddle)
			.DrawZone(.RangeX, New RangeF(_StateBuffer.ThresholdRange.Max, _StateBuffer.PyrometerRange.Max), vBrushTop)
			Using vBrush As New SolidBrush(Color.FromArgb(100, 0, 0, 0))
				' The TMB range is overlaid as a translucent black strip (alpha 100) over the X
				' span from RangeX.Min to 1.
				.DrawZone(New RangeF(.RangeX.Min, 1), _StateBuffer.TMB.RoundF, vBrush)
			End Using
			.DrawRangeYscaling()
            .Refresh()
            ' The brushes are disposed only after Refresh has drawn with them.
            vBrushBottom.Dispose()
            vBrushMiddle.Dispose()
            vBrushTop.Dispose()
		End With
	End Sub
#End Region
#Region "SetState_Button"
	Private Sub SetState_Button()
		' Validation colouring runs on every idle pass, before the Static check, because the user
		' can edit the boxes without changing the data; bottom 50 with top 50 turns both pink.
		If NumericUpDown_SwitchContactTop.Value <= NumericUpDown_SwitchContactBottom.Value + (_ConstMinDif - 1) Then
			NumericUpDown_SwitchContactTop.BackColor = Color.LightPink
			NumericUpDown_SwitchContactBottom.BackColor = Color.LightPink
		Else
			NumericUpDown_SwitchContactTop.BackColor = SystemColors.Control
			NumericUpDown_SwitchContactBottom.BackColor = SystemColors.Control
		End If
		Static _StateBuffer As User3ColorPaletteData
		If _StateBuffer = _vUser3ColorPaletteData Then Exit Sub
		_StateBuffer = _vUser3ColorPaletteData
		' The buttons only display the pyrometer bounds and stay disabled.
		Button_RangeMax.Text = _StateBuffer.PyrometerRange.Max
		Button_RangeMin.Text = _StateBuffer.PyrometerRange.Min
		Button_RangeMax.Enabled = False
		Button_RangeMin.Enabled = False

		With Me.NumericUpDown_SwitchContactTop
			' Detached because changing Maximum or Value can raise ValueChanged, which would feed
			' the box's own value back into SetThresholdRange.
			RemoveHandler .ValueChanged, AddressOf NumericUpDown_ValueChanged
			.Maximum = _StateBuffer.PyrometerRange.Max
			.Minimum = CType(-500, Decimal)
			' A focused box is not overwritten, so an edit in progress survives; the Contains
			' check keeps Value inside Minimum..Maximum, since NumericUpDown throws
			' ArgumentOutOfRangeException for a value outside them.
			If Not .Focused Then
				Dim vRange As New Range(.Minimum, .Maximum)
				If vRange.Contains(_StateBuffer.ThresholdRange.Max) Then
					.Value = _StateBuffer.ThresholdRange.Max
				End If
			End If
			.ReadOnly = False
			AddHandler .ValueChanged, AddressOf NumericUpDown_ValueChanged
		End With
		' Same rules as the top box, using the threshold minimum.
		With Me.NumericUpDown_SwitchContactBottom
			RemoveHandler .ValueChanged, AddressOf NumericUpDown_ValueChanged
			.Maximum = _StateBuffer.PyrometerRange.Max
			.Minimum = CType(-500, Decimal)
			If Not .Focused Then
				Dim vRange As New Range(.Minimum, .Maximum)
				If vRange.Contains(_StateBuffer.ThresholdRange.Min) Then
					.Value = _StateBuffer.ThresholdRange.Min
				End If
			End If
			.ReadOnly = False
			AddHandler .ValueChanged, AddressOf NumericUpDown_ValueChanged
		End With
    End Sub
#End Region
#Region "SetState_Schema"
    Private Sub SetState_Schema()
        Static _StateBuffer As User3ColorPaletteData
        If _StateBuffer = _vUser3ColorPaletteData Then Exit Sub
        _StateBuffer = _vUser3ColorPaletteData
        With Me.RadioButton_Schema1
            RemoveHandler .CheckedChanged, AddressOf RadioButton_CheckedChanged
            ' Handlers are detached so this cannot call SetColorSchemaIndex; an index other than 0
            ' or 1 leaves both buttons unchecked.
            .Checked = _StateBuffer.ColorSchemaIndex = 0
            AddHandler .CheckedChanged, AddressOf RadioButton_CheckedChanged
        End With
        With Me.RadioButton_Schema2
            RemoveHandler .CheckedChanged, AddressOf RadioButton_CheckedChanged
            .Checked = _StateBuffer.ColorSchemaIndex = 1
            AddHandler .CheckedChanged, AddressOf RadioButton_CheckedChanged
        End With
    End Sub
#End Region
#End Region

#Region "Draw Images"
	<DebuggerNonUserCode()>
	Private Sub DrawImage(ByRef vBitmap As Bitmap, ByVal vSize As Size, ByVal vColorSchema() As Color)
		BitmapEx.Create(vBitmap, vSize, PixelFormat.Format24bppRgb)
		' "/" yields a Double that is rounded when stored as Integer: height 20 with 3 colours
		' gives 7, so bands start at 0, 7 and 14, and each is drawn one pixel taller so neighbours
		' overlap rather than leave a gap.
		Dim vHeigth As Integer = vSize.Height / vColorSchema.Length
		Using vGr As Graphics = Graphics.FromImage(vBitmap)
			For i As Integer = 0 To vColorSchema.Length - 1
				Using vBr As New SolidBrush(vColorSchema(vColorSchema.Length - 1 - i))
					vGr.FillRectangle(vBr, New Rectangle(0, i * vHeigth, vSize.Width, vHeigth + 1))
				End Using
			Next
		End Using
	End Sub
#End Region

#Region "Enums"
#Region "ColorSchema"
	''' <summary>
	''' Built anew on each read. In each schema, entry 0 is the bottom colour, 1 the middle and 2
	''' the top; schema 0 runs blue, green, red and schema 1 runs green, yellow, red.
	''' </summary>
	Public Overridable ReadOnly Property ColorSchemaArray() As Color()() Implements IUser3ColorPalette.ColorSchemaArray
		Get
            Dim vColorSchemaArray(1)() As Color
            vColorSchemaArray(0) = New Color() {Color.FromArgb(0, 0, 255), Color.FromArgb(0, 255, 0), Color.FromArgb(255, 0, 0)}
            vColorSchemaArray(1) = New Color() {Color.FromArgb(0, 255, 0), Color.Yellow, Color.FromArgb(255, 0, 0)}
            Return vColorSchemaArray
		End Get
	End Property
#Region "Colors"
	Public ReadOnly Property ColorTop() As Color Implements IUser3ColorPalette.ColorTop
		Get
			' ColorSchemaIndex must be 0 or 1 for this lookup.
			Return ColorSchemaArray(Me.ColorSchemaIndex)(2)
		End Get
	End Property
    Public ReadOnly Property ColorTopUndefined() As Color Implements IUser3ColorPalette.ColorTopUndefined
        Get
            ' Colour for byte 255 of the table.
            Return Color.White
        End Get
    End Property
	Public ReadOnly Property ColorMiddle() As Color Implements IUser3ColorPalette.ColorMiddle
		Get
			Return ColorSchemaArray(Me.ColorSchemaIndex)(1)
		End Get
	End Property
	Public ReadOnly Property ColorBottom() As Color Implements IUser3ColorPalette.ColorBottom
		Get
			Return ColorSchemaArray(Me.ColorSchemaIndex)(0)
		End Get
	End Property
    Public ReadOnly Property ColorBottomUndefined() As Color Implements IUser3ColorPalette.ColorBottomUndefined
        Get
            ' Colour for byte 0 of the table.
            Return Color.Black
        End Get
    End Property
#End Region
#End Region
#End Region

#Region "Properties"
	Public ReadOnly Property User3ColorPaletteData() As User3ColorPaletteData Implements IUser3ColorPalette.User3ColorPaletteData
		Get
			Return _vUser3ColorPaletteData
        End Get
    End Property
    Public Overridable ReadOnly Property ColorSchemaIndex() As Integer Implements IUser3ColorPalette.ColorSchemaIndex
		Get
			Return Me._vUser3ColorPaletteData.ColorSchemaIndex
		End Get
	End Property
    Public Overridable ReadOnly Property ColorByteArray() As Byte(,) Implements IUser3ColorPalette.ColorByteArray
		Get
			' Returns the stored array itself rather than a copy, so callers share it until the
			' next rebuild replaces the field.
			Return Me._vColorByteArray
		End Get
	End Property
#End Region

End Class
