<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DaldatorPointStreamTrendViewerDialog
   Inherits System.Windows.Forms.Form

#Region "Designer"

#Region "Components"

   Private components As System.ComponentModel.IContainer

#End Region '#Region "Components"

#Region "Methods"

   ''' <summary>
   ''' Releases unmanaged resources and performs other cleanup operations before the
   ''' <see cref="T:System.Windows.Forms.Form"/> is reclaimed by garbage collection.
   ''' </summary>
   ''' <param name="disposing">True if resources should be disposed; otherwise, False.</param>
   Protected Overrides Sub Dispose(disposing As Boolean)
      Try
         If disposing AndAlso Not Me.components Is Nothing Then
            Me.components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   Private Sub InitializeComponent()
      Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
      Me._Explorer = New DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerExplorer()
      Me._DGV = New DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerDGV()
      Me._MenuStrip = New System.Windows.Forms.MenuStrip()
      Me._StatusStrip = New System.Windows.Forms.StatusStrip()
      Me._Label_DeviceCount = New System.Windows.Forms.ToolStripStatusLabel()
      Me._Label_SampleCount = New System.Windows.Forms.ToolStripStatusLabel()
      Me._Label_Duration = New System.Windows.Forms.ToolStripStatusLabel()
      Me._Label_FullFilename = New System.Windows.Forms.ToolStripStatusLabel()
      Me.SplitContainer1.Panel1.SuspendLayout()
      Me.SplitContainer1.Panel2.SuspendLayout()
      Me.SplitContainer1.SuspendLayout()
      CType(Me._DGV, System.ComponentModel.ISupportInitialize).BeginInit()
      Me._StatusStrip.SuspendLayout()
      Me.SuspendLayout()
      '
      'SplitContainer1
      '
      Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
      Me.SplitContainer1.Location = New System.Drawing.Point(12, 38)
      Me.SplitContainer1.Name = "SplitContainer1"
      Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
      '
      'SplitContainer1.Panel1
      '
      Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
      Me.SplitContainer1.Panel1.Controls.Add(Me._Explorer)
      Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(1)
      '
      'SplitContainer1.Panel2
      '
      Me.SplitContainer1.Panel2.Controls.Add(Me._DGV)
      Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(1)
      Me.SplitContainer1.Size = New System.Drawing.Size(665, 445)
      Me.SplitContainer1.SplitterDistance = 296
      Me.SplitContainer1.TabIndex = 4
      '
      '_Explorer
      '
      Me._Explorer.Dock = System.Windows.Forms.DockStyle.Fill
      Me._Explorer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
      Me._Explorer.Location = New System.Drawing.Point(1, 1)
      Me._Explorer.Name = "_Explorer"
      Me._Explorer.Size = New System.Drawing.Size(663, 294)
      Me._Explorer.TabIndex = 0
      '
      '_DGV
      '
      Me._DGV.BackgroundColor = System.Drawing.Color.White
      Me._DGV.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me._DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
      Me._DGV.Dock = System.Windows.Forms.DockStyle.Fill
      Me._DGV.Location = New System.Drawing.Point(1, 1)
      Me._DGV.Name = "_DGV"
      Me._DGV.Size = New System.Drawing.Size(663, 143)
      Me._DGV.TabIndex = 2
      '
      '_MenuStrip
      '
      Me._MenuStrip.Location = New System.Drawing.Point(0, 0)
      Me._MenuStrip.Name = "_MenuStrip"
      Me._MenuStrip.Size = New System.Drawing.Size(945, 24)
      Me._MenuStrip.TabIndex = 6
      Me._MenuStrip.Text = "_MenuStrip"
      '
      '_StatusStrip
      '
      Me._StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Label_DeviceCount, Me._Label_SampleCount, Me._Label_Duration, Me._Label_FullFilename})
      Me._StatusStrip.Location = New System.Drawing.Point(0, 635)
      Me._StatusStrip.Name = "_StatusStrip"
      Me._StatusStrip.Size = New System.Drawing.Size(945, 24)
      Me._StatusStrip.TabIndex = 8
      Me._StatusStrip.Text = "_StatusStrip"
      '
      '_Label_DeviceCount
      '
      Me._Label_DeviceCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
      Me._Label_DeviceCount.Name = "_Label_DeviceCount"
      Me._Label_DeviceCount.Size = New System.Drawing.Size(79, 19)
      Me._Label_DeviceCount.Text = "DeviceCount"
      '
      '_Label_SampleCount
      '
      Me._Label_SampleCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
      Me._Label_SampleCount.Name = "_Label_SampleCount"
      Me._Label_SampleCount.Size = New System.Drawing.Size(83, 19)
      Me._Label_SampleCount.Text = "SampleCount"
      '
      '_Label_Duration
      '
      Me._Label_Duration.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
      Me._Label_Duration.Name = "_Label_Duration"
      Me._Label_Duration.Size = New System.Drawing.Size(83, 19)
      Me._Label_Duration.Text = "SampleCount"
      '
      '_Label_FullFilename
      '
      Me._Label_FullFilename.Name = "_Label_FullFilename"
      Me._Label_FullFilename.Size = New System.Drawing.Size(74, 19)
      Me._Label_FullFilename.Text = "FullFilename"
      '
      'DaldatorPointStreamTrendViewerDialog
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.SystemColors.Control
      Me.ClientSize = New System.Drawing.Size(945, 659)
      Me.Controls.Add(Me._StatusStrip)
      Me.Controls.Add(Me.SplitContainer1)
      Me.Controls.Add(Me._MenuStrip)
      Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.IsMdiContainer = True
      Me.Name = "DaldatorPointStreamTrendViewerDialog"
      Me.ShowIcon = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "<FullFilename>"
      Me.SplitContainer1.Panel1.ResumeLayout(False)
      Me.SplitContainer1.Panel2.ResumeLayout(False)
      Me.SplitContainer1.ResumeLayout(False)
      CType(Me._DGV, System.ComponentModel.ISupportInitialize).EndInit()
      Me._StatusStrip.ResumeLayout(False)
      Me._StatusStrip.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

#End Region '#Region "Methods"

#Region "Components"

   Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
   Private WithEvents _DGV As DaldatorPointStreamTrendViewerDGV
   Private WithEvents _MenuStrip As System.Windows.Forms.MenuStrip
   Private WithEvents _Explorer As DaldatorPointStreamTrendViewerExplorer
   Friend WithEvents _StatusStrip As System.Windows.Forms.StatusStrip
   Friend WithEvents _Label_DeviceCount As System.Windows.Forms.ToolStripStatusLabel
   Friend WithEvents _Label_Duration As System.Windows.Forms.ToolStripStatusLabel
   Friend WithEvents _Label_FullFilename As System.Windows.Forms.ToolStripStatusLabel
   Friend WithEvents _Label_SampleCount As System.Windows.Forms.ToolStripStatusLabel

#End Region '#Region "Components"

#End Region '#Region "Designer"

End Class
