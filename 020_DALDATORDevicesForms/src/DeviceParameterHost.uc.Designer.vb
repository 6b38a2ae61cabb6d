Namespace DALDATOR.Devices.Forms
Partial Class DeviceParameterHost

    <DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        SuspendLayout()
        Name = "DeviceParameterHost"
        Size = New Size(271, 105)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
