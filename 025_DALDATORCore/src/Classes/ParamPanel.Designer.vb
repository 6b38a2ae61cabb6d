Namespace Classes
Partial Class ParamPanel
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        Me._device = Nothing
    End Sub

    'Für Designer-Unterstützung erforderlich.
    'Es kann mit dem Windows Form-Designer geändert werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Button_focus = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Button_load = New System.Windows.Forms.Button
        Me.CheckBox_bLoad = New System.Windows.Forms.CheckBox
        Me.CheckBox_bShowOnlySupported = New System.Windows.Forms.CheckBox
        Me.Panel_parameter = New System.Windows.Forms.Panel
        Me.PictureBox_progressbar = New System.Windows.Forms.PictureBox
        Me.PictureBox_deviceImage = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox_progressbar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_deviceImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_focus
        '
        Me.Button_focus.AutoEllipsis = True
        Me.Button_focus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_focus.Location = New System.Drawing.Point(477, 32)
        Me.Button_focus.Name = "Button_focus"
        Me.Button_focus.Size = New System.Drawing.Size(30, 23)
        Me.Button_focus.TabIndex = 0
        Me.Button_focus.Text = "focus"
        Me.Button_focus.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 23)
        Me.ProgressBar1.TabIndex = 0
        '
        'Button_load
        '
        Me.Button_load.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_load.AutoEllipsis = True
        Me.Button_load.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_load.Location = New System.Drawing.Point(464, 22)
        Me.Button_load.Name = "Button_load"
        Me.Button_load.Size = New System.Drawing.Size(45, 35)
        Me.Button_load.TabIndex = 0
        Me.Button_load.Text = "Reload"
        Me.Button_load.UseVisualStyleBackColor = True
        '
        'CheckBox_bLoad
        '
        Me.CheckBox_bLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_bLoad.AutoEllipsis = True
        Me.CheckBox_bLoad.Checked = True
        Me.CheckBox_bLoad.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_bLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox_bLoad.Location = New System.Drawing.Point(464, 110)
        Me.CheckBox_bLoad.Name = "CheckBox_bLoad"
        Me.CheckBox_bLoad.Size = New System.Drawing.Size(50, 17)
        Me.CheckBox_bLoad.TabIndex = 1
        Me.CheckBox_bLoad.Text = "Load"
        Me.CheckBox_bLoad.UseVisualStyleBackColor = True
        Me.CheckBox_bLoad.Visible = False
        '
        'CheckBox_bShowOnlySupported
        '
        Me.CheckBox_bShowOnlySupported.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_bShowOnlySupported.AutoEllipsis = True
        Me.CheckBox_bShowOnlySupported.Checked = True
        Me.CheckBox_bShowOnlySupported.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_bShowOnlySupported.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox_bShowOnlySupported.Location = New System.Drawing.Point(464, 133)
        Me.CheckBox_bShowOnlySupported.Name = "CheckBox_bShowOnlySupported"
        Me.CheckBox_bShowOnlySupported.Size = New System.Drawing.Size(53, 17)
        Me.CheckBox_bShowOnlySupported.TabIndex = 1
        Me.CheckBox_bShowOnlySupported.Text = "ShowOnlySupported"
        Me.CheckBox_bShowOnlySupported.UseVisualStyleBackColor = True
        Me.CheckBox_bShowOnlySupported.Visible = False
        '
        'Panel_parameter
        '
        Me.Panel_parameter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_parameter.AutoScroll = True
        Me.Panel_parameter.Location = New System.Drawing.Point(3, 22)
        Me.Panel_parameter.Name = "Panel_parameter"
        Me.Panel_parameter.Size = New System.Drawing.Size(455, 382)
        Me.Panel_parameter.TabIndex = 2
        '
        'PictureBox_progressbar
        '
        Me.PictureBox_progressbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_progressbar.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox_progressbar.Name = "PictureBox_progressbar"
        Me.PictureBox_progressbar.Size = New System.Drawing.Size(506, 13)
        Me.PictureBox_progressbar.TabIndex = 1
        Me.PictureBox_progressbar.TabStop = False
        '
        'PictureBox_deviceImage
        '
        Me.PictureBox_deviceImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_deviceImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox_deviceImage.Location = New System.Drawing.Point(464, 62)
        Me.PictureBox_deviceImage.Name = "PictureBox_deviceImage"
        Me.PictureBox_deviceImage.Size = New System.Drawing.Size(45, 41)
        Me.PictureBox_deviceImage.TabIndex = 3
        Me.PictureBox_deviceImage.TabStop = False
        '
        'ParamPanel
        '
        Me.Controls.Add(Me.Panel_parameter)
        Me.Controls.Add(Me.Button_focus)
        Me.Controls.Add(Me.CheckBox_bShowOnlySupported)
        Me.Controls.Add(Me.CheckBox_bLoad)
        Me.Controls.Add(Me.PictureBox_progressbar)
        Me.Controls.Add(Me.Button_load)
        Me.Controls.Add(Me.PictureBox_deviceImage)
        Me.Name = "ParamPanel"
        Me.Size = New System.Drawing.Size(520, 407)
        CType(Me.PictureBox_progressbar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_deviceImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Button_focus As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents CheckBox_bShowOnlySupported As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox_bLoad As System.Windows.Forms.CheckBox
    Public WithEvents Button_load As System.Windows.Forms.Button
    Public WithEvents PictureBox_progressbar As System.Windows.Forms.PictureBox
    Public WithEvents Panel_parameter As System.Windows.Forms.Panel
    Public WithEvents PictureBox_deviceImage As PictureBox
End Class
End Namespace
