Namespace Classes
Partial Class DriverInfoScreen

    Friend WithEvents _labelEx_driverPath As DALDATOR.Core.Classes.UsbLabel

#Region "Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        Me._driverFile = Nothing
    End Sub
#End Region

    Private Sub InitializeComponent()
        Me._labelEx_driverPath = New DALDATOR.Core.Classes.UsbLabel
        Me.SuspendLayout()
        '
        '_labelEx_driverPath
        '
        Me._labelEx_driverPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._labelEx_driverPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me._labelEx_driverPath.DataBinder = Nothing
        Me._labelEx_driverPath.Dock = System.Windows.Forms.DockStyle.Top
        Me._labelEx_driverPath.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._labelEx_driverPath.ForeColor = System.Drawing.Color.Blue
        Me._labelEx_driverPath.Is000DegreeTickVisible = False
        Me._labelEx_driverPath.Is090DegreeTickVisible = False
        Me._labelEx_driverPath.Is270DegreeTickVisible = False
        Me._labelEx_driverPath.IsLeftLineVisible = False
        Me._labelEx_driverPath.IsTextFramed = True
        Me._labelEx_driverPath.IsTickVisible = False
        Me._labelEx_driverPath.LeftSpaceOffset = 0
        Me._labelEx_driverPath.Location = New System.Drawing.Point(0, 0)
        Me._labelEx_driverPath.Name = "_labelEx_driverPath"
        Me._labelEx_driverPath.NullDegreeTickLength = 10
        Me._labelEx_driverPath.Padding = New System.Windows.Forms.Padding(3)
        Me._labelEx_driverPath.Size = New System.Drawing.Size(332, 21)
        Me._labelEx_driverPath.TabIndex = 0
        Me._labelEx_driverPath.Text = "Desc"
        Me._labelEx_driverPath.TextPaddingBottom = 0
        Me._labelEx_driverPath.TextPaddingTop = 0
        Me._labelEx_driverPath.Title = Nothing
        Me._labelEx_driverPath.TitleRequiredSpaceCount = 0
        '
        'DriverInfoScreen
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._labelEx_driverPath)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DriverInfoScreen"
        Me.Size = New System.Drawing.Size(332, 266)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
