' Windows Forms test window on DALDATORBaseForm: the constructor sets button images and passes the
' buttons to BindElements, and the _EElementEvent handler dispatches by element name and always
' ends with UpdateGui. OnGuiUpdating then recomputes button enabled and checked states from the
' current element. TopMost and DebugIdle are read from BaseSettings on Load and written back with
' WindowState on saving, keyed by the product name. Closing asks for confirmation.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Classes.ApplicationEx
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace Classes
<TypeConverter(GetType(ExpandableObjectConverter))> _
<DebuggerDisplay("{ToString}")> _
<ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
<DefaultEvent("_EError")>
Public Class DALDATORTestForm
    Inherits DALDATORBaseForm

    Public Sub New()

        ' Diese Methode ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'setup
        Helper.Strings.BelriLorTechnologiesGmbHStringBuilder(Me.Name)
        ' The empty Finally catches nothing: a failing resource throws out of the constructor and
        ' skips BindElements.
        Try
            Button_Save.Image = My.Resources.Open_16
            Button_Open.Image = My.Resources.Open_16
            Button_New.Image = My.Resources.NewFile_16
            Button_Dispose.Image = My.Resources.NothingSymbol16x16
            ApplicationToolStripMenuItem.Image = My.Resources.LUMA16x16
            Me.TopMost = Debug.TopMost
        Finally
        End Try

        ' Besides the four file buttons, Restart, DebugIdle and TopMost are bound so their clicks
        ' reach the name switch below.
        MyBase.BindElements(New Object() {Button_Dispose, Button_New, Button_Open, Button_Save, Button_Restart, Button_DebugIdle, Button_TopMost})

        BaseClass.ClassChilds.AddRange(New Object() {})

    End Sub

    Private Sub DALDATORTestForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Shown follows Load, so the TopMost value restored into Button_TopMost takes effect here.
        Me.TopMost = Button_TopMost.Checked
        Me.Focus()
    End Sub
    Private Sub DALDATORTestForm__EElementEvent(ByVal sender As Object, ByVal e As Object) Handles Me._EElementEvent
        Try
            ' sender is Object, so Name is late-bound; elements are matched by name, and the file
            ' buttons fall to Case Else.
            Select Case sender.Name
                Case Button_Restart.Name
                    Restart(Me)
                Case Button_DebugIdle.Name
                    SetOnIdleEnabled(Not Debug.DebugIdle)
                Case Button_TopMost.Name
                    Me.TopMost = Not Me.TopMost
                Case Else
                    IgnoreNextGuiUpdate()
            End Select
        Catch ex As Exception
            ' Finally still runs UpdateGui, so buttons refresh after a failure too.
            SetError(ex)
        Finally
            UpdateGui()
        End Try

    End Sub

    Private Sub DALDATORTestForm__EError(sender As Object, e As EventArgs.ErrorEventArgs) Handles Me._EError

        DALDATOR.Framework.Core.Classes.DALDATORErrorClass.ShowMsgBox(e)

    End Sub

    Private Sub DALDATORTestForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' An already cancelled close returns at once, which also skips MyBase.OnFormClosing and so
        ' raises no FormClosing event; otherwise MyBase runs after the prompt and handlers see the
        ' updated Cancel.
        If e.Cancel Then Exit Sub
        e.Cancel = HandleMessageBoxShow()
        MyBase.OnFormClosing(e)
    End Sub
    ''' <summary>
    ''' True (cancel) only for No; overridable so a derived form can replace the prompt.
    ''' </summary>
    Protected Overridable Function HandleMessageBoxShow() As Boolean
        Return MessageBox.Show("Close ?",
                               My.Application.Info.ProductName,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.No
    End Function

    Private Sub DALDATORTestForm__ESettingsLoaded(sender As Object, e As EventArgs.SettingsEventArgs) Handles Me._ESettingsLoaded

    End Sub
    Private Sub DALDATORTestForm__Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim vClassName As String = My.Application.Info.ProductName
        ' Keys are ProductName plus a suffix, e.g. product "App" reads "App.TopMost"; False is the
        ' default when nothing is stored.
        Me.Button_TopMost.Checked = CBool(BaseSettings.Get(vClassName & ".TopMost", False))
        Me.Button_DebugIdle.Checked = CBool(BaseSettings.Get(vClassName & ".DebugIdle", False))
        ' DebugIdle is applied at once, not only shown on the button.
        SetOnIdleEnabled(Me.Button_DebugIdle.Checked)
    End Sub

    Private Sub DALDATORTestForm__ESettingsSaving(sender As Object, e As EventArgs.SettingsEventArgs) Handles Me._ESettingsSaving
        Dim vClassName As String = My.Application.Info.ProductName
        e.BaseSettings.Set(vClassName & ".TopMost", Me.Button_TopMost.Checked)
        e.BaseSettings.Set(vClassName & ".DebugIdle", Me.Button_DebugIdle.Checked)
        e.BaseSettings.Set(vClassName & ".WindowState", Me.WindowState)
    End Sub

    Protected Overrides Sub OnGuiUpdating(ByVal e As EventArgs.GuiUpdatingEventArgs)
        MyBase.OnGuiUpdating(e)
        Me.Button_New.Enabled = (e.Element Is Nothing) OrElse e.IsNullOrEmpty
        Me.Button_Open.Enabled = (e.Element Is Nothing) OrElse e.IsNullOrEmpty
        Me.Button_Save.Enabled = e.IsNotNullOrEmpty
        Me.Button_Dispose.Enabled = e.IsNotNullOrEmpty
        Me.Button_Restart.Enabled = BaseClass.IsNotNullOrEmpty
        Me.Button_DebugIdle.Enabled = BaseClass.IsNotNullOrEmpty
        ' Checked states are resynced from Debug.DebugIdle and TopMost on each update, so toggles
        ' from the click handler appear after UpdateGui.
        Me.Button_DebugIdle.Checked = Debug.DebugIdle
        Me.Button_TopMost.Enabled = BaseClass.IsNotNullOrEmpty
        Me.Button_TopMost.Checked = Me.TopMost

        If e.Element Is Nothing Then Me.Label_Status.Text = "To begin create a New() instance" Else _
         Me.Label_Status.Text = e.Element.ToString
    End Sub


#Region "Properties"


#End Region


#Region "Propertys & Events"


#End Region


#Region "Methods"
    ''' <summary>
    ''' Widening conversion lets the form be passed where a DALDATORBaseClass is expected, yielding
    ''' its BaseClass.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal vDALDATORTestForm As DALDATORTestForm) As DALDATORBaseClass
        Return vDALDATORTestForm.BaseClass
    End Operator

#End Region

End Class
End Namespace
