Namespace DALDATOR.Devices.Forms

    Partial Class DeviceParameterHost

        <DebuggerNonUserCode()> _
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'DeviceParameterHost
            '
            Me.Name = "DeviceParameterHost"
            Me.Size = New System.Drawing.Size(271, 105)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
