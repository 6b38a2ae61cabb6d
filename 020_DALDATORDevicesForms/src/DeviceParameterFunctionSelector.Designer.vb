Namespace DALDATOR.Devices.Forms

    Partial Class DeviceParameterFunctionSelector

        'Component overrides dispose to clean up the component list.
        'Do not change it manually.
        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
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
