' Turns a base form into a small test window: toolbar buttons are bound to the base class, their
' element events are routed to restart, idle and top-most actions, and every GUI update
' re-evaluates which buttons are enabled. The TopMost and DebugIdle choices are saved through the
' settings events under keys prefixed with the product name and read back in Load. Closing asks
' for confirmation first. Errors raised by the base class are shown as message boxes.
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
''' <summary>
''' This is a test form, to show and base some logic
''' </summary>
<System.Diagnostics.DebuggerDisplay("{ToString}"), _
 System.ComponentModel.DefaultEvent("_EError"), _
 System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), _
 System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
Public Class DALDATORTestForm
    Inherits DALDATORBaseForm
#Region "New()"

    ''' <summary>
    ''' Image assignment and binding must follow InitializeComponent, because the buttons exist only
    ''' after it runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Helper.Strings.BelriLorTechnologiesGmbHStringBuilder(Me.Name)

        Try
            Button_Save.Image = My.Resources.Open_16
            Button_Open.Image = My.Resources.Open_16
            Button_New.Image = My.Resources.NewFile_16
            Button_Dispose.Image = My.Resources.NothingSymbol16x16
            ApplicationToolStripMenuItem.Image = My.Resources.LUMA16x16

            ' This start value is temporary: Shown later replaces it with Button_TopMost.Checked,
            ' which Load has filled from the saved settings.
            TopMost = Debug.TopMost
        Finally

        End Try
        ' These are the buttons the element-event handler below tells apart by their Name.
        BindElements(New Object() {Button_Dispose, _
                                   Button_New, _
                                   Button_Open, _
                                   Button_Save, _
                                   Button_Restart, Button_DebugIdle, _
                                   Button_TopMost})

        'Example how to set a not-covered childs. This is in few case needed!
        BaseClass.ClassChilds.AddRange(New System.Collections.Generic.List(Of Object)(New Object() {}))
    End Sub

#End Region
#Region "Form | Load | FormClosing"

    ''' <summary>
    ''' Shown fires after Load, so the checkbox already holds the stored TopMost value when it is
    ''' applied here.
    ''' </summary>
    Private Sub DALDATORTestForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TopMost = Button_TopMost.Checked
        Focus()
    End Sub
    ''' <summary>
    ''' Restart, DebugIdle and TopMost are matched by the sender's Name. Any other sender calls
    ''' IgnoreNextGuiUpdate before the UpdateGui in Finally. Exceptions go to BaseClass.SetError
    ''' instead of escaping, and UpdateGui runs on every path.
    ''' </summary>
    Private Sub DALDATORTestForm__EElementEvent(ByVal sender As Object, ByVal e As Object) Handles MyBase._EElementEvent
        Try
            Select Case sender.Name
                Case Button_Restart.Name
                    ApplicationEx.Restart(Me)
                Case Button_DebugIdle.Name
                    ' Passes the inverse of the current Debug.DebugIdle, so each click flips idle
                    ' handling.
                    ApplicationEx.SetOnIdleEnabled(Not Debug.DebugIdle)
                Case Button_TopMost.Name
                    TopMost = Not TopMost
                Case Else
                    MyBase.IgnoreNextGuiUpdate()
            End Select
        Catch ex As Exception
            BaseClass.SetError(ex)
        Finally
            MyBase.UpdateGui()
        End Try
    End Sub


    ''' <summary>
    ''' Errors reported by the base class reach the user here as a message box.
    ''' </summary>
    Private Sub DALDATORTestForm__EError(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ErrorEventArgs) Handles MyBase._EError
        DALDATORErrorClass.ShowMsgBox(e)
    End Sub

    Private Sub DALDATORTestForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' When an earlier handler has already cancelled, the prompt is skipped and
    ''' MyBase.OnFormClosing is not called, so the FormClosing event is not raised. Otherwise a No
    ''' answer sets Cancel before the base raises the event.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If e.Cancel Then

        Else
            e.Cancel = HandleMessageBoxShow()
            MyBase.OnFormClosing(e)
        End If

        
    End Sub


    ''' <summary>
    ''' Returns True, meaning cancel the close, only when the user answers No. A subclass can
    ''' override this to return False and close without asking.
    ''' </summary>
    Protected Overridable Function HandleMessageBoxShow() As Boolean
        Return system.Windows.Forms.MessageBox.Show("Close ?", My.Application.Info.ProductName, _
        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No
    End Function

    Private Sub DALDATORTestForm__ESettingsLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Handles MyBase._ESettingsLoaded

    End Sub

    ''' <summary>
    ''' Keys are the product name plus a suffix, e.g. "App.TopMost", and both default to False when
    ''' nothing is stored.
    ''' </summary>
    Private Sub DALDATORTestForm__Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String = My.Application.Info.ProductName
        Button_TopMost.Checked = BaseClass.BaseSettings.Get(s & ".TopMost", False)
        Button_DebugIdle.Checked = BaseClass.BaseSettings.Get(s & ".DebugIdle", False)
        ApplicationEx.SetOnIdleEnabled(Button_DebugIdle.Checked)
    End Sub

    ''' <summary>
    ''' Writes under the same product-name keys that Load reads. WindowState is stored as its
    ''' integer enum value.
    ''' </summary>
    Private Sub DALDATORTestForm__ESettingsSaving(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Handles MyBase._ESettingsSaving
        Dim s As String = My.Application.Info.ProductName
        e.BaseSettings.Set(s & ".TopMost", Button_TopMost.Checked)
        e.BaseSettings.Set(s & ".DebugIdle", Button_DebugIdle.Checked)
        e.BaseSettings.Set(s & ".WindowState", CInt(WindowState))
    End Sub
#End Region
#Region "UpdateGui"
    ''' <summary>
    ''' New and Open are enabled only while there is no element or it is empty. Save and Dispose are
    ''' enabled only when it is not. The checkboxes mirror the live TopMost and DebugIdle state, not
    ''' the stored settings.
    ''' </summary>
    Protected Overrides Sub OnGuiUpdating(ByVal e As DALDATOR.Core.EventArgs.GuiUpdatingEventArgs)
        MyBase.OnGuiUpdating(e)
        Button_New.Enabled = (e.Element Is Nothing OrElse e.IsNullOrEmpty)
        Button_Open.Enabled = (e.Element Is Nothing OrElse e.IsNullOrEmpty)
        Button_Save.Enabled = e.IsNotNullOrEmpty
        Button_Dispose.Enabled = e.IsNotNullOrEmpty
        Button_Restart.Enabled = BaseClass.IsNotNullOrEmpty
        Button_DebugIdle.Enabled = BaseClass.IsNotNullOrEmpty
        Button_DebugIdle.Checked = Debug.DebugIdle
        Button_TopMost.Enabled = BaseClass.IsNotNullOrEmpty
        Button_TopMost.Checked = TopMost
        If e.Element Is Nothing Then
            Label_Status.Text = "To begin create a New() instance"
        Else
            Label_Status.Text = e.Element.ToString
        End If
    End Sub
#End Region

#Region "OpreatorsTypeCast"
    Public Shared Widening Operator CType(ByVal vDALDATORTestForm As DALDATORTestForm) As DALDATORBaseClass
        ' DirectCast throws if BaseClass is not a DALDATORBaseClass.
        Return DirectCast(vDALDATORTestForm.BaseClass, DALDATORBaseClass)
    End Operator
#End Region

End Class
End Namespace
