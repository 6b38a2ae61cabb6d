Namespace DALDATOR.Devices.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfraPyr
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CloseButton1 = New System.Windows.Forms.Button()
        Me.DevicePyrApp1 = New DALDATOR.Devices.Forms.DevicePyrApp()
        Me.DeviceControl1 = New DALDATOR.Devices.Forms.DeviceControl()
        CType(Me.DeviceControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CloseButton1
        '
        Me.CloseButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton1.Location = New System.Drawing.Point(21, 17)
        Me.CloseButton1.Name = "CloseButton1"
        Me.CloseButton1.Size = New System.Drawing.Size(130, 35)
        Me.CloseButton1.TabIndex = 9
        Me.CloseButton1.Text = "ButtonClose"
        Me.CloseButton1.UseVisualStyleBackColor = True
        '
        'DevicePyrApp1
        '
        Me.DevicePyrApp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DevicePyrApp1.Location = New System.Drawing.Point(3, 3)
        Me.DevicePyrApp1.Name = "DevicePyrApp1"
        Me.DevicePyrApp1.PresentedObject = Nothing
        Me.DevicePyrApp1.PresentedParameter = Nothing
        Me.DevicePyrApp1.PresentedParameterProperty = DALDATOR.API.Parameter.Parameter.ParameterProperty.Value
        Me.DevicePyrApp1.Size = New System.Drawing.Size(583, 231)
        Me.DevicePyrApp1.TabIndex = 8
        '
        'DeviceControl1
        '
        Me.DeviceControl1.AllowDrop = True
        Me.DeviceControl1.Location = New System.Drawing.Point(-5, -7)
        Me.DeviceControl1.Name = "DeviceControl1"
        Me.DeviceControl1.Size = New System.Drawing.Size(17, 19)
        Me.DeviceControl1.TabIndex = 7
        Me.DeviceControl1.TabStop = False
        '
        'InfraPyr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton1
        Me.ClientSize = New System.Drawing.Size(589, 234)
        Me.Controls.Add(Me.CloseButton1)
        Me.Controls.Add(Me.DevicePyrApp1)
        Me.Controls.Add(Me.DeviceControl1)
        Me.Font = New System.Drawing.Font("Arial", 8.5!, System.Drawing.FontStyle.Bold)
        Me.Name = "InfraPyr"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Text = "Form5"
        CType(Me.DeviceControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DeviceControl1 As DALDATOR.Devices.Forms.DeviceControl
    Friend WithEvents DevicePyrApp1 As DALDATOR.Devices.Forms.DevicePyrApp
    Friend WithEvents CloseButton1 As System.Windows.Forms.Button

End Class
End Namespace
