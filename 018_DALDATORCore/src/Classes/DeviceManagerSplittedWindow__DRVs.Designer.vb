Namespace Classes
    Partial Class DeviceManagerSplittedWindow__DRVs
        Inherits DeviceManagerSplittedWindow

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'DeviceManagerSplittedWindow__DRVs
            '
            Me.Name = "DeviceManagerSplittedWindow__DRVs"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
