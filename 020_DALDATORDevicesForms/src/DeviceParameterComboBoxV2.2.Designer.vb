Namespace DALDATOR.Devices.Forms
Partial Class DeviceParameterComboBoxV2
    Inherits DALDATOR.Devices.Forms.DeviceParameterDisplay


    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.DeviceParameterComboBox1 = New DALDATOR.Devices.Forms.DeviceParameterComboBox()
        Me.SuspendLayout()
        '
        'DeviceParameterComboBox1
        '
        Me.DeviceParameterComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceParameterComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DeviceParameterComboBox1.Location = New System.Drawing.Point(2, 2)
        Me.DeviceParameterComboBox1.Name = "DeviceParameterComboBox1"
        Me.DeviceParameterComboBox1.PresentedObject = Nothing
        Me.DeviceParameterComboBox1.PresentedParameter = Nothing
        Me.DeviceParameterComboBox1.Size = New System.Drawing.Size(210, 21)
        Me.DeviceParameterComboBox1.TabIndex = 5
        '
        'DeviceParameterComboBox2
        '
        Me.Controls.Add(Me.DeviceParameterComboBox1)
        Me.Name = "DeviceParameterComboBox2"
        Me.Controls.SetChildIndex(Me.DeviceParameterComboBox1, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
