Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckMessageBox
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Panel_abort_yes_ok = New System.Windows.Forms.Panel()
        Me.Button_abort_yes_ok = New System.Windows.Forms.Button()
        Me.Panel_retry_no = New System.Windows.Forms.Panel()
        Me.Button_retry_no = New System.Windows.Forms.Button()
        Me.Panel_cancel_ignore = New System.Windows.Forms.Panel()
        Me.Button_cancel_ignore = New System.Windows.Forms.Button()
        Me.Label_text = New System.Windows.Forms.Label()
        Me.Label_icon = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel_abort_yes_ok.SuspendLayout()
        Me.Panel_retry_no.SuspendLayout()
        Me.Panel_cancel_ignore.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Controls.Add(Me.Panel_abort_yes_ok)
        Me.Panel1.Controls.Add(Me.Panel_retry_no)
        Me.Panel1.Controls.Add(Me.Panel_cancel_ignore)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 108)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(491, 48)
        Me.Panel1.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoEllipsis = True
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBox1.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.CheckBox1.Size = New System.Drawing.Size(216, 48)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Dont show again" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dont show again" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dont show again"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Panel_abort_yes_ok
        '
        Me.Panel_abort_yes_ok.Controls.Add(Me.Button_abort_yes_ok)
        Me.Panel_abort_yes_ok.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_abort_yes_ok.Location = New System.Drawing.Point(216, 0)
        Me.Panel_abort_yes_ok.Name = "Panel_abort_yes_ok"
        Me.Panel_abort_yes_ok.Size = New System.Drawing.Size(92, 48)
        Me.Panel_abort_yes_ok.TabIndex = 2
        '
        'Button_abort_yes_ok
        '
        Me.Button_abort_yes_ok.Location = New System.Drawing.Point(-1, 12)
        Me.Button_abort_yes_ok.Name = "Button_abort_yes_ok"
        Me.Button_abort_yes_ok.Size = New System.Drawing.Size(86, 24)
        Me.Button_abort_yes_ok.TabIndex = 0
        Me.Button_abort_yes_ok.Text = "Ja"
        Me.Button_abort_yes_ok.UseVisualStyleBackColor = True
        '
        'Panel_retry_no
        '
        Me.Panel_retry_no.Controls.Add(Me.Button_retry_no)
        Me.Panel_retry_no.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_retry_no.Location = New System.Drawing.Point(308, 0)
        Me.Panel_retry_no.Name = "Panel_retry_no"
        Me.Panel_retry_no.Size = New System.Drawing.Size(92, 48)
        Me.Panel_retry_no.TabIndex = 1
        '
        'Button_retry_no
        '
        Me.Button_retry_no.Location = New System.Drawing.Point(-1, 12)
        Me.Button_retry_no.Name = "Button_retry_no"
        Me.Button_retry_no.Size = New System.Drawing.Size(86, 24)
        Me.Button_retry_no.TabIndex = 0
        Me.Button_retry_no.Text = "Nein"
        Me.Button_retry_no.UseVisualStyleBackColor = True
        '
        'Panel_cancel_ignore
        '
        Me.Panel_cancel_ignore.Controls.Add(Me.Button_cancel_ignore)
        Me.Panel_cancel_ignore.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_cancel_ignore.Location = New System.Drawing.Point(400, 0)
        Me.Panel_cancel_ignore.Name = "Panel_cancel_ignore"
        Me.Panel_cancel_ignore.Size = New System.Drawing.Size(91, 48)
        Me.Panel_cancel_ignore.TabIndex = 0
        '
        'Button_cancel_ignore
        '
        Me.Button_cancel_ignore.Location = New System.Drawing.Point(-1, 12)
        Me.Button_cancel_ignore.Name = "Button_cancel_ignore"
        Me.Button_cancel_ignore.Size = New System.Drawing.Size(86, 24)
        Me.Button_cancel_ignore.TabIndex = 0
        Me.Button_cancel_ignore.Text = "Abbrechen"
        Me.Button_cancel_ignore.UseVisualStyleBackColor = True
        '
        'Label_text
        '
        Me.Label_text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_text.Location = New System.Drawing.Point(67, 0)
        Me.Label_text.Name = "Label_text"
        Me.Label_text.Padding = New System.Windows.Forms.Padding(12)
        Me.Label_text.Size = New System.Drawing.Size(424, 108)
        Me.Label_text.TabIndex = 1
        Me.Label_text.Text = "Hallo Welt"
        Me.Label_text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_icon
        '
        Me.Label_icon.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_icon.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label_icon.Location = New System.Drawing.Point(0, 0)
        Me.Label_icon.Name = "Label_icon"
        Me.Label_icon.Size = New System.Drawing.Size(67, 108)
        Me.Label_icon.TabIndex = 1
        '
        'CheckMessageBox
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(491, 156)
        Me.Controls.Add(Me.Label_text)
        Me.Controls.Add(Me.Label_icon)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckMessageBox"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.Panel_abort_yes_ok.ResumeLayout(False)
        Me.Panel_retry_no.ResumeLayout(False)
        Me.Panel_cancel_ignore.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label_icon As System.Windows.Forms.Label
    Friend WithEvents Label_text As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button_cancel_ignore As System.Windows.Forms.Button
    Friend WithEvents Panel_cancel_ignore As System.Windows.Forms.Panel
    Friend WithEvents Button_retry_no As System.Windows.Forms.Button
    Friend WithEvents Panel_retry_no As System.Windows.Forms.Panel
    Friend WithEvents Button_abort_yes_ok As System.Windows.Forms.Button
    Friend WithEvents Panel_abort_yes_ok As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
