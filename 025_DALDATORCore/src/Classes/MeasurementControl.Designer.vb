Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MeasurementControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ExplorerEx1 = New DALDATOR.Core.Classes.ExplorerEx
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.Button_start = New System.Windows.Forms.ToolStripMenuItem
        Me.Button_pause = New System.Windows.Forms.ToolStripMenuItem
        Me.Button_stop = New System.Windows.Forms.ToolStripMenuItem
        Me.Button_history = New System.Windows.Forms.ToolStripMenuItem
        Me.Button_open = New System.Windows.Forms.ToolStripMenuItem
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MenuStrip1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExplorerEx1
        '
        Me.ExplorerEx1.BackColor = System.Drawing.Color.White
        Me.ExplorerEx1.ContextVisible = True
        Me.ExplorerEx1.DataGridViewVisible = True
        Me.ExplorerEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExplorerEx1.Location = New System.Drawing.Point(0, 24)
        Me.ExplorerEx1.MenuItemCommentMoveVisible = False
        Me.ExplorerEx1.MenuItemCommentVisible = True
        Me.ExplorerEx1.MenuItemExitVisible = False
        Me.ExplorerEx1.MenuItemFileVisible = True
        Me.ExplorerEx1.MenuItemLanguageُEditVisible = False
        Me.ExplorerEx1.MenuItemLanguageVisible = True
        Me.ExplorerEx1.MenuItemLastUsedFilesVisible = False
        Me.ExplorerEx1.MenuItemOptionsVisible = True
        Me.ExplorerEx1.MenuItemsShortCutVisible = True
        Me.ExplorerEx1.MenuItemZoomStepVisible = True
        Me.ExplorerEx1.MenuItemZoomVisible = True
        Me.ExplorerEx1.MenuStripVisible = True
        Me.ExplorerEx1.Name = "ExplorerEx1"
        Me.ExplorerEx1.Size = New System.Drawing.Size(584, 370)
        Me.ExplorerEx1.StatusSampleRateVisible = True
        Me.ExplorerEx1.StatusStripVisible = True
        Me.ExplorerEx1.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Button_start, Me.Button_pause, Me.Button_stop, Me.Button_history, Me.Button_open})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(584, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Button_start
        '
        Me.Button_start.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Button_start.Name = "Button_start"
        Me.Button_start.Size = New System.Drawing.Size(42, 20)
        Me.Button_start.Text = "start"
        '
        'Button_pause
        '
        Me.Button_pause.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Button_pause.Name = "Button_pause"
        Me.Button_pause.Size = New System.Drawing.Size(50, 20)
        Me.Button_pause.Text = "pause"
        '
        'Button_stop
        '
        Me.Button_stop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Button_stop.Name = "Button_stop"
        Me.Button_stop.Size = New System.Drawing.Size(42, 20)
        Me.Button_stop.Text = "stop"
        '
        'Button_history
        '
        Me.Button_history.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Button_history.Name = "Button_history"
        Me.Button_history.Size = New System.Drawing.Size(55, 20)
        Me.Button_history.Text = "history"
        '
        'Button_open
        '
        Me.Button_open.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Button_open.Name = "Button_open"
        Me.Button_open.Size = New System.Drawing.Size(46, 20)
        Me.Button_open.Text = "open"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'MeasurementControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ExplorerEx1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "MeasurementControl"
        Me.Size = New System.Drawing.Size(584, 394)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Button_start As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_stop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_pause As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Button_history As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ExplorerEx1 As DALDATOR.Core.Classes.ExplorerEx
    Friend WithEvents Button_open As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
