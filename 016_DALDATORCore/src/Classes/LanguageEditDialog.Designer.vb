Namespace Classes
Partial Public Class LanguageEditDialog
    Inherits Form

    Friend WithEvents _MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents _StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents _DataGridView As System.Windows.Forms.DataGridView

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LanguageEditDialog))
        Me._DataGridView = New System.Windows.Forms.DataGridView
        Me._MenuStrip = New System.Windows.Forms.MenuStrip
        Me._StatusStrip = New System.Windows.Forms.StatusStrip
        CType(Me._DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_DataGridView
        '
        Me._DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me._DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._DataGridView.Location = New System.Drawing.Point(0, 24)
        Me._DataGridView.Name = "_DataGridView"
        Me._DataGridView.Size = New System.Drawing.Size(525, 386)
        Me._DataGridView.TabIndex = 0
        '
        '_MenuStrip
        '
        Me._MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me._MenuStrip.Name = "_MenuStrip"
        Me._MenuStrip.Size = New System.Drawing.Size(525, 24)
        Me._MenuStrip.TabIndex = 1
        Me._MenuStrip.Text = "MenuStrip1"
        '
        '_StatusStrip
        '
        Me._StatusStrip.Location = New System.Drawing.Point(0, 410)
        Me._StatusStrip.Name = "_StatusStrip"
        Me._StatusStrip.Size = New System.Drawing.Size(525, 22)
        Me._StatusStrip.TabIndex = 2
        Me._StatusStrip.Text = "StatusStrip1"
        '
        'LanguageCheck
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(525, 432)
        Me.Controls.Add(Me._DataGridView)
        Me.Controls.Add(Me._StatusStrip)
        Me.Controls.Add(Me._MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me._MenuStrip
        Me.Name = "LanguageCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me._DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        Me._LangaugeManager = Nothing
        If Not Me._FileManager Is Nothing Then
            Me._FileManager.Dispose()
            Me._FileManager = Nothing
        End If
        Me._translateNameArray = Nothing
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
