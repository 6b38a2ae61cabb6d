Namespace Classes
Partial Class TisInfoScreen
    Inherits FtdiInfoScreen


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
