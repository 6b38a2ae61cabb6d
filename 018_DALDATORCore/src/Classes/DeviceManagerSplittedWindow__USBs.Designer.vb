Namespace Classes
    Partial Class DeviceManagerSplittedWindow__USBs
        Inherits DeviceManagerSplittedWindow

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'DeviceManagerSplittedWindow__USBs
            '
            Me.Name = "DeviceManagerSplittedWindow__USBs"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
