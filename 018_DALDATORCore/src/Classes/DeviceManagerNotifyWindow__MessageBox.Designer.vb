Namespace Classes
Partial Class DeviceManagerNotifyWindow__MessageBox
    Inherits DeviceManagerNotifyWindow__base

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents _label As System.Windows.Forms.Label
    Friend WithEvents _button_no As System.Windows.Forms.Button
    Friend WithEvents _button_yes As System.Windows.Forms.Button
    Friend WithEvents _button_cancel As System.Windows.Forms.Button
    Friend WithEvents _button_ok As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer
    Friend WithEvents _label_image As System.Windows.Forms.Label
    Friend WithEvents _richTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents _button_retry As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me._label = New System.Windows.Forms.Label()
        Me._button_no = New System.Windows.Forms.Button()
        Me._button_yes = New System.Windows.Forms.Button()
        Me._button_cancel = New System.Windows.Forms.Button()
        Me._button_ok = New System.Windows.Forms.Button()
        Me._label_image = New System.Windows.Forms.Label()
        Me._richTextBox = New System.Windows.Forms.RichTextBox()
        Me._button_retry = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_label
        '
        Me._label.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._label.AutoEllipsis = True
        Me._label.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me._label.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me._label.Location = New System.Drawing.Point(72, 11)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(359, 226)
        Me._label.TabIndex = 1
        Me._label.Text = "Label1"
        Me._label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_button_no
        '
        Me._button_no.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._button_no.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_no.Location = New System.Drawing.Point(306, 246)
        Me._button_no.Name = "_button_no"
        Me._button_no.Size = New System.Drawing.Size(125, 35)
        Me._button_no.TabIndex = 0
        Me._button_no.Text = "No"
        Me._button_no.UseVisualStyleBackColor = True
        '
        '_button_yes
        '
        Me._button_yes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._button_yes.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_yes.Location = New System.Drawing.Point(175, 246)
        Me._button_yes.Name = "_button_yes"
        Me._button_yes.Size = New System.Drawing.Size(125, 35)
        Me._button_yes.TabIndex = 0
        Me._button_yes.Text = "Yes"
        Me._button_yes.UseVisualStyleBackColor = True
        '
        '_button_cancel
        '
        Me._button_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._button_cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_cancel.Location = New System.Drawing.Point(44, 246)
        Me._button_cancel.Name = "_button_cancel"
        Me._button_cancel.Size = New System.Drawing.Size(125, 35)
        Me._button_cancel.TabIndex = 0
        Me._button_cancel.Text = "Cancel"
        Me._button_cancel.UseVisualStyleBackColor = True
        '
        '_button_ok
        '
        Me._button_ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._button_ok.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_ok.Location = New System.Drawing.Point(175, 206)
        Me._button_ok.Name = "_button_ok"
        Me._button_ok.Size = New System.Drawing.Size(125, 35)
        Me._button_ok.TabIndex = 0
        Me._button_ok.Text = "Ok"
        Me._button_ok.UseVisualStyleBackColor = True
        '
        '_label_image
        '
        Me._label_image.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._label_image.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me._label_image.Location = New System.Drawing.Point(3, 11)
        Me._label_image.Name = "_label_image"
        Me._label_image.Size = New System.Drawing.Size(63, 226)
        Me._label_image.TabIndex = 1
        Me._label_image.Text = "Label1"
        Me._label_image.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_richTextBox
        '
        Me._richTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._richTextBox.Location = New System.Drawing.Point(127, 36)
        Me._richTextBox.Name = "_richTextBox"
        Me._richTextBox.Size = New System.Drawing.Size(124, 107)
        Me._richTextBox.TabIndex = 2
        Me._richTextBox.Text = ""
        '
        '_button_retry
        '
        Me._button_retry.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._button_retry.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_retry.Location = New System.Drawing.Point(175, 165)
        Me._button_retry.Name = "_button_retry"
        Me._button_retry.Size = New System.Drawing.Size(125, 35)
        Me._button_retry.TabIndex = 0
        Me._button_retry.Text = "Retry"
        Me._button_retry.UseVisualStyleBackColor = True
        '
        'DeviceManagerNotifyWindow__MessageBox
        '
        Me.Controls.Add(Me._richTextBox)
        Me.Controls.Add(Me._button_retry)
        Me.Controls.Add(Me._button_ok)
        Me.Controls.Add(Me._button_yes)
        Me.Controls.Add(Me._button_cancel)
        Me.Controls.Add(Me._button_no)
        Me.Controls.Add(Me._label_image)
        Me.Controls.Add(Me._label)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "DeviceManagerNotifyWindow__MessageBox"
        Me.Size = New System.Drawing.Size(452, 298)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
