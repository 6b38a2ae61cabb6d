Namespace Classes
Partial Class FazitInfoScreen
    Friend WithEvents _treeView As DeviceManagerNotifyTreeView__Fazit
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Me._timer.Dispose()
        MyBase.Dispose(disposing)
        Me._deviceManager = Nothing
    End Sub
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me._treeView = New DeviceManagerNotifyTreeView__Fazit
        Me.SuspendLayout()
        '
        '_treeView
        '
        Me._treeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._treeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._treeView.FullRowSelect = True
        Me._treeView.ImageIndex = 0
        Me._treeView.Location = New System.Drawing.Point(0, 0)
        Me._treeView.Name = "_treeView"
        Me._treeView.SelectedImageIndex = 0
        Me._treeView.Size = New System.Drawing.Size(301, 257)
        Me._treeView.TabIndex = 0
        '
        'FazitInfoScreen
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._treeView)
        Me.Name = "FazitInfoScreen"
        Me.Size = New System.Drawing.Size(301, 257)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
