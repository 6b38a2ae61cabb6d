Partial Class PointStreamTrendCommentDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button_Accept As System.Windows.Forms.Button
    Friend WithEvents CheckBox_dontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents Button_cancel As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox

    Private Sub InitializeComponent()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Button_Accept = New System.Windows.Forms.Button()
        Me.CheckBox_dontShowAgain = New System.Windows.Forms.CheckBox()
        Me.Button_cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 12)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(332, 157)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        '
        'Button_Accept
        '
        Me.Button_Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Button_Accept.Location = New System.Drawing.Point(350, 12)
        Me.Button_Accept.Name = "Button_Accept"
        Me.Button_Accept.Size = New System.Drawing.Size(138, 42)
        Me.Button_Accept.TabIndex = 1
        Me.Button_Accept.Text = "Continue" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Ctrl+Enter)"
        Me.Button_Accept.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Accept.UseVisualStyleBackColor = True
        '
        'CheckBox_dontShowAgain
        '
        Me.CheckBox_dontShowAgain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.CheckBox_dontShowAgain.Location = New System.Drawing.Point(350, 143)
        Me.CheckBox_dontShowAgain.Name = "CheckBox_dontShowAgain"
        Me.CheckBox_dontShowAgain.Size = New System.Drawing.Size(147, 38)
        Me.CheckBox_dontShowAgain.TabIndex = 2
        Me.CheckBox_dontShowAgain.Text = "Don't show again"
        Me.CheckBox_dontShowAgain.UseVisualStyleBackColor = True
        '
        'Button_cancel
        '
        Me.Button_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Button_cancel.Location = New System.Drawing.Point(350, 57)
        Me.Button_cancel.Name = "Button_cancel"
        Me.Button_cancel.Size = New System.Drawing.Size(138, 42)
        Me.Button_cancel.TabIndex = 1
        Me.Button_cancel.Text = "Cancel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Esc)"
        Me.Button_cancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_cancel.UseVisualStyleBackColor = True
        '
        'PointStreamTrendCommentDialog
        '
        Me.ClientSize = New System.Drawing.Size(498, 181)
        Me.Controls.Add(Me.CheckBox_dontShowAgain)
        Me.Controls.Add(Me.Button_cancel)
        Me.Controls.Add(Me.Button_Accept)
        Me.Controls.Add(Me.RichTextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PointStreamTrendCommentDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
