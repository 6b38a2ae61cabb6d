Namespace Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceManagerControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._pictureBox_leftSidestatus = New System.Windows.Forms.PictureBox
        Me._pictureBox_left = New System.Windows.Forms.PictureBox
        Me._pictureBox_ImageOfConnection = New System.Windows.Forms.PictureBox
        Me._linkLabel_help = New System.Windows.Forms.LinkLabel
        Me._linkLabel_software = New System.Windows.Forms.LinkLabel
        Me._linkLabel_devicesManager = New System.Windows.Forms.LinkLabel
        Me._pictureBox_monitor = New System.Windows.Forms.PictureBox
        Me._pictureBox_opStatus = New System.Windows.Forms.PictureBox
        Me._pictureBox_status = New System.Windows.Forms.PictureBox
        Me._pictureBox_usbConverter = New System.Windows.Forms.PictureBox
        Me._menuStrip = New System.Windows.Forms.MenuStrip
        Me._checkBox_dontShowAgain = New System.Windows.Forms.CheckBox
        Me._deviceManagerTabControl = New DALDATOR.Core.Classes.DeviceManagerTabControl
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        CType(Me._pictureBox_leftSidestatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictureBox_leftSidestatus.SuspendLayout()
        CType(Me._pictureBox_left, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictureBox_left.SuspendLayout()
        CType(Me._pictureBox_ImageOfConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pictureBox_monitor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictureBox_monitor.SuspendLayout()
        CType(Me._pictureBox_opStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pictureBox_status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pictureBox_usbConverter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_pictureBox_leftSidestatus
        '
        Me._pictureBox_leftSidestatus.BackColor = System.Drawing.Color.Transparent
        Me._pictureBox_leftSidestatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._pictureBox_leftSidestatus.Controls.Add(Me._pictureBox_left)
        Me._pictureBox_leftSidestatus.Controls.Add(Me._menuStrip)
        Me._pictureBox_leftSidestatus.Controls.Add(Me._checkBox_dontShowAgain)
        Me._pictureBox_leftSidestatus.Dock = System.Windows.Forms.DockStyle.Left
        Me._pictureBox_leftSidestatus.Location = New System.Drawing.Point(0, 0)
        Me._pictureBox_leftSidestatus.Name = "_pictureBox_leftSidestatus"
        Me._pictureBox_leftSidestatus.Size = New System.Drawing.Size(144, 341)
        Me._pictureBox_leftSidestatus.TabIndex = 21
        Me._pictureBox_leftSidestatus.TabStop = False
        '
        '_pictureBox_left
        '
        Me._pictureBox_left.BackColor = System.Drawing.Color.Transparent
        Me._pictureBox_left.Controls.Add(Me._pictureBox_ImageOfConnection)
        Me._pictureBox_left.Controls.Add(Me._linkLabel_help)
        Me._pictureBox_left.Controls.Add(Me._linkLabel_software)
        Me._pictureBox_left.Controls.Add(Me._linkLabel_devicesManager)
        Me._pictureBox_left.Controls.Add(Me._pictureBox_monitor)
        Me._pictureBox_left.Controls.Add(Me._pictureBox_status)
        Me._pictureBox_left.Controls.Add(Me._pictureBox_usbConverter)
        Me._pictureBox_left.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pictureBox_left.Location = New System.Drawing.Point(0, 24)
        Me._pictureBox_left.Name = "_pictureBox_left"
        Me._pictureBox_left.Size = New System.Drawing.Size(144, 282)
        Me._pictureBox_left.TabIndex = 27
        Me._pictureBox_left.TabStop = False
        '
        '_pictureBox_ImageOfConnection
        '
        Me._pictureBox_ImageOfConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._pictureBox_ImageOfConnection.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._pictureBox_ImageOfConnection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._pictureBox_ImageOfConnection.Location = New System.Drawing.Point(64, 68)
        Me._pictureBox_ImageOfConnection.Name = "_pictureBox_ImageOfConnection"
        Me._pictureBox_ImageOfConnection.Size = New System.Drawing.Size(4, 73)
        Me._pictureBox_ImageOfConnection.TabIndex = 4
        Me._pictureBox_ImageOfConnection.TabStop = False
        '
        '_linkLabel_help
        '
        Me._linkLabel_help.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._linkLabel_help.AutoEllipsis = True
        Me._linkLabel_help.Cursor = System.Windows.Forms.Cursors.Hand
        Me._linkLabel_help.Location = New System.Drawing.Point(5, 259)
        Me._linkLabel_help.Name = "_linkLabel_help"
        Me._linkLabel_help.Size = New System.Drawing.Size(135, 19)
        Me._linkLabel_help.TabIndex = 26
        Me._linkLabel_help.TabStop = True
        Me._linkLabel_help.Text = "Help"
        Me._linkLabel_help.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_linkLabel_software
        '
        Me._linkLabel_software.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._linkLabel_software.AutoEllipsis = True
        Me._linkLabel_software.Cursor = System.Windows.Forms.Cursors.Hand
        Me._linkLabel_software.Location = New System.Drawing.Point(5, 239)
        Me._linkLabel_software.Name = "_linkLabel_software"
        Me._linkLabel_software.Size = New System.Drawing.Size(134, 19)
        Me._linkLabel_software.TabIndex = 28
        Me._linkLabel_software.TabStop = True
        Me._linkLabel_software.Text = "Software"
        Me._linkLabel_software.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_linkLabel_devicesManager
        '
        Me._linkLabel_devicesManager.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._linkLabel_devicesManager.AutoEllipsis = True
        Me._linkLabel_devicesManager.Cursor = System.Windows.Forms.Cursors.Hand
        Me._linkLabel_devicesManager.Location = New System.Drawing.Point(5, 219)
        Me._linkLabel_devicesManager.Name = "_linkLabel_devicesManager"
        Me._linkLabel_devicesManager.Size = New System.Drawing.Size(135, 19)
        Me._linkLabel_devicesManager.TabIndex = 27
        Me._linkLabel_devicesManager.TabStop = True
        Me._linkLabel_devicesManager.Text = "Geräte-Manager"
        Me._linkLabel_devicesManager.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_pictureBox_monitor
        '
        Me._pictureBox_monitor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._pictureBox_monitor.Controls.Add(Me._pictureBox_opStatus)
        Me._pictureBox_monitor.Location = New System.Drawing.Point(41, 9)
        Me._pictureBox_monitor.Name = "_pictureBox_monitor"
        Me._pictureBox_monitor.Size = New System.Drawing.Size(65, 59)
        Me._pictureBox_monitor.TabIndex = 7
        Me._pictureBox_monitor.TabStop = False
        '
        '_pictureBox_opStatus
        '
        Me._pictureBox_opStatus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._pictureBox_opStatus.BackColor = System.Drawing.Color.Transparent
        Me._pictureBox_opStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me._pictureBox_opStatus.Location = New System.Drawing.Point(23, 16)
        Me._pictureBox_opStatus.Name = "_pictureBox_opStatus"
        Me._pictureBox_opStatus.Size = New System.Drawing.Size(55, 55)
        Me._pictureBox_opStatus.TabIndex = 26
        Me._pictureBox_opStatus.TabStop = False
        '
        '_pictureBox_status
        '
        Me._pictureBox_status.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._pictureBox_status.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._pictureBox_status.Location = New System.Drawing.Point(76, 79)
        Me._pictureBox_status.Name = "_pictureBox_status"
        Me._pictureBox_status.Size = New System.Drawing.Size(50, 50)
        Me._pictureBox_status.TabIndex = 4
        Me._pictureBox_status.TabStop = False
        '
        '_pictureBox_usbConverter
        '
        Me._pictureBox_usbConverter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._pictureBox_usbConverter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._pictureBox_usbConverter.Location = New System.Drawing.Point(25, 133)
        Me._pictureBox_usbConverter.Name = "_pictureBox_usbConverter"
        Me._pictureBox_usbConverter.Size = New System.Drawing.Size(80, 80)
        Me._pictureBox_usbConverter.TabIndex = 6
        Me._pictureBox_usbConverter.TabStop = False
        '
        '_menuStrip
        '
        Me._menuStrip.Location = New System.Drawing.Point(0, 0)
        Me._menuStrip.Name = "_menuStrip"
        Me._menuStrip.Size = New System.Drawing.Size(144, 24)
        Me._menuStrip.TabIndex = 23
        Me._menuStrip.Text = "MenuStrip1"
        '
        '_checkBox_dontShowAgain
        '
        Me._checkBox_dontShowAgain.AutoEllipsis = True
        Me._checkBox_dontShowAgain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._checkBox_dontShowAgain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._checkBox_dontShowAgain.ForeColor = System.Drawing.Color.Blue
        Me._checkBox_dontShowAgain.Location = New System.Drawing.Point(0, 306)
        Me._checkBox_dontShowAgain.Name = "_checkBox_dontShowAgain"
        Me._checkBox_dontShowAgain.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me._checkBox_dontShowAgain.Size = New System.Drawing.Size(144, 35)
        Me._checkBox_dontShowAgain.TabIndex = 26
        Me._checkBox_dontShowAgain.Text = "Don't show again"
        Me._checkBox_dontShowAgain.UseVisualStyleBackColor = False
        '
        '_deviceManagerTabControl
        '
        Me._deviceManagerTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._deviceManagerTabControl.Location = New System.Drawing.Point(144, 0)
        Me._deviceManagerTabControl.Name = "_deviceManagerTabControl"
        Me._deviceManagerTabControl.Size = New System.Drawing.Size(360, 341)
        Me._deviceManagerTabControl.TabIndex = 22
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoEllipsis = True
        Me.LinkLabel1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LinkLabel1.Location = New System.Drawing.Point(5, 259)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(135, 19)
        Me.LinkLabel1.TabIndex = 26
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Help"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoEllipsis = True
        Me.LinkLabel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LinkLabel2.Location = New System.Drawing.Point(5, 239)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(134, 19)
        Me.LinkLabel2.TabIndex = 28
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Software"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel3.AutoEllipsis = True
        Me.LinkLabel3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LinkLabel3.Location = New System.Drawing.Point(5, 219)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(135, 19)
        Me.LinkLabel3.TabIndex = 27
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Geräte-Manager"
        Me.LinkLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PictureBox4.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox4.Location = New System.Drawing.Point(23, 16)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(55, 55)
        Me.PictureBox4.TabIndex = 26
        Me.PictureBox4.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PictureBox5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox5.Location = New System.Drawing.Point(76, 79)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox5.TabIndex = 4
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox6.Location = New System.Drawing.Point(25, 163)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox6.TabIndex = 6
        Me.PictureBox6.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox3.Location = New System.Drawing.Point(25, 111)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox3.TabIndex = 6
        Me.PictureBox3.TabStop = False
        '
        'DeviceManagerControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._deviceManagerTabControl)
        Me.Controls.Add(Me._pictureBox_leftSidestatus)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DeviceManagerControl"
        Me.Size = New System.Drawing.Size(504, 341)
        CType(Me._pictureBox_leftSidestatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictureBox_leftSidestatus.ResumeLayout(False)
        Me._pictureBox_leftSidestatus.PerformLayout()
        CType(Me._pictureBox_left, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictureBox_left.ResumeLayout(False)
        CType(Me._pictureBox_ImageOfConnection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pictureBox_monitor, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictureBox_monitor.ResumeLayout(False)
        CType(Me._pictureBox_opStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pictureBox_status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pictureBox_usbConverter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _pictureBox_leftSidestatus As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox_ImageOfConnection As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox_monitor As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox_usbConverter As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox_status As System.Windows.Forms.PictureBox
    Friend WithEvents _linkLabel_help As System.Windows.Forms.LinkLabel
    Friend WithEvents _linkLabel_devicesManager As System.Windows.Forms.LinkLabel
    Friend WithEvents _checkBox_dontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents _pictureBox_left As System.Windows.Forms.PictureBox
    Friend WithEvents _pictureBox_opStatus As System.Windows.Forms.PictureBox
    Friend WithEvents _linkLabel_software As System.Windows.Forms.LinkLabel
    Public WithEvents _menuStrip As System.Windows.Forms.MenuStrip
    Public WithEvents _deviceManagerTabControl As DALDATOR.Core.Classes.DeviceManagerTabControl
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

End Class
End Namespace
