Namespace Classes
Partial Class DriverPackageInfoScreen
    Inherits TInfoScreen

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DriverPackageInfoScreen
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DriverPackageInfoScreen"
        Me.Size = New System.Drawing.Size(332, 266)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
