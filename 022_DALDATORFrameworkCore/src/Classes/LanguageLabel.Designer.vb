Namespace Classes
Partial Class LanguageLabel
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Me._Language = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me._PictureBox = New System.Windows.Forms.PictureBox()
        Me._Label = New System.Windows.Forms.LinkLabel()
        CType(Me._PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_PictureBox
        '
        Me._PictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me._PictureBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._PictureBox.Location = New System.Drawing.Point(0, 0)
        Me._PictureBox.Name = "_PictureBox"
        Me._PictureBox.Size = New System.Drawing.Size(26, 18)
        Me._PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me._PictureBox.TabIndex = 1
        Me._PictureBox.TabStop = False
        '
        '_Label
        '
        Me._Label.AutoEllipsis = True
        Me._Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._Label.Location = New System.Drawing.Point(26, 0)
        Me._Label.Name = "_Label"
        Me._Label.Size = New System.Drawing.Size(88, 18)
        Me._Label.TabIndex = 2
        Me._Label.TabStop = True
        Me._Label.Text = "LinkLabel1"
        Me._Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LanguageLabel
        '
        Me.Controls.Add(Me._Label)
        Me.Controls.Add(Me._PictureBox)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LanguageLabel"
        Me.Size = New System.Drawing.Size(114, 18)
        CType(Me._PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _Label As System.Windows.Forms.LinkLabel

End Class
End Namespace
