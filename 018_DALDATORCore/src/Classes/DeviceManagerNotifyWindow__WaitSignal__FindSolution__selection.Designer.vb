Namespace Classes
Partial Class DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents _label As Label
    Friend WithEvents TreeView1 As TreeView

    Private Sub InitializeComponent()
        Me._label = New System.Windows.Forms.Label
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        '_label
        '
        Me._label.Dock = System.Windows.Forms.DockStyle.Top
        Me._label.Location = New System.Drawing.Point(0, 0)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(305, 125)
        Me._label.TabIndex = 1
        Me._label.Text = "Label1"
        Me._label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeView1
        '
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 125)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(305, 176)
        Me.TreeView1.TabIndex = 2
        '
        'DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection
        '
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me._label)
        Me.Name = "DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection"
        Me.Size = New System.Drawing.Size(305, 301)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
