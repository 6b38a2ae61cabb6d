Namespace Classes
Partial Class pi6000Control
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me._button_refresh = New System.Windows.Forms.Button
        Me._button_connection = New System.Windows.Forms.Button
        Me._panel_connection = New System.Windows.Forms.Panel
        Me._panel_connection_settings = New System.Windows.Forms.Panel
        Me._panel_pi6000_settings = New System.Windows.Forms.Panel
        Me._inputTextBox_Kp = New DALDATOR.Core.Classes.InputTextBox
        Me._inputTextBox_Ti = New DALDATOR.Core.Classes.InputTextBox
        Me._label_Kp_range = New System.Windows.Forms.Label
        Me._inputTextBox_Ymax = New DALDATOR.Core.Classes.InputTextBox
        Me._label_Ymax_range = New System.Windows.Forms.Label
        Me._label_Ti_range = New System.Windows.Forms.Label
        Me._button_startStop = New System.Windows.Forms.Button
        Me._panel_pi6000manualControlling = New System.Windows.Forms.Panel
        Me._button_aimingLight = New System.Windows.Forms.Button
        Me._button_focus = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me._combox_Baudrate = New Combox_Baudrate
        Me._combox_Address = New Combox_Address
        Me._combox_Portname = New Combox_Portname
        Me._panel_connection.SuspendLayout()
        Me._panel_connection_settings.SuspendLayout()
        Me._panel_pi6000_settings.SuspendLayout()
        Me._panel_pi6000manualControlling.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_button_refresh
        '
        Me._button_refresh.BackColor = System.Drawing.SystemColors.Control
        Me._button_refresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_refresh.Location = New System.Drawing.Point(-1, 27)
        Me._button_refresh.Name = "_button_refresh"
        Me._button_refresh.Size = New System.Drawing.Size(89, 42)
        Me._button_refresh.TabIndex = 3
        Me._button_refresh.UseVisualStyleBackColor = False
        '
        '_button_connection
        '
        Me._button_connection.BackColor = System.Drawing.SystemColors.Control
        Me._button_connection.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_connection.Location = New System.Drawing.Point(92, 27)
        Me._button_connection.Name = "_button_connection"
        Me._button_connection.Size = New System.Drawing.Size(182, 42)
        Me._button_connection.TabIndex = 3
        Me._button_connection.UseVisualStyleBackColor = False
        '
        '_panel_connection
        '
        Me._panel_connection.Controls.Add(Me._panel_connection_settings)
        Me._panel_connection.Controls.Add(Me._button_refresh)
        Me._panel_connection.Controls.Add(Me._button_connection)
        Me._panel_connection.Location = New System.Drawing.Point(6, 20)
        Me._panel_connection.Name = "_panel_connection"
        Me._panel_connection.Size = New System.Drawing.Size(273, 73)
        Me._panel_connection.TabIndex = 4
        '
        '_panel_connection_settings
        '
        Me._panel_connection_settings.Controls.Add(Me._combox_Baudrate)
        Me._panel_connection_settings.Controls.Add(Me._combox_Address)
        Me._panel_connection_settings.Controls.Add(Me._combox_Portname)
        Me._panel_connection_settings.Location = New System.Drawing.Point(0, 0)
        Me._panel_connection_settings.Name = "_panel_connection_settings"
        Me._panel_connection_settings.Size = New System.Drawing.Size(281, 25)
        Me._panel_connection_settings.TabIndex = 4
        '
        '_panel_pi6000_settings
        '
        Me._panel_pi6000_settings.Controls.Add(Me._inputTextBox_Kp)
        Me._panel_pi6000_settings.Controls.Add(Me._inputTextBox_Ti)
        Me._panel_pi6000_settings.Controls.Add(Me._label_Kp_range)
        Me._panel_pi6000_settings.Controls.Add(Me._inputTextBox_Ymax)
        Me._panel_pi6000_settings.Controls.Add(Me._label_Ymax_range)
        Me._panel_pi6000_settings.Controls.Add(Me._label_Ti_range)
        Me._panel_pi6000_settings.Location = New System.Drawing.Point(0, 1)
        Me._panel_pi6000_settings.Name = "_panel_pi6000_settings"
        Me._panel_pi6000_settings.Size = New System.Drawing.Size(281, 45)
        Me._panel_pi6000_settings.TabIndex = 7
        '
        '_inputTextBox_Kp
        '
        Me._inputTextBox_Kp.AcceptOnEnter = False
        Me._inputTextBox_Kp.AcceptOnLostFocus = False
        Me._inputTextBox_Kp.CancelOnEscape = False
        Me._inputTextBox_Kp.CancelOnLostFocus = False
        Me._inputTextBox_Kp.Digits = 1
        Me._inputTextBox_Kp.InputMode = DALDATOR.Core.Enums.TextBoxInputMode.Float
        Me._inputTextBox_Kp.Location = New System.Drawing.Point(186, 20)
        Me._inputTextBox_Kp.MinusAllowed = True
        Me._inputTextBox_Kp.Name = "_inputTextBox_Kp"
        Me._inputTextBox_Kp.ShowToolTip = True
        Me._inputTextBox_Kp.Size = New System.Drawing.Size(87, 21)
        Me._inputTextBox_Kp.TabIndex = 9
        Me._inputTextBox_Kp.TempValue = 0.0!
        Me._inputTextBox_Kp.Text = "0,0"
        Me._inputTextBox_Kp.ToolTipText = Nothing
        Me._inputTextBox_Kp.Value = 0.0!
        '
        '_inputTextBox_Ti
        '
        Me._inputTextBox_Ti.AcceptOnEnter = False
        Me._inputTextBox_Ti.AcceptOnLostFocus = False
        Me._inputTextBox_Ti.CancelOnEscape = False
        Me._inputTextBox_Ti.CancelOnLostFocus = False
        Me._inputTextBox_Ti.Digits = 0
        Me._inputTextBox_Ti.InputMode = DALDATOR.Core.Enums.TextBoxInputMode.[Integer]
        Me._inputTextBox_Ti.Location = New System.Drawing.Point(93, 20)
        Me._inputTextBox_Ti.MinusAllowed = True
        Me._inputTextBox_Ti.Name = "_inputTextBox_Ti"
        Me._inputTextBox_Ti.ShowToolTip = True
        Me._inputTextBox_Ti.Size = New System.Drawing.Size(87, 21)
        Me._inputTextBox_Ti.TabIndex = 9
        Me._inputTextBox_Ti.TempValue = 0.0!
        Me._inputTextBox_Ti.Text = "0"
        Me._inputTextBox_Ti.ToolTipText = Nothing
        Me._inputTextBox_Ti.Value = 0.0!
        '
        '_label_Kp_range
        '
        Me._label_Kp_range.AutoSize = True
        Me._label_Kp_range.Location = New System.Drawing.Point(184, 2)
        Me._label_Kp_range.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Kp_range.Name = "_label_Kp_range"
        Me._label_Kp_range.Size = New System.Drawing.Size(27, 15)
        Me._label_Kp_range.TabIndex = 1
        Me._label_Kp_range.Text = "0..0"
        '
        '_inputTextBox_Ymax
        '
        Me._inputTextBox_Ymax.AcceptOnEnter = False
        Me._inputTextBox_Ymax.AcceptOnLostFocus = False
        Me._inputTextBox_Ymax.CancelOnEscape = False
        Me._inputTextBox_Ymax.CancelOnLostFocus = False
        Me._inputTextBox_Ymax.Digits = 1
        Me._inputTextBox_Ymax.InputMode = DALDATOR.Core.Enums.TextBoxInputMode.Float
        Me._inputTextBox_Ymax.Location = New System.Drawing.Point(0, 20)
        Me._inputTextBox_Ymax.MinusAllowed = True
        Me._inputTextBox_Ymax.Name = "_inputTextBox_Ymax"
        Me._inputTextBox_Ymax.ShowToolTip = True
        Me._inputTextBox_Ymax.Size = New System.Drawing.Size(87, 21)
        Me._inputTextBox_Ymax.TabIndex = 9
        Me._inputTextBox_Ymax.TempValue = 0.0!
        Me._inputTextBox_Ymax.Text = "0,0"
        Me._inputTextBox_Ymax.ToolTipText = Nothing
        Me._inputTextBox_Ymax.Value = 0.0!
        '
        '_label_Ymax_range
        '
        Me._label_Ymax_range.AutoSize = True
        Me._label_Ymax_range.Location = New System.Drawing.Point(-1, 2)
        Me._label_Ymax_range.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Ymax_range.Name = "_label_Ymax_range"
        Me._label_Ymax_range.Size = New System.Drawing.Size(27, 15)
        Me._label_Ymax_range.TabIndex = 1
        Me._label_Ymax_range.Text = "0..0"
        '
        '_label_Ti_range
        '
        Me._label_Ti_range.AutoSize = True
        Me._label_Ti_range.Location = New System.Drawing.Point(92, 2)
        Me._label_Ti_range.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Ti_range.Name = "_label_Ti_range"
        Me._label_Ti_range.Size = New System.Drawing.Size(27, 15)
        Me._label_Ti_range.TabIndex = 1
        Me._label_Ti_range.Text = "0..0"
        '
        '_button_startStop
        '
        Me._button_startStop.BackColor = System.Drawing.SystemColors.Control
        Me._button_startStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_startStop.Location = New System.Drawing.Point(92, 45)
        Me._button_startStop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._button_startStop.Name = "_button_startStop"
        Me._button_startStop.Size = New System.Drawing.Size(182, 42)
        Me._button_startStop.TabIndex = 8
        Me._button_startStop.Text = "start"
        Me._button_startStop.UseVisualStyleBackColor = False
        '
        '_panel_pi6000manualControlling
        '
        Me._panel_pi6000manualControlling.Controls.Add(Me._button_aimingLight)
        Me._panel_pi6000manualControlling.Controls.Add(Me._button_startStop)
        Me._panel_pi6000manualControlling.Controls.Add(Me._panel_pi6000_settings)
        Me._panel_pi6000manualControlling.Location = New System.Drawing.Point(6, 20)
        Me._panel_pi6000manualControlling.Name = "_panel_pi6000manualControlling"
        Me._panel_pi6000manualControlling.Size = New System.Drawing.Size(273, 91)
        Me._panel_pi6000manualControlling.TabIndex = 9
        '
        '_button_aimingLight
        '
        Me._button_aimingLight.BackColor = System.Drawing.SystemColors.Control
        Me._button_aimingLight.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_aimingLight.ForeColor = System.Drawing.Color.White
        Me._button_aimingLight.Location = New System.Drawing.Point(0, 45)
        Me._button_aimingLight.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._button_aimingLight.Name = "_button_aimingLight"
        Me._button_aimingLight.Size = New System.Drawing.Size(88, 42)
        Me._button_aimingLight.TabIndex = 9
        Me._button_aimingLight.UseVisualStyleBackColor = False
        '
        '_button_focus
        '
        Me._button_focus.BackColor = System.Drawing.Color.White
        Me._button_focus.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_focus.ForeColor = System.Drawing.Color.Black
        Me._button_focus.Location = New System.Drawing.Point(306, 8)
        Me._button_focus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._button_focus.Name = "_button_focus"
        Me._button_focus.Size = New System.Drawing.Size(46, 227)
        Me._button_focus.TabIndex = 9
        Me._button_focus.Text = "focus"
        Me._button_focus.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me._panel_connection)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(287, 101)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connection"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me._panel_pi6000manualControlling)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 116)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(287, 117)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Manual Controlling"
        '
        '_combox_Baudrate
        '
        Me._combox_Baudrate.FormattingEnabled = True
        Me._combox_Baudrate.Location = New System.Drawing.Point(186, 1)
        Me._combox_Baudrate.Name = "_combox_Baudrate"
        Me._combox_Baudrate.Size = New System.Drawing.Size(87, 23)
        Me._combox_Baudrate.TabIndex = 1
        '
        '_combox_Address
        '
        Me._combox_Address.FormattingEnabled = True
        Me._combox_Address.Location = New System.Drawing.Point(93, 1)
        Me._combox_Address.Name = "_combox_Address"
        Me._combox_Address.Size = New System.Drawing.Size(87, 23)
        Me._combox_Address.TabIndex = 0
        '
        '_combox_Portname
        '
        Me._combox_Portname.FormattingEnabled = True
        Me._combox_Portname.Location = New System.Drawing.Point(0, 1)
        Me._combox_Portname.Name = "_combox_Portname"
        Me._combox_Portname.Size = New System.Drawing.Size(87, 23)
        Me._combox_Portname.TabIndex = 2
        '
        'pi6000Control
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._button_focus)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "pi6000Control"
        Me.Size = New System.Drawing.Size(299, 235)
        Me._panel_connection.ResumeLayout(False)
        Me._panel_connection_settings.ResumeLayout(False)
        Me._panel_pi6000_settings.ResumeLayout(False)
        Me._panel_pi6000_settings.PerformLayout()
        Me._panel_pi6000manualControlling.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents _button_connection As System.Windows.Forms.Button
    Public WithEvents _button_refresh As System.Windows.Forms.Button
    Public WithEvents _combox_Portname As Combox_Portname
    Public WithEvents _combox_Baudrate As Combox_Baudrate
    Public WithEvents _combox_Address As Combox_Address
    Friend WithEvents _panel_connection As System.Windows.Forms.Panel
    Friend WithEvents _panel_pi6000_settings As System.Windows.Forms.Panel
    Public WithEvents _inputTextBox_Kp As DALDATOR.Core.Classes.InputTextBox
    Public WithEvents _inputTextBox_Ymax As DALDATOR.Core.Classes.InputTextBox
    Public WithEvents _inputTextBox_Ti As DALDATOR.Core.Classes.InputTextBox
    Public WithEvents _button_startStop As System.Windows.Forms.Button
    Friend WithEvents _panel_pi6000manualControlling As System.Windows.Forms.Panel
    Public WithEvents _button_aimingLight As System.Windows.Forms.Button
    Public WithEvents _label_Ti_range As System.Windows.Forms.Label
    Public WithEvents _label_Kp_range As System.Windows.Forms.Label
    Public WithEvents _label_Ymax_range As System.Windows.Forms.Label
    Friend WithEvents _panel_connection_settings As System.Windows.Forms.Panel
    Friend WithEvents _button_focus As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
End Namespace
