Namespace Classes
Partial Class DeviceManagerWindowWithBtns
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' You must set free all unmanaged resources...
        Me._menuItem_findSolution.Dispose()
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _buttonLeft As System.Windows.Forms.Button
    Friend WithEvents _buttonRight As System.Windows.Forms.Button
    Friend WithEvents _pictureBoxButtons As System.Windows.Forms.PictureBox
    Friend WithEvents _panel_window As System.Windows.Forms.Panel

    Private Sub InitializeComponent()
        Me._buttonRight = New System.Windows.Forms.Button()
        Me._buttonLeft = New System.Windows.Forms.Button()
        Me._pictureBoxButtons = New System.Windows.Forms.PictureBox()
        Me._panel_window = New System.Windows.Forms.Panel()
        CType(Me._pictureBoxButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictureBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonRight
        '
        Me._buttonRight.Cursor = System.Windows.Forms.Cursors.Hand
        Me._buttonRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._buttonRight.Location = New System.Drawing.Point(117, 0)
        Me._buttonRight.Margin = New System.Windows.Forms.Padding(0)
        Me._buttonRight.Name = "ButtonRight"
        Me._buttonRight.Size = New System.Drawing.Size(134, 29)
        Me._buttonRight.TabIndex = 1
        Me._buttonRight.Text = "Find solutions"
        Me._buttonRight.UseVisualStyleBackColor = True
        Me._buttonRight.Visible = False
        '
        '_buttonLeft
        '
        Me._buttonLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me._buttonLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._buttonLeft.Location = New System.Drawing.Point(0, 0)
        Me._buttonLeft.Margin = New System.Windows.Forms.Padding(0)
        Me._buttonLeft.Name = "ButtonLeft"
        Me._buttonLeft.Size = New System.Drawing.Size(117, 29)
        Me._buttonLeft.TabIndex = 1
        Me._buttonLeft.Text = "Left"
        Me._buttonLeft.UseVisualStyleBackColor = True
        Me._buttonLeft.Visible = False
        '
        '_pictureBoxButtons
        '
        Me._pictureBoxButtons.Controls.Add(Me._buttonLeft)
        Me._pictureBoxButtons.Controls.Add(Me._buttonRight)
        Me._pictureBoxButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._pictureBoxButtons.Location = New System.Drawing.Point(0, 198)
        Me._pictureBoxButtons.Name = "_pictureBoxButtons"
        Me._pictureBoxButtons.Size = New System.Drawing.Size(251, 29)
        Me._pictureBoxButtons.TabIndex = 3
        Me._pictureBoxButtons.TabStop = False
        '
        '_panel_window
        '
        Me._panel_window.Dock = System.Windows.Forms.DockStyle.Fill
        Me._panel_window.Location = New System.Drawing.Point(0, 0)
        Me._panel_window.Name = "_panel_window"
        Me._panel_window.Padding = New System.Windows.Forms.Padding(1, 0, 1, 3)
        Me._panel_window.Size = New System.Drawing.Size(251, 198)
        Me._panel_window.TabIndex = 4
        '
        'DeviceManagerWindowWithBtns
        '
        Me.Controls.Add(Me._panel_window)
        Me.Controls.Add(Me._pictureBoxButtons)
        Me.Name = "DeviceManagerWindowWithBtns"
        Me.Size = New System.Drawing.Size(251, 227)
        CType(Me._pictureBoxButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictureBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
