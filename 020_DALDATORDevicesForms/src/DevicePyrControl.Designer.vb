Namespace DALDATOR.Devices.Forms
Partial Class DevicePyrControl
    Inherits System.Windows.Forms.UserControl

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DevicePyrLastUsedFileLabel1 = New DALDATOR.Devices.Forms.DevicePyrLastUsedFileLabel()
        Me.DevicePyrProgressBar1 = New DALDATOR.Devices.Forms.DevicePyrProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuItem_expand = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_collapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevicePyrTreeView1 = New DALDATOR.Devices.Forms.DevicePyrTreeView()
        Me.Panel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DevicePyrProgressBar1)
        Me.Panel1.Controls.Add(Me.DevicePyrLastUsedFileLabel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 486)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(326, 31)
        Me.Panel1.TabIndex = 2
        '
        'DevicePyrLastUsedFileLabel1
        '
        Me.DevicePyrLastUsedFileLabel1.AllowDrop = True
        Me.DevicePyrLastUsedFileLabel1.AutoSize = True
        Me.DevicePyrLastUsedFileLabel1.Location = New System.Drawing.Point(5, 11)
        Me.DevicePyrLastUsedFileLabel1.Name = "DevicePyrLastUsedFileLabel1"
        Me.DevicePyrLastUsedFileLabel1.PresentedObject = Nothing
        Me.DevicePyrLastUsedFileLabel1.Size = New System.Drawing.Size(63, 13)
        Me.DevicePyrLastUsedFileLabel1.TabIndex = 4
        Me.DevicePyrLastUsedFileLabel1.TabStop = True
        Me.DevicePyrLastUsedFileLabel1.Text = "dsfsdfsdfsdf"
        '
        'DevicePyrProgressBar1
        '
        Me.DevicePyrProgressBar1.AllowDrop = True
        Me.DevicePyrProgressBar1.Location = New System.Drawing.Point(105, 5)
        Me.DevicePyrProgressBar1.Name = "DevicePyrProgressBar1"
        Me.DevicePyrProgressBar1.PresentedObject = Nothing
        Me.DevicePyrProgressBar1.ShowText = True
        Me.DevicePyrProgressBar1.Size = New System.Drawing.Size(188, 32)
        Me.DevicePyrProgressBar1.TabIndex = 3
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem_expand, Me.MenuItem_collapse})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(326, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuItem_expand
        '
        Me.MenuItem_expand.Name = "MenuItem_expand"
        Me.MenuItem_expand.Size = New System.Drawing.Size(58, 20)
        Me.MenuItem_expand.Text = "expand"
        '
        'MenuItem_collapse
        '
        Me.MenuItem_collapse.Name = "MenuItem_collapse"
        Me.MenuItem_collapse.Size = New System.Drawing.Size(62, 20)
        Me.MenuItem_collapse.Text = "collapse"
        '
        'DevicePyrTreeView1
        '
        Me.DevicePyrTreeView1.AllowDrop = True
        Me.DevicePyrTreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DevicePyrTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicePyrTreeView1.ImageIndex = 0
        Me.DevicePyrTreeView1.Location = New System.Drawing.Point(0, 24)
        Me.DevicePyrTreeView1.Name = "DevicePyrTreeView1"
        Me.DevicePyrTreeView1.PresentedObject = Nothing
        Me.DevicePyrTreeView1.SelectedImageIndex = 0
        Me.DevicePyrTreeView1.ShowNodeToolTips = True
        Me.DevicePyrTreeView1.Size = New System.Drawing.Size(326, 462)
        Me.DevicePyrTreeView1.TabIndex = 4
        '
        'DevicePyrControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DevicePyrTreeView1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "DevicePyrControl"
        Me.Size = New System.Drawing.Size(326, 517)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DevicePyrProgressBar1 As DALDATOR.Devices.Forms.DevicePyrProgressBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem_expand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_collapse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DevicePyrLastUsedFileLabel1 As DALDATOR.Devices.Forms.DevicePyrLastUsedFileLabel
    Friend WithEvents DevicePyrTreeView1 As DALDATOR.Devices.Forms.DevicePyrTreeView
End Class
End Namespace
