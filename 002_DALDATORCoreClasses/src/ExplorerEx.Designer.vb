<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExplorerEx
    Inherits System.Windows.Forms.UserControl

#Region " Vom Windows Form Designer generierter Code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not (_readerCollection Is Nothing) Then
            RemoveHandler _readerCollection._ReaderAdded, AddressOf _ReaderCollection__ReaderAdded
        End If

        _readerCollection = Nothing

        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me._menuStrip = New System.Windows.Forms.MenuStrip()
        Me._explorer = New DaldatorPointStreamTrendViewerExplorer()
        Me._dgv = New DaldatorPointStreamTrendViewerDGV()
        Me._splitter = New System.Windows.Forms.Splitter()
        Me._statusStrip = New System.Windows.Forms.StatusStrip()
        Me._label_DeviceCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_FullFilename_online = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_SampleCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_SampleRate = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_Duration = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_FileSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_FullFilename_offline = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me._dgv,System.ComponentModel.ISupportInitialize).BeginInit
        Me._statusStrip.SuspendLayout
        Me.SuspendLayout
        '
        '_MenuStrip
        '
        Me._menuStrip.Location = New System.Drawing.Point(0, 0)
        Me._menuStrip.Name = "_MenuStrip"
        Me._menuStrip.Size = New System.Drawing.Size(452, 24)
        Me._menuStrip.TabIndex = 0
        Me._menuStrip.Text = "MenuStrip1"
        '
        '_Explorer
        '
        Me._explorer.DefaultTabpageTextEndColor = System.Drawing.Color.Empty
        Me._explorer.DefaultTabpageTextStartColor = System.Drawing.Color.Empty
        Me._explorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me._explorer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me._explorer.Location = New System.Drawing.Point(0, 24)
        Me._explorer.Name = "_Explorer"
        Me._explorer.Size = New System.Drawing.Size(452, 143)
        Me._explorer.TabIndex = 1
        '
        '_DGV
        '
        Me._dgv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me._dgv.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._dgv.Location = New System.Drawing.Point(0, 170)
        Me._dgv.Name = "_DGV"
        Me._dgv.Size = New System.Drawing.Size(452, 109)
        Me._dgv.TabIndex = 2
        '
        '_Splitter
        '
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._splitter.Location = New System.Drawing.Point(0, 167)
        Me._splitter.Name = "_Splitter"
        Me._splitter.Size = New System.Drawing.Size(452, 3)
        Me._splitter.TabIndex = 3
        Me._splitter.TabStop = false
        '
        '_StatusStrip
        '
        Me._statusStrip.AutoSize = false
        Me._statusStrip.BackColor = System.Drawing.SystemColors.Control
        Me._statusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._label_DeviceCount, Me._label_FullFilename_online, Me._label_SampleCount, Me._label_SampleRate, Me._label_Duration, Me._label_FileSize, Me._label_FullFilename_offline})
        Me._statusStrip.Location = New System.Drawing.Point(0, 279)
        Me._statusStrip.Name = "_StatusStrip"
        Me._statusStrip.Size = New System.Drawing.Size(452, 24)
        Me._statusStrip.TabIndex = 4
        Me._statusStrip.Text = "_StatusStrip"
        '
        '_Label_DeviceCount
        '
        Me._label_DeviceCount.BackColor = System.Drawing.Color.Transparent
        Me._label_DeviceCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_DeviceCount.Name = "_Label_DeviceCount"
        Me._label_DeviceCount.Size = New System.Drawing.Size(64, 19)
        Me._label_DeviceCount.Text = "DvcCount"
        '
        '_Label_FullFilename_online
        '
        Me._label_FullFilename_online.BackColor = System.Drawing.Color.Transparent
        Me._label_FullFilename_online.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_FullFilename_online.Name = "_Label_FullFilename_online"
        Me._label_FullFilename_online.Size = New System.Drawing.Size(62, 19)
        Me._label_FullFilename_online.Text = "fileOnline"
        '
        '_Label_SampleCount
        '
        Me._label_SampleCount.BackColor = System.Drawing.Color.Transparent
        Me._label_SampleCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_SampleCount.Name = "_Label_SampleCount"
        Me._label_SampleCount.Size = New System.Drawing.Size(77, 19)
        Me._label_SampleCount.Text = "SmpleCount"
        '
        '_Label_SampleRate
        '
        Me._label_SampleRate.BackColor = System.Drawing.Color.Transparent
        Me._label_SampleRate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_SampleRate.Name = "_Label_SampleRate"
        Me._label_SampleRate.Size = New System.Drawing.Size(67, 19)
        Me._label_SampleRate.Text = "SmpleRate"
        '
        '_Label_Duration
        '
        Me._label_Duration.BackColor = System.Drawing.Color.Transparent
        Me._label_Duration.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_Duration.Name = "_Label_Duration"
        Me._label_Duration.Size = New System.Drawing.Size(44, 19)
        Me._label_Duration.Text = "Drtion"
        '
        '_Label_FileSize
        '
        Me._label_FileSize.BackColor = System.Drawing.Color.Transparent
        Me._label_FileSize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_FileSize.Name = "_Label_FileSize"
        Me._label_FileSize.Size = New System.Drawing.Size(49, 19)
        Me._label_FileSize.Text = "FileSize"
        '
        '_Label_FullFilename_offline
        '
        Me._label_FullFilename_offline.AutoSize = true
        Me._label_FullFilename_offline.BackColor = System.Drawing.Color.Transparent
        Me._label_FullFilename_offline.Name = "_Label_FullFilename_offline"
        Me._label_FullFilename_offline.Size = New System.Drawing.Size(74, 19)
        Me._label_FullFilename_offline.Text = "fileOffline"
        '
        'ExplorerEx
        '
        Me.Controls.Add(Me._explorer)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._dgv)
        Me.Controls.Add(Me._menuStrip)
        Me.Controls.Add(Me._statusStrip)
        Me.Name = "ExplorerEx"
        Me.Size = New System.Drawing.Size(452, 303)
        CType(Me._dgv,System.ComponentModel.ISupportInitialize).EndInit
        Me._statusStrip.ResumeLayout(false)
        Me._statusStrip.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents _menuStrip As MenuStrip
    Friend WithEvents _explorer As DaldatorPointStreamTrendViewerExplorer
    Friend WithEvents _dgv As DaldatorPointStreamTrendViewerDGV
    Friend WithEvents _statusStrip As StatusStrip
    Friend WithEvents _label_FullFilename_offline As ToolStripStatusLabel
    Friend WithEvents _label_DeviceCount As ToolStripStatusLabel
    Friend WithEvents _label_SampleCount As ToolStripStatusLabel
    Friend WithEvents _label_Duration As ToolStripStatusLabel
    Friend WithEvents _label_FullFilename_online As ToolStripStatusLabel
    Friend WithEvents _label_FileSize As ToolStripStatusLabel
    Friend WithEvents _label_SampleRate As ToolStripStatusLabel
    Friend WithEvents _splitter As Splitter

#End Region

End Class
