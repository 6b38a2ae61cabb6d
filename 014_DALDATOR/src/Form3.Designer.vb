<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Me.DeviceList1 = New DALDATOR.Devices.Forms.ToolBox.DeviceList
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Engine1 = New DALDATOR.Devices.Forms.ToolBox.Engine
        Me.Displays1 = New DALDATOR.Devices.Forms.ToolBox.Displays
        CType(Me.Engine1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Displays1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DeviceList1
        '
        Me.DeviceList1.Location = New System.Drawing.Point(33, 42)
        Me.DeviceList1.Name = "DeviceList1"
        Me.DeviceList1.PresentedObject = Nothing
        Me.DeviceList1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeviceList1.SelectedIndex = 0
        Me.DeviceList1.Size = New System.Drawing.Size(399, 581)
        Me.DeviceList1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(391, 554)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(391, 554)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Visible = False
        '
        'Engine1
        '
        Me.Engine1.AllowDrop = True
        Me.Engine1.Location = New System.Drawing.Point(10, 8)
        Me.Engine1.Name = "Engine1"
        Me.Engine1.Size = New System.Drawing.Size(34, 19)
        Me.Engine1.TabIndex = 1
        Me.Engine1.TabStop = False
        '
        'Displays1
        '
        Me.Displays1.InsertControlMode = DALDATOR.Devices.Forms.Settings.DeviceContainerHostInsertControlMode.AtActiveControl
        Me.Displays1.Location = New System.Drawing.Point(449, 25)
        Me.Displays1.Name = "Displays1"
        Me.Displays1.PresentedObject = Nothing
        Me.Displays1.Size = New System.Drawing.Size(423, 597)
        Me.Displays1.TabIndex = 2
        Me.Displays1.TabStop = False
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 646)
        Me.Controls.Add(Me.Displays1)
        Me.Controls.Add(Me.Engine1)
        Me.Controls.Add(Me.DeviceList1)
        Me.Name = "Form3"
        Me.Text = "Form3"
        CType(Me.Engine1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Displays1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DeviceList1 As DALDATOR.Devices.Forms.ToolBox.DeviceList
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Engine1 As DALDATOR.Devices.Forms.ToolBox.Engine
    Friend WithEvents Displays1 As DALDATOR.Devices.Forms.ToolBox.Displays
End Class
