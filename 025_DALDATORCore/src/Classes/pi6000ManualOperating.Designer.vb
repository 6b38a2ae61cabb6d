Namespace Classes
Partial Class pi6000ManualOperating
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me._panel_connection = New System.Windows.Forms.Panel()
        Me._button_refresh = New System.Windows.Forms.Button()
        Me._comboBox_comport = New System.Windows.Forms.ComboBox()
        Me._comboBox_bd = New System.Windows.Forms.ComboBox()
        Me._comboBox_add = New System.Windows.Forms.ComboBox()
        Me._button_connection = New System.Windows.Forms.Button()
        Me._textBox_Ymax = New System.Windows.Forms.TextBox()
        Me._label_Ti = New System.Windows.Forms.Label()
        Me._label_Ymax = New System.Windows.Forms.Label()
        Me._textBox_Kp = New System.Windows.Forms.TextBox()
        Me._label_Kp = New System.Windows.Forms.Label()
        Me._textBox_Ti = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._panel_settings = New System.Windows.Forms.Panel()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me._button_pilotLicht = New System.Windows.Forms.Button()
        Me.Button43 = New System.Windows.Forms.Button()
        Me.Button37 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button42 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button41 = New System.Windows.Forms.Button()
        Me.Button35 = New System.Windows.Forms.Button()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button40 = New System.Windows.Forms.Button()
        Me.Button34 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button46 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button45 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button44 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me._button_startStop = New System.Windows.Forms.Button()
        Me._pictureBox_Ycur = New System.Windows.Forms.PictureBox()
        Me._panel_ui = New System.Windows.Forms.Panel()
        Me._label_wanted = New System.Windows.Forms.TextBox()
        Me._label_actual = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me._label_pi6000_vs = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_pyroName = New System.Windows.Forms.ToolStripStatusLabel()
        Me._label_date_now = New System.Windows.Forms.ToolStripStatusLabel()
        Me._panel_connection.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me._panel_settings.SuspendLayout()
        CType(Me._pictureBox_Ycur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._panel_ui.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_panel_connection
        '
        Me._panel_connection.Controls.Add(Me._button_refresh)
        Me._panel_connection.Controls.Add(Me._comboBox_comport)
        Me._panel_connection.Controls.Add(Me._comboBox_bd)
        Me._panel_connection.Controls.Add(Me._comboBox_add)
        Me._panel_connection.Location = New System.Drawing.Point(12, 5)
        Me._panel_connection.Name = "_panel_connection"
        Me._panel_connection.Size = New System.Drawing.Size(385, 23)
        Me._panel_connection.TabIndex = 0
        '
        '_button_refresh
        '
        Me._button_refresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_refresh.Location = New System.Drawing.Point(336, -1)
        Me._button_refresh.Name = "_button_refresh"
        Me._button_refresh.Size = New System.Drawing.Size(48, 25)
        Me._button_refresh.TabIndex = 1
        Me._button_refresh.UseVisualStyleBackColor = True
        '
        '_comboBox_comport
        '
        Me._comboBox_comport.FormattingEnabled = True
        Me._comboBox_comport.Location = New System.Drawing.Point(225, 0)
        Me._comboBox_comport.Name = "_comboBox_comport"
        Me._comboBox_comport.Size = New System.Drawing.Size(102, 23)
        Me._comboBox_comport.TabIndex = 0
        '
        '_comboBox_bd
        '
        Me._comboBox_bd.FormattingEnabled = True
        Me._comboBox_bd.Location = New System.Drawing.Point(113, 0)
        Me._comboBox_bd.Name = "_comboBox_bd"
        Me._comboBox_bd.Size = New System.Drawing.Size(102, 23)
        Me._comboBox_bd.TabIndex = 0
        '
        '_comboBox_add
        '
        Me._comboBox_add.FormattingEnabled = True
        Me._comboBox_add.Location = New System.Drawing.Point(1, 0)
        Me._comboBox_add.Name = "_comboBox_add"
        Me._comboBox_add.Size = New System.Drawing.Size(102, 23)
        Me._comboBox_add.TabIndex = 0
        '
        '_button_connection
        '
        Me._button_connection.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_connection.Location = New System.Drawing.Point(420, 4)
        Me._button_connection.Name = "_button_connection"
        Me._button_connection.Size = New System.Drawing.Size(223, 25)
        Me._button_connection.TabIndex = 1
        Me._button_connection.UseVisualStyleBackColor = True
        '
        '_textBox_Ymax
        '
        Me._textBox_Ymax.Location = New System.Drawing.Point(69, 6)
        Me._textBox_Ymax.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._textBox_Ymax.Name = "_textBox_Ymax"
        Me._textBox_Ymax.Size = New System.Drawing.Size(103, 21)
        Me._textBox_Ymax.TabIndex = 0
        '
        '_label_Ti
        '
        Me._label_Ti.AutoSize = True
        Me._label_Ti.Location = New System.Drawing.Point(10, 53)
        Me._label_Ti.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Ti.Name = "_label_Ti"
        Me._label_Ti.Size = New System.Drawing.Size(45, 15)
        Me._label_Ti.TabIndex = 1
        Me._label_Ti.Text = "Ti [{0}]"
        '
        '_label_Ymax
        '
        Me._label_Ymax.AutoSize = True
        Me._label_Ymax.Location = New System.Drawing.Point(10, 9)
        Me._label_Ymax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Ymax.Name = "_label_Ymax"
        Me._label_Ymax.Size = New System.Drawing.Size(67, 15)
        Me._label_Ymax.TabIndex = 1
        Me._label_Ymax.Text = "Ymax [{0}]"
        '
        '_textBox_Kp
        '
        Me._textBox_Kp.Location = New System.Drawing.Point(69, 28)
        Me._textBox_Kp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._textBox_Kp.Name = "_textBox_Kp"
        Me._textBox_Kp.Size = New System.Drawing.Size(103, 21)
        Me._textBox_Kp.TabIndex = 0
        '
        '_label_Kp
        '
        Me._label_Kp.AutoSize = True
        Me._label_Kp.Location = New System.Drawing.Point(10, 31)
        Me._label_Kp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._label_Kp.Name = "_label_Kp"
        Me._label_Kp.Size = New System.Drawing.Size(50, 15)
        Me._label_Kp.TabIndex = 1
        Me._label_Kp.Text = "Kp [{0}]"
        '
        '_textBox_Ti
        '
        Me._textBox_Ti.Location = New System.Drawing.Point(69, 50)
        Me._textBox_Ti.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._textBox_Ti.Name = "_textBox_Ti"
        Me._textBox_Ti.Size = New System.Drawing.Size(103, 21)
        Me._textBox_Ti.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._panel_settings)
        Me.Panel1.Controls.Add(Me.Button21)
        Me.Panel1.Controls.Add(Me.Button14)
        Me.Panel1.Controls.Add(Me._button_pilotLicht)
        Me.Panel1.Controls.Add(Me.Button43)
        Me.Panel1.Controls.Add(Me.Button37)
        Me.Panel1.Controls.Add(Me.Button31)
        Me.Panel1.Controls.Add(Me.Button42)
        Me.Panel1.Controls.Add(Me.Button36)
        Me.Panel1.Controls.Add(Me.Button7)
        Me.Panel1.Controls.Add(Me.Button20)
        Me.Panel1.Controls.Add(Me.Button13)
        Me.Panel1.Controls.Add(Me.Button41)
        Me.Panel1.Controls.Add(Me.Button35)
        Me.Panel1.Controls.Add(Me.Button30)
        Me.Panel1.Controls.Add(Me.Button40)
        Me.Panel1.Controls.Add(Me.Button34)
        Me.Panel1.Controls.Add(Me.Button6)
        Me.Panel1.Controls.Add(Me.Button19)
        Me.Panel1.Controls.Add(Me.Button12)
        Me.Panel1.Controls.Add(Me.Button39)
        Me.Panel1.Controls.Add(Me.Button33)
        Me.Panel1.Controls.Add(Me.Button29)
        Me.Panel1.Controls.Add(Me.Button38)
        Me.Panel1.Controls.Add(Me.Button32)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Button46)
        Me.Panel1.Controls.Add(Me.Button25)
        Me.Panel1.Controls.Add(Me.Button18)
        Me.Panel1.Controls.Add(Me.Button11)
        Me.Panel1.Controls.Add(Me.Button28)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Button45)
        Me.Panel1.Controls.Add(Me.Button24)
        Me.Panel1.Controls.Add(Me.Button17)
        Me.Panel1.Controls.Add(Me.Button10)
        Me.Panel1.Controls.Add(Me.Button27)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button44)
        Me.Panel1.Controls.Add(Me.Button23)
        Me.Panel1.Controls.Add(Me.Button16)
        Me.Panel1.Controls.Add(Me.Button9)
        Me.Panel1.Controls.Add(Me.Button26)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button22)
        Me.Panel1.Controls.Add(Me.Button15)
        Me.Panel1.Controls.Add(Me.Button8)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Location = New System.Drawing.Point(1, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(571, 241)
        Me.Panel1.TabIndex = 2
        '
        '_panel_settings
        '
        Me._panel_settings.Controls.Add(Me._textBox_Ymax)
        Me._panel_settings.Controls.Add(Me._label_Ti)
        Me._panel_settings.Controls.Add(Me._label_Ymax)
        Me._panel_settings.Controls.Add(Me._textBox_Kp)
        Me._panel_settings.Controls.Add(Me._label_Kp)
        Me._panel_settings.Controls.Add(Me._textBox_Ti)
        Me._panel_settings.Location = New System.Drawing.Point(394, 167)
        Me._panel_settings.Name = "_panel_settings"
        Me._panel_settings.Size = New System.Drawing.Size(176, 73)
        Me._panel_settings.TabIndex = 6
        '
        'Button21
        '
        Me.Button21.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button21.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button21.Location = New System.Drawing.Point(335, 149)
        Me.Button21.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(48, 38)
        Me.Button21.TabIndex = 5
        Me.Button21.Text = "850"
        Me.Button21.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.Red
        Me.Button14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button14.Location = New System.Drawing.Point(335, 101)
        Me.Button14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(48, 38)
        Me.Button14.TabIndex = 5
        Me.Button14.Text = "630"
        Me.Button14.UseVisualStyleBackColor = False
        '
        '_button_pilotLicht
        '
        Me._button_pilotLicht.BackColor = System.Drawing.Color.White
        Me._button_pilotLicht.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_pilotLicht.ForeColor = System.Drawing.Color.White
        Me._button_pilotLicht.Location = New System.Drawing.Point(519, 72)
        Me._button_pilotLicht.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._button_pilotLicht.Name = "_button_pilotLicht"
        Me._button_pilotLicht.Size = New System.Drawing.Size(48, 28)
        Me._button_pilotLicht.TabIndex = 5
        Me._button_pilotLicht.UseVisualStyleBackColor = False
        '
        'Button43
        '
        Me.Button43.BackColor = System.Drawing.Color.Gray
        Me.Button43.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button43.ForeColor = System.Drawing.Color.White
        Me.Button43.Location = New System.Drawing.Point(519, 101)
        Me.Button43.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button43.Name = "Button43"
        Me.Button43.Size = New System.Drawing.Size(48, 28)
        Me.Button43.TabIndex = 5
        Me.Button43.Text = "+100"
        Me.Button43.UseVisualStyleBackColor = False
        '
        'Button37
        '
        Me.Button37.BackColor = System.Drawing.Color.Gray
        Me.Button37.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button37.ForeColor = System.Drawing.Color.White
        Me.Button37.Location = New System.Drawing.Point(519, 5)
        Me.Button37.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(48, 28)
        Me.Button37.TabIndex = 5
        Me.Button37.Text = "+5"
        Me.Button37.UseVisualStyleBackColor = False
        '
        'Button31
        '
        Me.Button31.BackColor = System.Drawing.Color.DarkGray
        Me.Button31.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button31.Location = New System.Drawing.Point(335, 5)
        Me.Button31.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(48, 38)
        Me.Button31.TabIndex = 5
        Me.Button31.Text = "300"
        Me.Button31.UseVisualStyleBackColor = False
        '
        'Button42
        '
        Me.Button42.BackColor = System.Drawing.Color.Gray
        Me.Button42.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button42.ForeColor = System.Drawing.Color.White
        Me.Button42.Location = New System.Drawing.Point(519, 139)
        Me.Button42.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button42.Name = "Button42"
        Me.Button42.Size = New System.Drawing.Size(48, 28)
        Me.Button42.TabIndex = 5
        Me.Button42.Text = "-100"
        Me.Button42.UseVisualStyleBackColor = False
        '
        'Button36
        '
        Me.Button36.BackColor = System.Drawing.Color.Gray
        Me.Button36.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button36.ForeColor = System.Drawing.Color.White
        Me.Button36.Location = New System.Drawing.Point(519, 43)
        Me.Button36.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(48, 28)
        Me.Button36.TabIndex = 5
        Me.Button36.Text = "-5"
        Me.Button36.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.Silver
        Me.Button7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button7.Location = New System.Drawing.Point(335, 53)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(48, 38)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "450"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button20
        '
        Me.Button20.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button20.Location = New System.Drawing.Point(279, 149)
        Me.Button20.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(48, 38)
        Me.Button20.TabIndex = 5
        Me.Button20.Text = "820"
        Me.Button20.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.Red
        Me.Button13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button13.Location = New System.Drawing.Point(279, 101)
        Me.Button13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(48, 38)
        Me.Button13.TabIndex = 5
        Me.Button13.Text = "600"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button41
        '
        Me.Button41.BackColor = System.Drawing.Color.Gray
        Me.Button41.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button41.ForeColor = System.Drawing.Color.White
        Me.Button41.Location = New System.Drawing.Point(463, 101)
        Me.Button41.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button41.Name = "Button41"
        Me.Button41.Size = New System.Drawing.Size(48, 28)
        Me.Button41.TabIndex = 5
        Me.Button41.Text = "+50"
        Me.Button41.UseVisualStyleBackColor = False
        '
        'Button35
        '
        Me.Button35.BackColor = System.Drawing.Color.Gray
        Me.Button35.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button35.ForeColor = System.Drawing.Color.White
        Me.Button35.Location = New System.Drawing.Point(463, 5)
        Me.Button35.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(48, 28)
        Me.Button35.TabIndex = 5
        Me.Button35.Text = "+2"
        Me.Button35.UseVisualStyleBackColor = False
        '
        'Button30
        '
        Me.Button30.BackColor = System.Drawing.Color.DarkGray
        Me.Button30.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button30.Location = New System.Drawing.Point(279, 5)
        Me.Button30.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(48, 38)
        Me.Button30.TabIndex = 5
        Me.Button30.Text = "280"
        Me.Button30.UseVisualStyleBackColor = False
        '
        'Button40
        '
        Me.Button40.BackColor = System.Drawing.Color.Gray
        Me.Button40.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button40.ForeColor = System.Drawing.Color.White
        Me.Button40.Location = New System.Drawing.Point(463, 139)
        Me.Button40.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button40.Name = "Button40"
        Me.Button40.Size = New System.Drawing.Size(48, 28)
        Me.Button40.TabIndex = 5
        Me.Button40.Text = "-50"
        Me.Button40.UseVisualStyleBackColor = False
        '
        'Button34
        '
        Me.Button34.BackColor = System.Drawing.Color.Gray
        Me.Button34.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button34.ForeColor = System.Drawing.Color.White
        Me.Button34.Location = New System.Drawing.Point(463, 43)
        Me.Button34.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(48, 28)
        Me.Button34.TabIndex = 5
        Me.Button34.Text = "-2"
        Me.Button34.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.Silver
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button6.Location = New System.Drawing.Point(279, 53)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(48, 38)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "440"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button19.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button19.Location = New System.Drawing.Point(223, 149)
        Me.Button19.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(48, 38)
        Me.Button19.TabIndex = 5
        Me.Button19.Text = "800"
        Me.Button19.UseVisualStyleBackColor = False
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.Color.Red
        Me.Button12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button12.Location = New System.Drawing.Point(223, 101)
        Me.Button12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(48, 38)
        Me.Button12.TabIndex = 5
        Me.Button12.Text = "580"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button39
        '
        Me.Button39.BackColor = System.Drawing.Color.Gray
        Me.Button39.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button39.ForeColor = System.Drawing.Color.White
        Me.Button39.Location = New System.Drawing.Point(407, 101)
        Me.Button39.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button39.Name = "Button39"
        Me.Button39.Size = New System.Drawing.Size(48, 28)
        Me.Button39.TabIndex = 5
        Me.Button39.Text = "+10"
        Me.Button39.UseVisualStyleBackColor = False
        '
        'Button33
        '
        Me.Button33.BackColor = System.Drawing.Color.Gray
        Me.Button33.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button33.ForeColor = System.Drawing.Color.White
        Me.Button33.Location = New System.Drawing.Point(407, 5)
        Me.Button33.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(48, 28)
        Me.Button33.TabIndex = 5
        Me.Button33.Text = "+1"
        Me.Button33.UseVisualStyleBackColor = False
        '
        'Button29
        '
        Me.Button29.BackColor = System.Drawing.Color.DarkGray
        Me.Button29.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button29.Location = New System.Drawing.Point(223, 5)
        Me.Button29.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(48, 38)
        Me.Button29.TabIndex = 5
        Me.Button29.Text = "250"
        Me.Button29.UseVisualStyleBackColor = False
        '
        'Button38
        '
        Me.Button38.BackColor = System.Drawing.Color.Gray
        Me.Button38.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button38.ForeColor = System.Drawing.Color.White
        Me.Button38.Location = New System.Drawing.Point(407, 139)
        Me.Button38.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(48, 28)
        Me.Button38.TabIndex = 5
        Me.Button38.Text = "-10"
        Me.Button38.UseVisualStyleBackColor = False
        '
        'Button32
        '
        Me.Button32.BackColor = System.Drawing.Color.Gray
        Me.Button32.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button32.ForeColor = System.Drawing.Color.White
        Me.Button32.Location = New System.Drawing.Point(407, 43)
        Me.Button32.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(48, 28)
        Me.Button32.TabIndex = 5
        Me.Button32.Text = "-1"
        Me.Button32.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Silver
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button5.Location = New System.Drawing.Point(223, 53)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(48, 38)
        Me.Button5.TabIndex = 5
        Me.Button5.Text = "420"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button46
        '
        Me.Button46.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button46.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button46.Location = New System.Drawing.Point(335, 197)
        Me.Button46.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button46.Name = "Button46"
        Me.Button46.Size = New System.Drawing.Size(48, 38)
        Me.Button46.TabIndex = 5
        Me.Button46.Text = "1300"
        Me.Button46.UseVisualStyleBackColor = False
        '
        'Button25
        '
        Me.Button25.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button25.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button25.Location = New System.Drawing.Point(167, 197)
        Me.Button25.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(48, 38)
        Me.Button25.TabIndex = 5
        Me.Button25.Text = "1000"
        Me.Button25.UseVisualStyleBackColor = False
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button18.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button18.Location = New System.Drawing.Point(167, 149)
        Me.Button18.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(48, 38)
        Me.Button18.TabIndex = 5
        Me.Button18.Text = "750"
        Me.Button18.UseVisualStyleBackColor = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.Red
        Me.Button11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button11.Location = New System.Drawing.Point(167, 101)
        Me.Button11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(48, 38)
        Me.Button11.TabIndex = 5
        Me.Button11.Text = "550"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Button28
        '
        Me.Button28.BackColor = System.Drawing.Color.DarkGray
        Me.Button28.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button28.Location = New System.Drawing.Point(167, 5)
        Me.Button28.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(48, 38)
        Me.Button28.TabIndex = 5
        Me.Button28.Text = "230"
        Me.Button28.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Silver
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.Location = New System.Drawing.Point(167, 53)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(48, 38)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "400"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button45
        '
        Me.Button45.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button45.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button45.Location = New System.Drawing.Point(279, 197)
        Me.Button45.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button45.Name = "Button45"
        Me.Button45.Size = New System.Drawing.Size(48, 38)
        Me.Button45.TabIndex = 5
        Me.Button45.Text = "1200"
        Me.Button45.UseVisualStyleBackColor = False
        '
        'Button24
        '
        Me.Button24.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button24.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button24.Location = New System.Drawing.Point(111, 197)
        Me.Button24.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(48, 38)
        Me.Button24.TabIndex = 5
        Me.Button24.Text = "950"
        Me.Button24.UseVisualStyleBackColor = False
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button17.Location = New System.Drawing.Point(111, 149)
        Me.Button17.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(48, 38)
        Me.Button17.TabIndex = 5
        Me.Button17.Text = "700"
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button10.Location = New System.Drawing.Point(111, 101)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(48, 38)
        Me.Button10.TabIndex = 5
        Me.Button10.Text = "520"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.BackColor = System.Drawing.Color.DarkGray
        Me.Button27.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button27.Location = New System.Drawing.Point(111, 5)
        Me.Button27.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(48, 38)
        Me.Button27.TabIndex = 5
        Me.Button27.Text = "200"
        Me.Button27.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Silver
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.Location = New System.Drawing.Point(111, 53)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(48, 38)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "380"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button44
        '
        Me.Button44.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button44.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button44.Location = New System.Drawing.Point(223, 197)
        Me.Button44.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button44.Name = "Button44"
        Me.Button44.Size = New System.Drawing.Size(48, 38)
        Me.Button44.TabIndex = 5
        Me.Button44.Text = "1100"
        Me.Button44.UseVisualStyleBackColor = False
        '
        'Button23
        '
        Me.Button23.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button23.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button23.Location = New System.Drawing.Point(55, 197)
        Me.Button23.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(48, 38)
        Me.Button23.TabIndex = 5
        Me.Button23.Text = "930"
        Me.Button23.UseVisualStyleBackColor = False
        '
        'Button16
        '
        Me.Button16.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button16.Location = New System.Drawing.Point(55, 149)
        Me.Button16.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(48, 38)
        Me.Button16.TabIndex = 5
        Me.Button16.Text = "680"
        Me.Button16.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button9.Location = New System.Drawing.Point(55, 101)
        Me.Button9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(48, 38)
        Me.Button9.TabIndex = 5
        Me.Button9.Text = "500"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.BackColor = System.Drawing.Color.DarkGray
        Me.Button26.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button26.Location = New System.Drawing.Point(55, 5)
        Me.Button26.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(48, 38)
        Me.Button26.TabIndex = 5
        Me.Button26.Text = "180"
        Me.Button26.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Silver
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.Location = New System.Drawing.Point(55, 53)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(48, 38)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "350"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button22
        '
        Me.Button22.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Button22.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button22.Location = New System.Drawing.Point(-1, 197)
        Me.Button22.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(48, 38)
        Me.Button22.TabIndex = 5
        Me.Button22.Text = "900"
        Me.Button22.UseVisualStyleBackColor = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.FromArgb(255, 128, 0)
        Me.Button15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button15.Location = New System.Drawing.Point(-1, 149)
        Me.Button15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(48, 38)
        Me.Button15.TabIndex = 5
        Me.Button15.Text = "650"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button8.Location = New System.Drawing.Point(-1, 101)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(48, 38)
        Me.Button8.TabIndex = 5
        Me.Button8.Text = "480"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Silver
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(-1, 53)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 38)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "330"
        Me.Button1.UseVisualStyleBackColor = False
        '
        '_button_startStop
        '
        Me._button_startStop.BackColor = System.Drawing.SystemColors.Control
        Me._button_startStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me._button_startStop.Location = New System.Drawing.Point(408, 248)
        Me._button_startStop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._button_startStop.Name = "_button_startStop"
        Me._button_startStop.Size = New System.Drawing.Size(160, 133)
        Me._button_startStop.TabIndex = 5
        Me._button_startStop.Text = "start"
        Me._button_startStop.UseVisualStyleBackColor = False
        '
        '_pictureBox_Ycur
        '
        Me._pictureBox_Ycur.BackColor = System.Drawing.Color.WhiteSmoke
        Me._pictureBox_Ycur.Location = New System.Drawing.Point(580, 9)
        Me._pictureBox_Ycur.Name = "_pictureBox_Ycur"
        Me._pictureBox_Ycur.Size = New System.Drawing.Size(50, 372)
        Me._pictureBox_Ycur.TabIndex = 6
        Me._pictureBox_Ycur.TabStop = False
        '
        '_panel_ui
        '
        Me._panel_ui.Controls.Add(Me._label_wanted)
        Me._panel_ui.Controls.Add(Me._label_actual)
        Me._panel_ui.Controls.Add(Me.Panel1)
        Me._panel_ui.Controls.Add(Me._pictureBox_Ycur)
        Me._panel_ui.Controls.Add(Me._button_startStop)
        Me._panel_ui.Location = New System.Drawing.Point(12, 35)
        Me._panel_ui.Name = "_panel_ui"
        Me._panel_ui.Size = New System.Drawing.Size(630, 387)
        Me._panel_ui.TabIndex = 7
        '
        '_label_wanted
        '
        Me._label_wanted.BackColor = System.Drawing.Color.Silver
        Me._label_wanted.Font = New System.Drawing.Font("DS-Digital", 48.0!, System.Drawing.FontStyle.Bold)
        Me._label_wanted.ForeColor = System.Drawing.Color.White
        Me._label_wanted.Location = New System.Drawing.Point(0, 249)
        Me._label_wanted.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._label_wanted.Multiline = True
        Me._label_wanted.Name = "_label_wanted"
        Me._label_wanted.ReadOnly = True
        Me._label_wanted.Size = New System.Drawing.Size(383, 65)
        Me._label_wanted.TabIndex = 0
        Me._label_wanted.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_label_actual
        '
        Me._label_actual.BackColor = System.Drawing.Color.Black
        Me._label_actual.Font = New System.Drawing.Font("DS-Digital", 48.0!, System.Drawing.FontStyle.Bold)
        Me._label_actual.ForeColor = System.Drawing.Color.White
        Me._label_actual.Location = New System.Drawing.Point(0, 315)
        Me._label_actual.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._label_actual.Multiline = True
        Me._label_actual.Name = "_label_actual"
        Me._label_actual.ReadOnly = True
        Me._label_actual.Size = New System.Drawing.Size(383, 65)
        Me._label_actual.TabIndex = 0
        Me._label_actual.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._label_pi6000_vs, Me._label_pyroName, Me._label_date_now})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 431)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(654, 24)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        '_label_pi6000_vs
        '
        Me._label_pi6000_vs.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me._label_pi6000_vs.Name = "_label_pi6000_vs"
        Me._label_pi6000_vs.Size = New System.Drawing.Size(124, 19)
        Me._label_pi6000_vs.Text = "ToolStripStatusLabel1"
        '
        '_label_pyroName
        '
        Me._label_pyroName.Name = "_label_pyroName"
        Me._label_pyroName.Size = New System.Drawing.Size(98, 19)
        Me._label_pyroName.Text = "_label_pyroName"
        '
        '_label_date_now
        '
        Me._label_date_now.Name = "_label_date_now"
        Me._label_date_now.Size = New System.Drawing.Size(417, 19)
        Me._label_date_now.Spring = True
        Me._label_date_now.Text = "ToolStripStatusLabel3"
        Me._label_date_now.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pi6000ManualOperating
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._button_connection)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me._panel_ui)
        Me.Controls.Add(Me._panel_connection)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "pi6000ManualOperating"
        Me.Size = New System.Drawing.Size(654, 455)
        Me._panel_connection.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me._panel_settings.ResumeLayout(False)
        Me._panel_settings.PerformLayout()
        CType(Me._pictureBox_Ycur, System.ComponentModel.ISupportInitialize).EndInit()
        Me._panel_ui.ResumeLayout(False)
        Me._panel_ui.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _comboBox_add As System.Windows.Forms.ComboBox
    Friend WithEvents _comboBox_bd As System.Windows.Forms.ComboBox
    Friend WithEvents _comboBox_comport As System.Windows.Forms.ComboBox
    Friend WithEvents _button_refresh As System.Windows.Forms.Button
    Friend WithEvents _panel_connection As System.Windows.Forms.Panel
    Friend WithEvents _textBox_Ymax As System.Windows.Forms.TextBox
    Friend WithEvents _label_Ti As System.Windows.Forms.Label
    Friend WithEvents _label_Ymax As System.Windows.Forms.Label
    Friend WithEvents _textBox_Kp As System.Windows.Forms.TextBox
    Friend WithEvents _label_Kp As System.Windows.Forms.Label
    Friend WithEvents _textBox_Ti As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _button_startStop As System.Windows.Forms.Button
    Friend WithEvents _button_connection As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button43 As System.Windows.Forms.Button
    Friend WithEvents Button42 As System.Windows.Forms.Button
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents _pictureBox_Ycur As System.Windows.Forms.PictureBox
    Friend WithEvents _panel_ui As System.Windows.Forms.Panel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents _label_pi6000_vs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _label_pyroName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _panel_settings As System.Windows.Forms.Panel
    Friend WithEvents _label_actual As System.Windows.Forms.TextBox
    Friend WithEvents _label_wanted As System.Windows.Forms.TextBox
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button44 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents _button_pilotLicht As System.Windows.Forms.Button
    Friend WithEvents _label_date_now As System.Windows.Forms.ToolStripStatusLabel

End Class
End Namespace
