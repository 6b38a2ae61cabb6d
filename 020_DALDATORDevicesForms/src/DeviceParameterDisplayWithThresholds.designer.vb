Namespace DALDATOR.Devices.Forms
Partial Class DeviceParameterDisplayWithThresholds
    Inherits DeviceParameterHost

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)

        If Not _tooltip Is Nothing Then
            _tooltip.Dispose()
        End If

        _tooltip = Nothing

        If Not _labels Is Nothing Then
            For i As Integer = 0 To _labels.Length - 1
                _labels(i).Dispose()
                _labels(i) = Nothing
            Next
            _labels = Nothing
        End If

        _eR = Nothing
        _eP = Nothing
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim DisplayThresholds1 As DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholdsTrackBarDoubleControl.DisplayThresholds = New DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholdsTrackBarDoubleControl.DisplayThresholds()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.DoubleTrackbar1 = New DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholdsTrackBarDoubleControl()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBox2.Location = New System.Drawing.Point(260, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 172)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'DoubleTrackbar1
        '
        Me.DoubleTrackbar1.BackColor = System.Drawing.Color.Transparent
        Me.DoubleTrackbar1.Display = Nothing
        Me.DoubleTrackbar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DoubleTrackbar1.Location = New System.Drawing.Point(0, 0)
        Me.DoubleTrackbar1.Name = "DoubleTrackbar1"
        Me.DoubleTrackbar1.Size = New System.Drawing.Size(152, 172)
        Me.DoubleTrackbar1.TabIndex = 0
        Me.DoubleTrackbar1.TabStop = False
        DisplayThresholds1.SelectedColorPaletteIndex = 0
        Me.DoubleTrackbar1.Thresholds = DisplayThresholds1
        Me.DoubleTrackbar1.Visible = False
        '
        'DeviceParameterDisplayWithThresholds
        '
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.DoubleTrackbar1)
        Me.Name = "DeviceParameterDisplayWithThresholds"
        Me.Size = New System.Drawing.Size(284, 172)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

End Sub
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DoubleTrackbar1 As DALDATOR.Devices.Forms.DeviceParameterDisplayWithThresholdsTrackBarDoubleControl
End Class
End Namespace
