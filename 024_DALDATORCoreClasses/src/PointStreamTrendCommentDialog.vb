' Modal dialog for typing a comment into a rich text box and returning OK or Cancel, with a check
' box that mirrors the DontShowAgain setting. Escape cancels through CancelButton. Plain Enter is
' not bound to accept, so it can break lines in the text, while Ctrl+Enter clicks Accept. The
' DontShowAgain property and the check box keep each other in step. The check box's Tag serves as
' a flag so that the property's own update of the box is not written back into it.
Imports System.Windows.Forms

''' <summary>
''' A Modal Message Dialog for Options "Continue" or cancel
''' </summary>
''' <remarks></remarks>
Public Class PointStreamTrendCommentDialog
    Inherits Form

#Region "Initialize"
    Public Sub New()
        MyBase.new()
        InitializeComponent()

        Me.Button_Accept.Image = My.Resources.Continue_16
        Me.Icon = My.Resources.Comment

        Me.Text = "Comment:"
        ' The form must see keys first so its KeyDown can catch Ctrl+Enter before the rich text
        ' box handles it.
        Me.KeyPreview = True
        Me.CancelButton = Me.Button_cancel
        Me.AcceptButton = Nothing
    End Sub
#End Region

    Private Sub Button_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Accept.Click
        DialogResult = windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Button_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cancel.Click
        DialogResult = windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub PointStreamTrendCommentDialog_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
                ' Stops the Enter from also reaching the rich text box as a new line.
                e.SuppressKeyPress = True
                Me.Button_Accept.PerformClick()
            End If
        End If
    End Sub



    Public Property CommentText() As String
        Get
            Return RichTextBox1.Text
        End Get
        Set(ByVal Value As String)
            RichTextBox1.Text = Value
        End Set
    End Property

    Private Sub PointStreamTrendCommentDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        RichTextBox1.Focus()
        ' Selecting all preset text lets the user replace it simply by typing.
        RichTextBox1.SelectAll()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_dontShowAgain.CheckedChanged
        ' The Tag is set only while the DontShowAgain setter changes the box, so that change is
        ' not fed back into the property.
        If CheckBox_dontShowAgain.Tag = "ignoreEvent" Then Exit Sub
        DontShowAgain = CheckBox_dontShowAgain.Checked
    End Sub

    Private _dontShowAgain As Boolean

    Public Property DontShowAgain() As Boolean
        Get
            Return _dontShowAgain
        End Get
        Set(ByVal Value As Boolean)
            ' Returning early on an unchanged value leaves the check box untouched.
            If _dontShowAgain = Value Then
                Return
            Else
                _dontShowAgain = Value
                CheckBox_dontShowAgain.Tag = "ignoreEvent"
                CheckBox_dontShowAgain.Checked = Value
                CheckBox_dontShowAgain.Tag = Nothing
            End If
        End Set
    End Property


End Class
