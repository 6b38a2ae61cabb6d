Namespace Classes
    Partial Class DeviceManagerSplittedWindow
        Inherits DeviceManagerWindowWithBtns

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)

            ObjectEx.Dispose(_items)
            _items = Nothing
            _deviceManager__lng = Nothing
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me._timer = New System.Windows.Forms.Timer(Me.components)
            Me._treeView = New System.Windows.Forms.TreeView()
            Me._splitContainer = New System.Windows.Forms.SplitContainer()
            Me._splitContainer.Panel1.SuspendLayout()
            Me._splitContainer.SuspendLayout()
            Me.SuspendLayout()
            '
            '_timer
            '
            Me._timer.Enabled = True
            Me._timer.Interval = 1000
            '
            '_treeView
            '
            Me._treeView.BackColor = System.Drawing.SystemColors.Window
            Me._treeView.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me._treeView.Dock = System.Windows.Forms.DockStyle.Fill
            Me._treeView.HideSelection = False
            Me._treeView.Location = New System.Drawing.Point(0, 0)
            Me._treeView.Name = "_treeView"
            Me._treeView.Size = New System.Drawing.Size(247, 65)
            Me._treeView.TabIndex = 0
            '
            '_splitContainer
            '
            Me._splitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me._splitContainer.Dock = System.Windows.Forms.DockStyle.Fill
            Me._splitContainer.Location = New System.Drawing.Point(1, 0)
            Me._splitContainer.Name = "_splitContainer"
            Me._splitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
            '
            '_splitContainer.Panel1
            '
            Me._splitContainer.Panel1.Controls.Add(Me._treeView)
            Me._splitContainer.Size = New System.Drawing.Size(249, 195)
            Me._splitContainer.SplitterDistance = 67
            Me._splitContainer.TabIndex = 0
            '
            'DeviceManagerSplittedWindow
            '
            Me.Name = "DeviceManagerSplittedWindow"
            Me.Size = New System.Drawing.Size(251, 227)
            Me._splitContainer.Panel1.ResumeLayout(False)
            Me._splitContainer.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Private WithEvents _timer As System.Windows.Forms.Timer
        Friend WithEvents _treeView As System.Windows.Forms.TreeView
        Private WithEvents _splitContainer As System.Windows.Forms.SplitContainer

    End Class
End Namespace
