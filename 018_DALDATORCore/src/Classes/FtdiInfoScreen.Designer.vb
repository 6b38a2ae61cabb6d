Namespace Classes
Partial Class FtdiInfoScreen
    Inherits UsbInfoScreen


    Private Sub InitializeComponent()
        Me.SuspendLayout()
        ' 
        ' FtdiUsbInfoScreen
        ' 
        Me.Name = "FtdiUsbInfoScreen"
        Me.Size = New System.Drawing.Size(301, 257)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
