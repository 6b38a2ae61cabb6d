' Draws a vertical threshold bar for one device parameter and lets the user edit its hot and cold
' set points and hysteresis through a double track bar and four buttons. The nested
' DisplayThresholds holds color palettes, and the selected palette colors the thumbs and buttons.
' Assigning Display calls InvokeUpdatePresentationInitialize. That method moves to the UI thread,
' hides the control when the parameter can't be shown, and otherwise loads the track bar from the
' display's threshold settings. Track bar changes write back to those settings and ask the display
' to refresh. OnPaint calls DrawBar, which redraws only when a cached input differs from the last
' draw.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Devices.Settings

Namespace DALDATOR.Devices.Forms
Partial Friend Class DeviceParameterDisplayWithThresholdsTrackBarDoubleControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Groups a good, a hot and a cold color; only the hot and cold colors are read in this
    ''' control, for the thumbs and buttons.
    ''' </summary>
    Public Class ColorPalette
        Public ColorGood As Drawing.Color
        Public ColorHot As Drawing.Color
        Public ColorCld As Drawing.Color
        Public Sub New(ByVal goodcolor As Drawing.Color, ByVal hotcolor As Drawing.Color, ByVal coldcolor As Drawing.Color)
            Me.ColorGood = goodcolor
            Me.ColorHot = hotcolor
            Me.ColorCld = coldcolor
        End Sub
    End Class

    ''' <summary>
    ''' The setter does not bound SelectedIndex, so the SelectedColorPalette getter returns Nothing
    ''' for -1 or for an index past the end, e.g. index 2 with two palettes.
    ''' </summary>
    Public Class ColorPaletteCollection
        Inherits List(Of ColorPalette)

        Public Sub New()
            Me.SelectedIndex = 0
        End Sub

        Public Overridable Property SelectedIndex As Integer
        Public Overridable Property SelectedColorPalette As ColorPalette
            Get
                If Me.SelectedIndex = -1 Then Return Nothing
                If Me.SelectedIndex >= Me.Count Then Return Nothing
                Return Me.Item(Me.SelectedIndex)
            End Get
            Set(ByVal value As ColorPalette)
                ' IndexOf gives -1 for a palette that is not in the list, so afterwards the getter
                ' returns Nothing.
                Me.SelectedIndex = Me.IndexOf(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The constructor seeds two palettes and selects the first, so SelectedColorPalette is not
    ''' Nothing by default; selection is forwarded to the collection.
    ''' </summary>
    Public Class DisplayThresholds
        Private _colorpalettes As ColorPaletteCollection

        Public Sub New()
            Me.ColorPalettes = New ColorPaletteCollection
            Me.ColorPalettes.Add(New ColorPalette(Drawing.Color.GreenYellow, Drawing.Color.Red, Drawing.Color.Blue))
            Me.ColorPalettes.Add(New ColorPalette(Drawing.Color.LightGreen, Drawing.Color.LightPink, Drawing.Color.LightBlue))
            Me.SelectedColorPaletteIndex = 0
        End Sub

        Public Overridable Property ColorPalettes As ColorPaletteCollection
            Get
                Return Me._colorpalettes
            End Get
            Set(ByVal value As ColorPaletteCollection)
                Me._colorpalettes = value
            End Set
        End Property
        Public Overridable ReadOnly Property SelectedColorPalette As ColorPalette
            Get
                Return Me._colorpalettes.SelectedColorPalette
            End Get
        End Property
        Public Overridable Property SelectedColorPaletteIndex As Integer
            Get
                Return Me._colorpalettes.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                Me._colorpalettes.SelectedIndex = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Snapshot of the inputs of the last full draw; DrawBar compares against it to skip redrawing
    ''' when nothing changed.
    ''' </summary>
    Private __rng As RangeF
    Private __fvalue As Single
    Private __height As Integer
    Private __barforecolor As Drawing.Color
    Private __barbackcolor As Drawing.Color
    Private __barthresholdcolor As Drawing.Color
    Private __sourceobject As Py
    ''' <summary>
    ''' Set by a form resize so the next DrawBar redraws even when every other cached input matches;
    ''' Friend so other code in the assembly can force a redraw too.
    ''' </summary>
    Friend __somethingchanged As Boolean
    ''' <summary>
    ''' Captured from TopLevelControl on each paint so the form's Resize event reaches this control.
    ''' </summary>
    Private WithEvents __form As System.Windows.Forms.Form
    ''' <summary>
    ''' True while InvokeUpdatePresentationInitialize loads the track bar, so the ValueLow/ValueHigh
    ''' handlers don't write the loaded defaults back into the settings.
    ''' </summary>
    Private _updatepresentation_busy As Boolean = False
    ''' <summary>
    ''' Keeps UpdateButtonHystVisible from re-entering itself while it changes controls.
    ''' </summary>
    Private _updatebuttonhystvisible_busy As Boolean = False

    Private Sub __form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles __form.Resize
        Me.__somethingchanged = True
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Base painting runs before the checks, so the background is still drawn when there is no
        ' usable display.
        MyBase.OnPaint(e)
        If Me.IsDisposed Then Exit Sub
        If Me.Display Is Nothing Then Exit Sub
        If Me.Display.DisposedOrDisposing Then Exit Sub
        Me.__form = CType(Me.TopLevelControl, System.Windows.Forms.Form)
        Me.DrawBar(e.Graphics)
    End Sub
    ''' <summary>
    ''' Takes value, range and colors from Display, which must be set.
    ''' </summary>
    Public Sub DrawBar(ByVal g As System.Drawing.Graphics)
        Me.DrawBar(g, Me.Display.ThresholdReadValue, Me.Display.ThresholdMinimum, Me.Display.ThresholdMaximum, Me.Display.ThresholdColor, Me.Display.ForeColor, Me.Display.BackColor)
    End Sub

    ''' <summary>
    ''' Y spans the threshold minimum to maximum and X spans 0 to 1 across the width, so every zone
    ''' below is placed in value units vertically and in width fractions horizontally.
    ''' </summary>
    Public Sub DrawBar(ByVal g As System.Drawing.Graphics, ByVal fvalue As Single, ByVal fmin As Single, ByVal fmax As Single, ByVal barthresholdcolor As Drawing.Color, ByVal barForecolor As Drawing.Color, ByVal barBackcolor As Drawing.Color)
        ' The graphics are handed to _carsys before any early exit, so it always targets the
        ' current paint surface.
        Me._carsys.SetGraphics(g)

        Dim rng As New RangeF(fmin, fmax)
        ' A range whose Diff is zero or negative draws nothing and leaves the cache untouched, so
        ' a later valid range still draws.
        If rng.Diff <= 0 Then Exit Sub
        If barForecolor = System.Drawing.Color.Empty Then Exit Sub
        If barBackcolor = System.Drawing.Color.Empty Then Exit Sub
        If barthresholdcolor = System.Drawing.Color.Empty Then Exit Sub

        ' Skips the redraw when the range, value, height, the three colors and the presented
        ' source object all match the last draw and no resize was flagged.
        If Me.__rng = rng AndAlso Me.__fvalue = fvalue AndAlso _
        Me.__height = Me.Height AndAlso Me.__somethingchanged = False AndAlso _
        Me.__barforecolor = barForecolor AndAlso _
        Me.__barbackcolor = barBackcolor AndAlso _
        Me.__barthresholdcolor = barthresholdcolor AndAlso _
        Me.__sourceobject Is Me.Display.Presentation.PresentedSourceObject Then Exit Sub

        ' The cache is updated before drawing, so the next call with identical inputs is skipped.
        Me.__rng = rng
        Me.__fvalue = fvalue
        Me.__somethingchanged = False
        Me.__height = Me.Height
        Me.__barforecolor = barForecolor
        Me.__barbackcolor = barBackcolor
        Me.__barthresholdcolor = barthresholdcolor
        Me.__sourceobject = Me.Display.Presentation.PresentedSourceObject

        Me._carsys.SetRangeX(New Range(0, 1))
        Me._carsys.SetRangeY(rng)
        Me._carsys.DrawEmpty(barBackcolor)
        ' The font is replaced only when its size differs, so no new Font is created on every
        ' paint.
        If Me._carsys.Font.Size <> 5 Then Me._carsys.SetFont(New Drawing.Font("Arial", 5.0))

        ' Fills from the range minimum up to the read value; a value below the minimum leaves the
        ' bar empty.
        If fvalue >= Me.__rng.Min Then
            Using br As New Drawing.SolidBrush(barthresholdcolor)
                Me._carsys.DrawZone(New RangeF(0, 1), New RangeF(rng.Min, fvalue), br)
            End Using
        End If

        ' For analog thresholds the hot and cold bands sit in the middle half of the width (0.25
        ' to 0.75), each filled and then outlined in the fore color; digital low/high skips them.
        If Not Me.Display.ThresholdDigitalLowHigh Then
            Using pn As New Drawing.Pen(barForecolor)
                Using b As New Drawing.SolidBrush(Me.Display.ThresholdUserHotColor)
                    Me._carsys.DrawZone(New RangeF(0.25, 0.75), New RangeF(Me.Display.ThresholdUserHotValMin, Me.Display.ThresholdUserHotValMax), b)
                    Me._carsys.DrawRectangle(New RangeF(0.25, 0.75), New RangeF(Me.Display.ThresholdUserHotValMin, Me.Display.ThresholdUserHotValMax), pn)
                End Using
                Using b As New Drawing.SolidBrush(Me.Display.ThresholdUserCldColor)
                    Me._carsys.DrawZone(New RangeF(0.25, 0.75), New RangeF(Me.Display.ThresholdUserCldValMin, Me.Display.ThresholdUserCldValMax), b)
                    Me._carsys.DrawRectangle(New RangeF(0.25, 0.75), New RangeF(Me.Display.ThresholdUserCldValMin, Me.Display.ThresholdUserCldValMax), pn)
                End Using
            End Using
        End If

        ' Ticks and scale labels are drawn last, so they stay on top of the zones.
        Me._carsys.DrawRangeYticks(barForecolor, DALDATOR.Core.Enums.ScalingTickOption.TickTwoSides)
        Me._carsys.DrawRangeYscaling(barForecolor, System.Drawing.ContentAlignment.MiddleCenter)
    End Sub

    Public Sub UpdatePresentationDAQ()

        ' The constructor calls this before any display exists, so it returns at once there.
        If Me.Display Is Nothing Then Exit Sub

        ' Colors are assigned only when they differ, which avoids raising change events
        ' needlessly.
        If Me.ForeColor <> Me.Display.ForeColor Then Me.ForeColor = Me.Display.ForeColor
        If Me.BackColor <> Me.Display.BackColor Then Me.BackColor = Me.Display.BackColor
        Me._carsys.Invalidate()
    End Sub

    Public Overloads Sub InvokeUpdatePresentationInitialize()
        ' Before this control has a window, Mono asks only its own (.NET the display's): the
        ' display's thread is asked, so the window is not made on the reading thread.
        Dim owner As Control = If(Me.IsHandleCreated OrElse Me.Display Is Nothing, Me, Me.Display)
        ' The method re-invokes itself on the owner's thread and returns, so the body below runs
        ' only on the UI thread.
        If owner.InvokeRequired Then
            owner.Invoke(New Threading.ThreadStart(AddressOf Me.InvokeUpdatePresentationInitialize))
            Exit Sub
        End If
        Try

            ' A display being torn down is left as it is, without a change of visibility.
            If Me.Display IsNot Nothing AndAlso Me.Display.DisposedOrDisposing Then Exit Sub

            Me._carsys.Invalidate()

            ' Each failed precondition hides the whole control: no display, no _eP, a Measurable
            ' of 0, or masked settings.
            If Me.Display Is Nothing Then Me.Visible = False : Exit Sub
            If Me.Display._eP Is Nothing Then Me.Visible = False : Exit Sub
            If Me.Display._eP.ParameterData.Measurable = 0 Then Me.Visible = False : Exit Sub
            If Me.Display.Settings.Masked Then Me.Visible = False : Exit Sub
            If Not Me.DaldatorTrackBarDoubleControl1 Is Nothing Then
                If Me.Thresholds.SelectedColorPalette Is Nothing Then Me.Visible = False : Exit Sub

                ' Set before SetDefaultValues so the value-changed events raised while loading
                ' return early in their handlers.
                Me._updatepresentation_busy = True

                ' CInt rounds to whole numbers with banker's rounding (2.5 gives 2, 99.6 gives
                ' 100), matching the integer track bar and the range labels.
                Dim imax, imin As Integer
                imax = CInt(Me.Display.ThresholdMaximum)
                imin = CInt(Me.Display.ThresholdMinimum)

                Me.DaldatorTrackBarDoubleControl1.SetDefaultValues(imax, imin, Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotValue, Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldValue, 1, 1)
                ' One step or less makes the track bar meaningless: min 0 and max 1 give |1-0| =
                ' 1, so the track bar is hidden and the set-point buttons are disabled; max 100
                ' shows them.
                Dim b As Boolean = Math.Abs(imax - imin) > 1
                Me.DaldatorTrackBarDoubleControl1.Visible = b
                Me.Button_SwitchContactCld.Enabled = b
                Me.Button_SwitchContactHot.Enabled = b
                ' Both thumb color arguments get the same palette color.
                Me.DaldatorTrackBarDoubleControl1.SetTHUMHighColor(Me.Thresholds.SelectedColorPalette.ColorHot, Me.Thresholds.SelectedColorPalette.ColorHot)
                Me.DaldatorTrackBarDoubleControl1.SetTHUMLowColor(Me.Thresholds.SelectedColorPalette.ColorCld, Me.Thresholds.SelectedColorPalette.ColorCld)
                Me.Button_SwitchContactCld.ForeColor = Me.Thresholds.SelectedColorPalette.ColorCld
                Me.Button_SwitchContactHot.ForeColor = Me.Thresholds.SelectedColorPalette.ColorHot
                ' The range labels share the cold and hot colors of the set-point buttons.
                Me.Button_RangeMin.ForeColor = Me.Button_SwitchContactCld.ForeColor
                Me.Button_RangeMax.ForeColor = Me.Button_SwitchContactHot.ForeColor
                Me.Button_RangeMin.ForeColor = Me.Button_SwitchContactCld.ForeColor

                Me.Button_SwitchContactCldHys.ForeColor = Me.Thresholds.SelectedColorPalette.ColorCld
                Me.Button_SwitchContactHotHys.ForeColor = Me.Thresholds.SelectedColorPalette.ColorHot

                ' Shows the rounded limit followed by the unit, e.g. 100 and °C give "100°C".
                Me.Button_RangeMax.Text = String.Format("{0}{1}", imax, Me.Display._eP.ParameterData.Unit)
                Me.Button_RangeMin.Text = String.Format("{0}{1}", imin, Me.Display._eP.ParameterData.Unit)
                ' Captions and hysteresis visibility are refreshed before the control is shown.
                Me.UpdateButtonHotColdText()
                Me.UpdateButtonHystVisible()
                Me.Visible = True
                Me._updatepresentation_busy = False
            Else
                ' Without the track bar the control is hidden.
                Me.Visible = False
            End If

        Catch ex As Exception
            ' Errors are shown in a message box instead of being passed to the caller.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the four captions from the stored settings, e.g. a cold value of 5 with unit °C
    ''' gives "SP=5°C"; Display and _eP must be set.
    ''' </summary>
    Friend Sub UpdateButtonHotColdText()
        If Me.Display.DisposedOrDisposing Then
            Exit Sub
        End If
        Me.Button_SwitchContactCld.Text = String.Format("SP={0}{1}", Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldValue, Me.Display._eP.ParameterData.Unit)
        Me.Button_SwitchContactHot.Text = String.Format("SP={0}{1}", Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotValue, Me.Display._eP.ParameterData.Unit)
        Me.Button_SwitchContactCldHys.Text = String.Format("Hyst={0}{1}", Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldHyst, Me.Display._eP.ParameterData.Unit)
        Me.Button_SwitchContactHotHys.Text = String.Format("Hyst={0}{1}", Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotHyst, Me.Display._eP.ParameterData.Unit)

    End Sub

    Private WithEvents _display As DeviceParameterDisplayWithThresholds
    ''' <summary>
    ''' Assigning a different display reloads the presentation at once; assigning the same one does
    ''' nothing.
    ''' </summary>
    Public Overridable Property Display() As DeviceParameterDisplayWithThresholds
        Get
            Return Me._display
        End Get
        Set(ByVal value As DeviceParameterDisplayWithThresholds)
            If Me._display IsNot value Then
                Me._display = value
                Me.InvokeUpdatePresentationInitialize()
            End If
        End Set
    End Property


    Public Overrides Property BackColor As Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Saves the low thumb as the cold set point, refreshes the captions, then asks the display to
    ''' refresh.
    ''' </summary>
    Private Sub DaldatorTrackBarDoubleControl1_ValueLowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DaldatorTrackBarDoubleControl1.ValueLowChanged
        If Me._updatepresentation_busy Then Exit Sub
        Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserCldValue = Me.DaldatorTrackBarDoubleControl1.ValueLow
        UpdateButtonHotColdText()
        Me.Display.InvokeUpdatePresentationDAQ()
    End Sub

    ''' <summary>
    ''' Same as the low handler, but the high thumb becomes the hot set point.
    ''' </summary>
    Private Sub DaldatorTrackBarDoubleControl1_ValueHighChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DaldatorTrackBarDoubleControl1.ValueHighChanged
        If Me._updatepresentation_busy Then Exit Sub
        Me.Display.Settings.To.ToDeviceParameterThresholdSettings.ThresholdUserHotValue = Me.DaldatorTrackBarDoubleControl1.ValueHigh
        UpdateButtonHotColdText()
        Me.Display.InvokeUpdatePresentationDAQ()
    End Sub

    Private _thresholdsdata As DisplayThresholds
    Public Overridable Property Thresholds As DisplayThresholds
        Get
            Return Me._thresholdsdata
        End Get
        Set(ByVal value As DisplayThresholds)
            Me._thresholdsdata = value
        End Set
    End Property

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        Call Me.InitializeComponent()
        ' The range buttons stay disabled; they only label the limits.
        Me.Button_RangeMin.Enabled = False
        Me.Button_RangeMax.Enabled = False

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Thresholds = New DisplayThresholds

        'place font 
        Me.DeviceParameterFunctionSelectorCld.Font = Me.Button_RangeMax.Font
        Me.DeviceParameterFunctionSelectorHot.Font = Me.Button_RangeMax.Font

        ' No display is set yet, so this returns at once; the real load happens when Display is
        ' assigned.
        Me.UpdatePresentationDAQ()


    End Sub

    ''' <summary>
    ''' One handler serves all four buttons and picks the branch by sender. Hot must stay above the
    ''' current low thumb and cold below the high thumb, so the two set points cannot cross;
    ''' hysteresis must be at least 1.
    ''' </summary>
    Private Sub Button_SwitchContactCld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_SwitchContactCld.Click, Button_SwitchContactHot.Click, Button_SwitchContactCldHys.Click, Button_SwitchContactHotHys.Click
        Try


            If sender Is Me.Button_SwitchContactHot Then
                ' A valid entry is written back through the ByRef argument into the passed value.
                Me.DisplayInputBox("Hot point", Me.DaldatorTrackBarDoubleControl1.ValueHigh, Me.DaldatorTrackBarDoubleControl1.ValueLow, ">")

            ElseIf sender Is Me.Button_SwitchContactCld Then
                Me.DisplayInputBox("Cold point", Me.DaldatorTrackBarDoubleControl1.ValueLow, Me.DaldatorTrackBarDoubleControl1.ValueHigh, "<")


            ElseIf sender Is Me.Button_SwitchContactHotHys Then
                ' The hysteresis branches refresh the captions right after the edit.
                Me.DisplayInputBox("Hot point hysteresis", Me.Display.ThresholdUserHotHyst, 1, ">=")
                UpdateButtonHotColdText()
            ElseIf sender Is Me.Button_SwitchContactCldHys Then
                Me.DisplayInputBox("Cold point hysteresis", Me.Display.ThresholdUserCldHyst, 1, ">=")
                UpdateButtonHotColdText()
            End If


        Catch ex As Exception
            ' Errors go to the presentation's handler rather than a message box.
            Me.Display.Presentation.HandleException(ex)


        End Try
    End Sub

    ''' <summary>
    ''' value1 is the default text of the prompt. A cancelled or non-numeric entry fails TryParse
    ''' and changes nothing. A number that breaks the op test against value2 is reported, e.g. cold
    ''' with a high thumb of 80 and an entry of 85 gives "Cold point value must be &lt; 80". An
    ''' unknown op leaves valid False.
    ''' </summary>
    Friend Sub DisplayInputBox(ByVal prompt As String, ByRef value1 As String, ByVal value2 As Integer, ByVal op As String)
        Dim svalue As String
        svalue = InputBox(prompt, "Input", value1)
        Dim ivalue As Integer
        Dim valid As Boolean = False
        If Integer.TryParse(svalue, ivalue) = True Then
            Select Case op
                Case ">=" : valid = ivalue >= value2
                Case ">" : valid = ivalue > value2
                Case "<" : valid = ivalue < value2
                Case "<=" : valid = ivalue <= value2
            End Select
            ' Only a valid integer is written back through the ByRef value1.
            If valid Then value1 = ivalue : Exit Sub
            Try
                ' The exception is thrown and caught here so the message goes through the same
                ' HandleException path as other errors without leaving this method.
                Throw New Exception(String.Format("{0} value must be {1} {2}", prompt, op, value2))
            Catch ex As Exception
                Me.Display.Presentation.HandleException(ex)
            End Try
        End If
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As System.EventArgs)
        MyBase.OnBackColorChanged(e)
    End Sub

    ''' <summary>
    ''' Any change in enablement, visibility or selection of either selector re-evaluates the
    ''' hysteresis buttons.
    ''' </summary>
    Private Sub DeviceParameterFunctionSelectorCld_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceParameterFunctionSelectorCld.EnabledChanged, DeviceParameterFunctionSelectorHot.EnabledChanged
        Me.UpdateButtonHystVisible()
    End Sub

    Private Sub DeviceParameterFunctionSelectorCld_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceParameterFunctionSelectorCld.VisibleChanged, DeviceParameterFunctionSelectorHot.VisibleChanged
        Me.UpdateButtonHystVisible()
    End Sub

    Private Sub DeviceParameterFunctionSelectorCld_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DeviceParameterFunctionSelectorCld.SelectedIndexChanged, DeviceParameterFunctionSelectorHot.SelectedIndexChanged
        Me.UpdateButtonHystVisible()
    End Sub
    ''' <summary>
    ''' Each hysteresis button follows its selector. It is enabled when the selector is enabled. It
    ''' is visible only for analog thresholds, and only when the selector is both visible and
    ''' enabled.
    ''' </summary>
    Public Overridable Sub UpdateButtonHystVisible()
        If Me.Display Is Nothing OrElse Me.Display.DisposedOrDisposing Then Return
        If Me._updatebuttonhystvisible_busy Then Return

        Me._updatebuttonhystvisible_busy = True
        ' The selector colors come from the display's threshold colors, not from the palette.
        DeviceParameterFunctionSelectorHot.ForeColor = Me.Display.ThresholdUserHotColor
        DeviceParameterFunctionSelectorCld.ForeColor = Me.Display.ThresholdUserCldColor
        Me.Button_SwitchContactHotHys.Enabled = Me.DeviceParameterFunctionSelectorHot.Enabled
        Me.Button_SwitchContactCldHys.Enabled = Me.DeviceParameterFunctionSelectorCld.Enabled

        'problem with visible. somewhere in release version, the next two lines make the binding source to modify the form, and return an exception in setform
        Me.Button_SwitchContactHotHys.Visible = Not Me.Display.ThresholdDigitalLowHigh AndAlso Me.DeviceParameterFunctionSelectorHot.Visible AndAlso Me.DeviceParameterFunctionSelectorHot.Enabled
        Me.Button_SwitchContactCldHys.Visible = Not Me.Display.ThresholdDigitalLowHigh AndAlso Me.DeviceParameterFunctionSelectorCld.Visible AndAlso Me.DeviceParameterFunctionSelectorCld.Enabled
        Me._updatebuttonhystvisible_busy = False
    End Sub
End Class
End Namespace
