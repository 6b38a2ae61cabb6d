' A Windows Forms user control that wraps a palettes object held in _vDALDATORPalettesClass1,
' passing the palette interface calls straight to it and raising that object's events again as its
' own. A combo box and an "INV" check box drive selection and inversion. Each selected-palette
' change flows back through DALDATORPalettesControl__ESelectedPaletteChanged, which pushes the
' image, the selected item and the inverted flag into the child controls. Every programmatic
' update sets Tag to "FLAG_IgnoreEvent" around it, so the change handlers return instead of
' calling back into the palettes object. A timer blinks the settings button while the USER palette
' is selected, until its dialog is opened.
#Region " IMPORTS "

Imports System.IO
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

#End Region

<System.ComponentModel.DefaultEvent("_ESelectedPaletteChanged")> _
Partial Public Class DALDATORPalettesControl
    Implements IPalettesControl

#Region " EVENTS & ACCESSORS "

    ''' <summary>
    ''' Raised by OnDisposed when the wrapped object reports that its selected palette was disposed;
    ''' the handler further down clears the picture.
    ''' </summary>
    Public Event _ESelectedPaletteDisposed(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Implements DALDATOR.Core.INTERFACEs.IPaletteEvents._EDisposed
    Public Event _ESelectedPaletteChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Implements DALDATOR.Core.INTERFACEs.IPalettesEvents._ESelectedPaletteChanged

#End Region

#Region " PROPERTIES "

    ''' <summary>
    ''' The first tick comes at the timer's default interval; _vTimer_Tick then sets the interval to
    ''' 410 ms.
    ''' </summary>
    Private WithEvents _vBlinkTimer As New Timer
    Private WithEvents _vBlinkImage As Bitmap
    ''' <summary>
    ''' Set when the user picks the USER palette in the combo while the control is visible; cleared
    ''' when the config dialog is shown. It drives the blinking in _vTimer_Tick.
    ''' </summary>
    Private _vBlinkUser3ColorPaletteConfigButton As Boolean
    Friend _tooltip As ToolTip

#End Region

#Region " BUILT IN CONTROLS EVENTS "

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            ' Skips calls that come from programmatic assignments wrapped in the guard tag, so
            ' they are not treated as user selections.
            If ComboBox1.Tag = "FLAG_IgnoreEvent" Then Return

            Me.SelectPaletteByRef(DirectCast(ComboBox1.SelectedItem, IPalette))
            ' The USER palette is recognised by comparing its name with the enum member's text,
            ' not by reference.
            If Me.SelectedPalette.Name = DALDATOR.Core.Enums.Palettes.USER.ToString() Then
                _vBlinkUser3ColorPaletteConfigButton = Me.Visible
            End If
        Catch ex As Exception
            ' The error is recorded and then cleared at once, so a failed selection is swallowed
            ' and the combo reverts to the palette that is still selected.
            BaseClass.SetError(ex, False)
            BaseClass.ClearLastError()

            ComboBox1.Tag = "FLAG_IgnoreEvent"
            ComboBox1.SelectedItem = Me.SelectedPalette
            ComboBox1.Tag = Nothing
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            If CheckBox1.Tag = "FLAG_IgnoreEvent" Then Return
            ' Returns silently when no palettes object has been assigned yet.
            If _vDALDATORPalettesClass1 Is Nothing Then Return

            SetInverted(CheckBox1.Checked)
        Catch ex As Exception
            BaseClass.SetError(ex, False)
            BaseClass.ClearLastError()

            CheckBox1.Tag = "FLAG_IgnoreEvent"
            CheckBox1.Checked = Me.SelectedPalette.Inverted
            CheckBox1.Tag = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Applies the flag to every palette, not only the selected one, then fires a single change
    ''' notification so the picture and check box show the new state.
    ''' </summary>
    Public Overridable Sub SetInverted(ByVal value As Boolean)
        For Each eachPalette As IPalette In _vDALDATORPalettesClass1.Palettes
            eachPalette.SetInverted(value)
        Next

        _vDALDATORPalettesClass1.PerformSelectedPaletteChanged()
    End Sub
    ''' <summary>
    ''' Reparents the combo and check box onto the filled picture box so they sit over the image,
    ''' then nudges them by pixels. The button gets Top +2, Height +2 and then Height -2, so its net
    ''' height is unchanged.
    ''' </summary>
    Public Overridable Sub SetFilled()
        Me.PictureBoxEx1.Dock = DockStyle.Fill
        Me.ComboBox1.Parent = Me.PictureBoxEx1
        Me.CheckBox1.Parent = Me.PictureBoxEx1
        Me.ComboBox1.Size -= New Size(5, 0)
        With Me.CheckBox1
            .Top += 2
        End With
        With Me.ComboBox1
            .Top += 1
            .Width -= 3
        End With

        With Me.Button_User3ColorPaletteConfig
            .Left -= 5
            .Top += 2
            .Height += 2
        End With
        With Me.Button_User3ColorPaletteConfig
            .Size -= New Size(0, 2)
        End With
    End Sub

#End Region

#Region " WRAPPED CLASS EVENTS "

    ''' <summary>
    ''' The handlers in this region only relay the wrapped object's events through this control's
    ''' On* methods.
    ''' </summary>
    Private Sub _vDALDATORPalettesClass1__EError(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ErrorEventArgs) Handles _vDALDATORPalettesClass1._EError
        Me.OnError(e)
    End Sub

    Private Sub _vDALDATORPalettesClass1__ESelectedPaletteChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Handles _vDALDATORPalettesClass1._ESelectedPaletteChanged
        Me.OnSelectedPaletteChanged(e)
    End Sub
    Private Sub _vDALDATORPalettesClass1__ESelectedPaletteDisposed(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Handles _vDALDATORPalettesClass1._ESelectedPaletteDisposed
        Me.OnDisposed(e)
    End Sub
    Public Overridable Sub OnDisposed(ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Implements DALDATOR.Core.INTERFACEs.IPaletteEvents.OnDisposed
        ' When Basics.Invokable(Me) is true, the method calls itself again through Parent.Invoke
        ' and returns, so the event is raised once, from the invoked call. Parent must not be
        ' Nothing on that path.
        If Basics.Invokable(Me) Then
            Me.Parent.Invoke(New IPaletteEvents.OnDisposedDelegate(AddressOf OnDisposed), New Object() {e})
            Return
        End If

        RaiseEvent _ESelectedPaletteDisposed(Me, e)
    End Sub

    Public Overridable Sub OnSelectedPaletteChanged(ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Implements DALDATOR.Core.INTERFACEs.IPalettesEvents.OnSelectedPaletteChanged
        If Basics.Invokable(Me) Then
            Me.Parent.Invoke(New IPalettesEvents.OnSelectedPaletteChangedDelegate(AddressOf OnSelectedPaletteChanged), New Object() {e})
            Return
        End If

        RaiseEvent _ESelectedPaletteChanged(Me, e)
    End Sub


    Public Overridable Sub SetPalettes(ByVal vPalettes() As DALDATOR.Core.INTERFACEs.IPalette) Implements DALDATOR.Core.INTERFACEs.IPalettes.SetPalettes
        _vDALDATORPalettesClass1.SetPalettes(vPalettes)
    End Sub
    ''' <summary>
    ''' Because the field is declared WithEvents, assigning it moves the Handles bindings to the new
    ''' object.
    ''' </summary>
    Public Sub SetPalettesImpl(ByVal vPalettesImpl As DALDATOR.Core.INTERFACEs.IPalettes) Implements DALDATOR.Core.INTERFACEs.IPalettesControl.SetPalettesImpl
        _vDALDATORPalettesClass1 = vPalettesImpl
    End Sub

    Public Overridable Sub SelectPaletteByRef(ByVal vPaletteImpl As DALDATOR.Core.INTERFACEs.IPalette) Implements DALDATOR.Core.INTERFACEs.IPalettes.SelectPaletteByRef
        _vDALDATORPalettesClass1.SelectPaletteByRef(vPaletteImpl)
    End Sub
    Public Sub SelectNextPalette() Implements DALDATOR.Core.INTERFACEs.IPalettes.SelectNextPalette
        _vDALDATORPalettesClass1.SelectNextPalette()
    End Sub
    Public Overridable Sub SelectPaletteByName(ByVal vPaletteName As DALDATOR.Core.Enums.Palettes) Implements DALDATOR.Core.INTERFACEs.IPalettes.SelectPaletteByName
        _vDALDATORPalettesClass1.SelectPaletteByName(vPaletteName)
    End Sub
    Public Sub PerformSelectedPaletteChanged() Implements DALDATOR.Core.INTERFACEs.IPalettes.PerformSelectedPaletteChanged
        _vDALDATORPalettesClass1.PerformSelectedPaletteChanged()
    End Sub


    Public ReadOnly Property PalettesImpl() As DALDATOR.Core.INTERFACEs.IPalettes Implements DALDATOR.Core.INTERFACEs.IPalettesControl.PalettesImpl
        Get
            Return _vDALDATORPalettesClass1
        End Get
    End Property
    Public Overridable ReadOnly Property Palette(ByVal vIndex As Integer) As DALDATOR.Core.INTERFACEs.IPalette Implements DALDATOR.Core.INTERFACEs.IPalettes.Palette
        Get
            Return _vDALDATORPalettesClass1.Palette(vIndex)
        End Get
    End Property
    Public Overridable ReadOnly Property SelectedPalette() As DALDATOR.Core.INTERFACEs.IPalette Implements DALDATOR.Core.INTERFACEs.IPalettes.SelectedPalette
        Get
            Return _vDALDATORPalettesClass1.SelectedPalette
        End Get
    End Property
    Public Overridable ReadOnly Property Palettes() As DALDATOR.Core.INTERFACEs.IPalette() Implements DALDATOR.Core.INTERFACEs.IPalettes.Palettes
        Get
            Return _vDALDATORPalettesClass1.Palettes
        End Get
    End Property


    Public ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IPalettes.IsDisposed
        Get
            Return _vDALDATORPalettesClass1.IsDisposed
        End Get
    End Property

#End Region

#Region " INITALISATION "


    ''' <summary>
    ''' Most members use this field without a null check, so it must be assigned through
    ''' SetPalettesImpl before they run.
    ''' </summary>
    Private WithEvents _vDALDATORPalettesClass1 As DALDATORPalettesClass

    Public Sub New()

        ' Cet appel est requis par le Concepteur.
        InitializeComponent()

        ' SetPalettesImpl assigns _vDALDATORPalettesClass1, and the lines below read that
        ' field, so this call has to come first.
        MyBase.NewDaldatorControl(New DALDATORPalettesClass, AddressOf SetPalettesImpl)
        Basics.InitToolTip(_tooltip)
        _tooltip.SetToolTip(Me.CheckBox1, "Invert selected palette")
        Me.CheckBox1.Text = "INV"


        Me.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        Dim maxtextwidth As Integer = 0
        Dim actualTextWidth As Integer = 0
        ' The drop-down is sized from the widest palette name plus 57 px; for example, a widest
        ' name of 80 px gives 137 px.
        For Each eachPalette As IPalette In Me.Palettes
            actualTextWidth = TextRenderer.MeasureText(eachPalette.Name, Me.ComboBox1.Font).Width
            If actualTextWidth > maxtextwidth Then maxtextwidth = actualTextWidth
        Next
        Me.ComboBox1.DropDownWidth = maxtextwidth + 5 + 50 + 2
        ' The height is one text line per palette plus one spare; six palettes with 15 px lines
        ' give 105 px.
        Me.ComboBox1.DropDownHeight = TextRenderer.MeasureText("FLAG", Me.ComboBox1.Font).Height * (Me.Palettes.Length + 1)

        ' Binding the data source can change the combo's selection, so it happens under the guard
        ' tag to avoid a SelectPaletteByRef. The explicit notification afterwards then syncs the
        ' image, the combo and the check box to the real selection.
        Me.ComboBox1.Tag = "FLAG_IgnoreEvent"
        Me.ComboBox1.DataSource = _vDALDATORPalettesClass1.Palettes
        ComboBox1.Tag = Nothing
        _vDALDATORPalettesClass1.PerformSelectedPaletteChanged()

        Me.Button_User3ColorPaletteConfig.Image = My.Resources.Settings
        Me.Button_User3ColorPaletteConfig.Cursor = Cursors.Hand
        SetState()


        ' Starts the blink loop; SetState runs again on every tick.
        Me._vBlinkTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Every assignment to a child control is wrapped in the guard tag, so refreshing the UI does
    ''' not trigger SelectPaletteByRef or SetInverted again.
    ''' </summary>
    Private Sub DALDATORPalettesControl__ESelectedPaletteChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Handles Me._ESelectedPaletteChanged
        Me.PictureBoxEx1.Image = e.Image
        ComboBox1.Tag = "FLAG_IgnoreEvent"
        Me.ComboBox1.SelectedItem = e.PaletteImpl
        ComboBox1.Tag = Nothing
        CheckBox1.Tag = "FLAG_IgnoreEvent"
        CheckBox1.Checked = e.Inverted
        CheckBox1.Tag = Nothing
    End Sub
    Private Sub DALDATORPalettesControl__ESelectedPaletteDisposed(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PaletteChangedEventArgs) Handles Me._ESelectedPaletteDisposed
        Me.PictureBoxEx1.Image = Nothing
    End Sub
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_User3ColorPaletteConfig.Click
        ShowUser3ColorPaletteDialog()
    End Sub
    Private Sub DALDATORPalettesControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The timer is stopped first so no tick touches the button after disposal.
        _vBlinkTimer.Enabled = False
        _vBlinkTimer.Dispose()
        ' IsDisposed here is this class's property, which reports the wrapped object, so an
        ' already-disposed palettes object is not disposed twice.
        If Me.IsDisposed Then Return
        _vDALDATORPalettesClass1.Dispose()
    End Sub

    Public Overrides Function ToString() As String
        ' Falls back to the base text until a palettes object is assigned.
        If Me.PalettesImpl Is Nothing Then Return MyBase.ToString
        Return Me.PalettesImpl.ToString
    End Function

#End Region

#Region " OTHER "

    Public Function ShowUser3ColorPaletteDialog() As DialogResult Implements DALDATOR.Core.INTERFACEs.IPalettes.ShowUser3ColorPaletteDialog
        ' Clearing the flag before showing the dialog lets the next tick restore the steady image.
        _vBlinkUser3ColorPaletteConfigButton = False
        Return _vDALDATORPalettesClass1.ShowUser3ColorPaletteDialog()
    End Function
    Public Sub SetState()
        SetState_Button()
    End Sub
    Public Sub SetState_Button()
        With Me.Button_User3ColorPaletteConfig
            ' The If yields 0 or 1, which converts to False or True; the button is enabled only
            ' when the selected palette's name is USER.
            .Enabled = If(Me.SelectedPalette Is Nothing OrElse Me.SelectedPalette.Name <> DALDATOR.Core.Enums.Palettes.USER.ToString, 0, 1)
        End With
    End Sub
    ''' <summary>
    ''' Checks against the image use reference identity with the cached _vBlinkImage. A disabled
    ''' button, or an enabled one that is not blinking, gets the image shown once and is then left
    ''' alone. An enabled blinking button alternates between the image and no image on each tick,
    ''' about 0.82 s per full cycle.
    ''' </summary>
    Private Sub _vTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _vBlinkTimer.Tick
        With Me.Button_User3ColorPaletteConfig
            SetState()
            Me._vBlinkTimer.Interval = 410

            If _vBlinkImage Is Nothing Then _vBlinkImage = My.Resources.Settings
            If (Not .Enabled) Then
                If .Image Is _vBlinkImage Then Return
                .Image = _vBlinkImage
                Return
            Else
                If Not _vBlinkUser3ColorPaletteConfigButton Then
                    If .Image Is _vBlinkImage Then Return
                    .Image = _vBlinkImage
                    Return
                Else
                    If .Image Is Nothing Then
                        .Image = _vBlinkImage
                    Else
                        .Image = Nothing
                    End If
                End If
            End If
        End With
    End Sub


    Public ReadOnly Property User3ColorPalette() As IUser3ColorPalette Implements DALDATOR.Core.INTERFACEs.IPalettesControl.User3ColorPalette
        Get
            ' Unlike the other members, this property checks for a missing palettes object and
            ' returns Nothing instead of failing.
            If _vDALDATORPalettesClass1 Is Nothing Then Return Nothing
            Return _vDALDATORPalettesClass1.User3ColorPalette
        End Get
    End Property


#End Region

End Class
