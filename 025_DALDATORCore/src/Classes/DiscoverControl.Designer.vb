Namespace Classes
Partial Class DiscoverControl
    Inherits System.Windows.Forms.UserControl

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Knoten0")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiscoverControl))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DiscoverTreeView1 = New DALDATOR.Core.Classes.DiscoverTreeView
        Me.DeviceAddButton1 = New DALDATOR.Core.Classes.DeviceAddButton
        Me.DiscoverButton1 = New DALDATOR.Core.Classes.DiscoverButton
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.BackColor = System.Drawing.Color.White
        Me.ProgressBar1.Location = New System.Drawing.Point(-1, -1)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(258, 7)
        Me.ProgressBar1.TabIndex = 3
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.DiscoverTreeView1)
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Location = New System.Drawing.Point(0, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(258, 302)
        Me.Panel1.TabIndex = 4
        '
        'DiscoverTreeView1
        '
        Me.DiscoverTreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscoverTreeView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DiscoverTreeView1.DeviceManager = Nothing
        Me.DiscoverTreeView1.LineColor = System.Drawing.Color.Blue
        Me.DiscoverTreeView1.Location = New System.Drawing.Point(-1, 5)
        Me.DiscoverTreeView1.Name = "DiscoverTreeView1"
        TreeNode3.Name = "Knoten0"
        TreeNode3.Text = "Knoten0"
        Me.DiscoverTreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3})
        Me.DiscoverTreeView1.Size = New System.Drawing.Size(258, 296)
        Me.DiscoverTreeView1.TabIndex = 1
        '
        'DeviceAddButton1
        '
        Me.DeviceAddButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceAddButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DeviceAddButton1.DeviceManager = Nothing
        Me.DeviceAddButton1.Enabled = False
        Me.DeviceAddButton1.Image = CType(resources.GetObject("DeviceAddButton1.Image"), System.Drawing.Image)
        Me.DeviceAddButton1.Location = New System.Drawing.Point(205, -1)
        Me.DeviceAddButton1.Name = "DeviceAddButton1"
        Me.DeviceAddButton1.Size = New System.Drawing.Size(54, 41)
        Me.DeviceAddButton1.TabIndex = 2
        Me.DeviceAddButton1.UseVisualStyleBackColor = True
        '
        'DiscoverButton1
        '
        Me.DiscoverButton1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscoverButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DiscoverButton1.DeviceManager = Nothing
        Me.DiscoverButton1.Enabled = False
        Me.DiscoverButton1.Image = CType(resources.GetObject("DiscoverButton1.Image"), System.Drawing.Image)
        Me.DiscoverButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DiscoverButton1.Location = New System.Drawing.Point(-1, -1)
        Me.DiscoverButton1.Name = "DiscoverButton1"
        Me.DiscoverButton1.Size = New System.Drawing.Size(203, 41)
        Me.DiscoverButton1.TabIndex = 0
        Me.DiscoverButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.DiscoverButton1.UseVisualStyleBackColor = True
        '
        'DiscoverControl
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DeviceAddButton1)
        Me.Controls.Add(Me.DiscoverButton1)
        Me.Name = "DiscoverControl"
        Me.Size = New System.Drawing.Size(258, 345)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DeviceAddButton1 As DALDATOR.Core.Classes.DeviceAddButton
    Friend WithEvents DiscoverTreeView1 As DALDATOR.Core.Classes.DiscoverTreeView
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DiscoverButton1 As DALDATOR.Core.Classes.DiscoverButton

End Class
End Namespace
