Namespace Classes
Partial Class DeviceAddDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_add As System.Windows.Forms.Button
    Friend WithEvents Button_cancel As System.Windows.Forms.Button
    Friend WithEvents ComboBox_device As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_port As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.ComboBox_port = New System.Windows.Forms.ComboBox()
        Me.ComboBox_device = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_add = New System.Windows.Forms.Button()
        Me.Button_cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBox_port
        '
        Me.ComboBox_port.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox_port.FormattingEnabled = True
        Me.ComboBox_port.Location = New System.Drawing.Point(71, 39)
        Me.ComboBox_port.Name = "ComboBox_port"
        Me.ComboBox_port.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_port.TabIndex = 0
        '
        'ComboBox_device
        '
        Me.ComboBox_device.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox_device.FormattingEnabled = True
        Me.ComboBox_device.Location = New System.Drawing.Point(71, 12)
        Me.ComboBox_device.Name = "ComboBox_device"
        Me.ComboBox_device.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_device.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "PORT"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "TYPE"
        '
        'Button_add
        '
        Me.Button_add.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_add.Location = New System.Drawing.Point(232, 10)
        Me.Button_add.Name = "Button_add"
        Me.Button_add.Size = New System.Drawing.Size(75, 23)
        Me.Button_add.TabIndex = 2
        Me.Button_add.Text = "Add"
        Me.Button_add.UseVisualStyleBackColor = True
        '
        'Button_cancel
        '
        Me.Button_cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_cancel.Location = New System.Drawing.Point(232, 37)
        Me.Button_cancel.Name = "Button_cancel"
        Me.Button_cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_cancel.TabIndex = 2
        Me.Button_cancel.Text = "Cancel"
        Me.Button_cancel.UseVisualStyleBackColor = True
        '
        'DeviceAddDialog
        '
        Me.ClientSize = New System.Drawing.Size(333, 77)
        Me.Controls.Add(Me.Button_cancel)
        Me.Controls.Add(Me.Button_add)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox_device)
        Me.Controls.Add(Me.ComboBox_port)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeviceAddDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
