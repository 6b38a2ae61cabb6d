<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HauptForm
    Private components As System.ComponentModel.IContainer

    'Windows Form-Designer generated code
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.DeviceControl1 = New DALDATOR.Core.Classes.DeviceControl()
        Me.SuspendLayout()
        '
        'DeviceControl1
        '
        Me.DeviceControl1.BackColor = System.Drawing.SystemColors.Control
        Me.DeviceControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceControl1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeviceControl1.Location = New System.Drawing.Point(2, 2)
        Me.DeviceControl1.Name = "DeviceControl1"
        Me.DeviceControl1.Size = New System.Drawing.Size(946, 581)
        Me.DeviceControl1.TabIndex = 10
        '
        'Form_DeviceParamUPP
        '
        Me.ClientSize = New System.Drawing.Size(950, 585)
        Me.Controls.Add(Me.DeviceControl1)
        Me.Name = "Form_DeviceParamUPP"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DeviceControl1 As DALDATOR.Core.Classes.DeviceControl

End Class
