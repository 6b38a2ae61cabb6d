Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DALDATORTestForm
    Inherits DALDATOR.Core.Classes.DALDATORBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Label_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Button_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Dispose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_DebugIdle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Restart = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_TopMost = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Label_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 379)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(568, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Label_Status
        '
        Me.Label_Status.Name = "Label_Status"
        Me.Label_Status.Size = New System.Drawing.Size(39, 17)
        Me.Label_Status.Text = "Status"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Button_New, Me.Button_Open, Me.Button_Save, Me.Button_Dispose, Me.ApplicationToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(568, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Button_New
        '
        Me.Button_New.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_New.Name = "Button_New"
        Me.Button_New.Size = New System.Drawing.Size(12, 20)
        Me.Button_New.Text = "New"
        '
        'Button_Open
        '
        Me.Button_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Open.Name = "Button_Open"
        Me.Button_Open.Size = New System.Drawing.Size(12, 20)
        Me.Button_Open.Text = "Open"
        '
        'Button_Save
        '
        Me.Button_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(12, 20)
        Me.Button_Save.Text = "Save"
        '
        'Button_Dispose
        '
        Me.Button_Dispose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Dispose.Name = "Button_Dispose"
        Me.Button_Dispose.Size = New System.Drawing.Size(12, 20)
        Me.Button_Dispose.Text = "Dispose"
        '
        'ApplicationToolStripMenuItem
        '
        Me.ApplicationToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ApplicationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Button_DebugIdle, Me.Button_Restart, Me.Button_TopMost})
        Me.ApplicationToolStripMenuItem.Name = "ApplicationToolStripMenuItem"
        Me.ApplicationToolStripMenuItem.Size = New System.Drawing.Size(80, 20)
        Me.ApplicationToolStripMenuItem.Text = "Application"
        '
        'Button_DebugIdle
        '
        Me.Button_DebugIdle.Name = "Button_DebugIdle"
        Me.Button_DebugIdle.Size = New System.Drawing.Size(131, 22)
        Me.Button_DebugIdle.Text = "Debug Idle"
        '
        'Button_Restart
        '
        Me.Button_Restart.Name = "Button_Restart"
        Me.Button_Restart.Size = New System.Drawing.Size(131, 22)
        Me.Button_Restart.Text = "Restart"
        '
        'Button_TopMost
        '
        Me.Button_TopMost.Name = "Button_TopMost"
        Me.Button_TopMost.Size = New System.Drawing.Size(131, 22)
        Me.Button_TopMost.Text = "TopMost"
        '
        'DALDATORTestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 401)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    <System.ComponentModel.Browsable(True)> _
    Public WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Label_Status As System.Windows.Forms.ToolStripStatusLabel
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_New As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_Open As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_Save As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_Dispose As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_DebugIdle As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_Restart As System.Windows.Forms.ToolStripMenuItem
    <System.ComponentModel.Browsable(True)> _
    Public WithEvents Button_TopMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
