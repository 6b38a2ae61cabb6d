Namespace Classes
Partial Class DeviceManagerNotifyWindow__WaitSignal__base

#Region " Dispose "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
#End Region '{Dispose}

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _pictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _label As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me._label = New System.Windows.Forms.Label()
        Me._pictureBox = New System.Windows.Forms.PictureBox()
        CType(Me._pictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_label
        '
        Me._label.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._label.AutoEllipsis = True
        Me._label.Location = New System.Drawing.Point(28, 24)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(280, 123)
        Me._label.TabIndex = 3
        Me._label.Text = "Label1"
        Me._label.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        '_pictureBox
        '
        Me._pictureBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._pictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me._pictureBox.Location = New System.Drawing.Point(59, 150)
        Me._pictureBox.Name = "_pictureBox"
        Me._pictureBox.Size = New System.Drawing.Size(220, 19)
        Me._pictureBox.TabIndex = 0
        Me._pictureBox.TabStop = False
        '
        'DeviceManagerNotifyWindow__WaitSignal__base
        '
        Me.Controls.Add(Me._label)
        Me.Controls.Add(Me._pictureBox)
        Me.Name = "DeviceManagerNotifyWindow__WaitSignal__base"
        Me.Size = New System.Drawing.Size(341, 275)
        CType(Me._pictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
