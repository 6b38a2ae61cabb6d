Partial Class DaldatorPointStreamTrendViewerExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._TabPagesControl = New DALDATOR.Core.Classes.DaldatorTabPagesControl
        Me._PictureBox_Left = New System.Windows.Forms.PictureBox
        Me._ScalingY_Left = New DALDATOR.Core.Classes.DaldatorOsiScalingY
        Me._ScrollBarY = New DALDATOR.Core.Classes.DaldatorZoomScrollBarY
        Me._PictureBox_Offset_LT = New System.Windows.Forms.PictureBox
        Me._PictureBox_left_top_cc = New System.Windows.Forms.PictureBox
        Me._PictureBox_Offset_LB = New System.Windows.Forms.PictureBox
        Me.OsiChannelSelector_Left = New DaldatorOsiChannelSelector
        Me._TotalClip_Left = New DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerTotalClip
        Me._PictureBox_Offset_LR = New System.Windows.Forms.PictureBox
        Me._PictureBox_Rght = New System.Windows.Forms.PictureBox
        Me._ScalingY_Rght = New DALDATOR.Core.Classes.DaldatorOsiScalingY
        Me._PictureBox_right_top_cc = New System.Windows.Forms.PictureBox
        Me._PictureBox_Offset_RT = New System.Windows.Forms.PictureBox
        Me._PictureBox_Offset_RB = New System.Windows.Forms.PictureBox
        Me.OsiChannelSelector_Right = New DaldatorOsiChannelSelector
        Me._TotalClip_Unique = New DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerTotalClip
        Me._PictureBox_Offset_RL = New System.Windows.Forms.PictureBox
        Me._PictureBox_Mdle = New System.Windows.Forms.PictureBox
        Me._PictureBox_Offset_BB = New System.Windows.Forms.PictureBox
        Me._ScalingX = New DALDATOR.Core.Classes.DaldatorOsiScalingX
        Me._ScrollBarX = New DALDATOR.Core.Classes.DaldatorZoomScrollBarX
        Me._Panel_RangeXshiftShadow = New System.Windows.Forms.Panel
        Me._ScrollBarHistory = New DALDATOR.Core.Classes.DaldatorOsiScrollBarHistory
        Me._Button_RangeXshiftShadow_start = New System.Windows.Forms.Button
        Me._Button_RangeXshiftShadow_now = New System.Windows.Forms.Button
        CType(Me._PictureBox_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._PictureBox_Left.SuspendLayout()
        CType(Me._ScalingY_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ScalingY_Left.SuspendLayout()
        CType(Me._PictureBox_Offset_LT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_left_top_cc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Offset_LB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TotalClip_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Offset_LR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Rght, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._PictureBox_Rght.SuspendLayout()
        CType(Me._ScalingY_Rght, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_right_top_cc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Offset_RT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Offset_RB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TotalClip_Unique, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Offset_RL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PictureBox_Mdle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._PictureBox_Mdle.SuspendLayout()
        CType(Me._PictureBox_Offset_BB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._ScalingX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ScalingX.SuspendLayout()
        Me._Panel_RangeXshiftShadow.SuspendLayout()
        Me.SuspendLayout()
        '
        '_TabPagesControl
        '
        Me._TabPagesControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TabPagesControl.Location = New System.Drawing.Point(0, 0)
        Me._TabPagesControl.Name = "_TabPagesControl"
        Me._TabPagesControl.SelectedTabPage = Nothing
        Me._TabPagesControl.Size = New System.Drawing.Size(477, 309)
        Me._TabPagesControl.TabColor = System.Drawing.Color.LightSteelBlue
        Me._TabPagesControl.TabIndex = 0
        Me._TabPagesControl.Text = "f"
        Me._TabPagesControl.TopMargin = 3
        '
        '_PictureBox_Left
        '
        Me._PictureBox_Left.Controls.Add(Me._ScalingY_Left)
        Me._PictureBox_Left.Controls.Add(Me._PictureBox_Offset_LT)
        Me._PictureBox_Left.Controls.Add(Me._PictureBox_left_top_cc)
        Me._PictureBox_Left.Controls.Add(Me._PictureBox_Offset_LB)
        Me._PictureBox_Left.Controls.Add(Me.OsiChannelSelector_Left)
        Me._PictureBox_Left.Controls.Add(Me._TotalClip_Left)
        Me._PictureBox_Left.Controls.Add(Me._PictureBox_Offset_LR)
        Me._PictureBox_Left.Dock = System.Windows.Forms.DockStyle.Left
        Me._PictureBox_Left.Location = New System.Drawing.Point(0, 0)
        Me._PictureBox_Left.Name = "_PictureBox_Left"
        Me._PictureBox_Left.Size = New System.Drawing.Size(81, 383)
        Me._PictureBox_Left.TabIndex = 29
        Me._PictureBox_Left.TabStop = False
        '
        '_ScalingY_Left
        '
        Me._ScalingY_Left.BottomRectVisible = True
        Me._ScalingY_Left.Controls.Add(Me._ScrollBarY)
        Me._ScalingY_Left.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.17"
        Me._ScalingY_Left.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ScalingY_Left.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._ScalingY_Left.Location = New System.Drawing.Point(0, 23)
        Me._ScalingY_Left.Name = "_ScalingY_Left"
        Me._ScalingY_Left.RangeMouseAccessable = True
        Me._ScalingY_Left.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._ScalingY_Left.RangeXgridAuto = True
        Me._ScalingY_Left.RangeYdisplayFormat = Nothing
        Me._ScalingY_Left.RangeYgridAuto = True
        Me._ScalingY_Left.RangeZoomMouseAccessable = True
        Me._ScalingY_Left.Size = New System.Drawing.Size(80, 286)
        Me._ScalingY_Left.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._ScalingY_Left.TabIndex = 17
        Me._ScalingY_Left.TabPage = CType(Nothing, DALDATOR.Core.INTERFACEs.ITabpage)
        Me._ScalingY_Left.TabStop = False
        Me._ScalingY_Left.TopRectVisible = True
        '
        '_ScrollBarY
        '
        Me._ScrollBarY.BackColor = System.Drawing.Color.Black
        Me._ScrollBarY.Dock = System.Windows.Forms.DockStyle.Left
        Me._ScrollBarY.LargeChange = 101
        Me._ScrollBarY.Location = New System.Drawing.Point(0, 0)
        Me._ScrollBarY.Name = "_ScrollBarY"
        Me._ScrollBarY.Size = New System.Drawing.Size(15, 286)
        Me._ScrollBarY.TabIndex = 22
        Me._ScrollBarY.Value = 91
        '
        '_PictureBox_Offset_LT
        '
        Me._PictureBox_Offset_LT.Dock = System.Windows.Forms.DockStyle.Top
        Me._PictureBox_Offset_LT.Location = New System.Drawing.Point(0, 22)
        Me._PictureBox_Offset_LT.Name = "_PictureBox_Offset_LT"
        Me._PictureBox_Offset_LT.Size = New System.Drawing.Size(80, 1)
        Me._PictureBox_Offset_LT.TabIndex = 27
        Me._PictureBox_Offset_LT.TabStop = False
        '
        '_PictureBox_left_top_cc
        '
        Me._PictureBox_left_top_cc.BackColor = System.Drawing.Color.Transparent
        Me._PictureBox_left_top_cc.Dock = System.Windows.Forms.DockStyle.Top
        Me._PictureBox_left_top_cc.Location = New System.Drawing.Point(0, 21)
        Me._PictureBox_left_top_cc.Name = "_PictureBox_left_top_cc"
        Me._PictureBox_left_top_cc.Size = New System.Drawing.Size(80, 1)
        Me._PictureBox_left_top_cc.TabIndex = 32
        Me._PictureBox_left_top_cc.TabStop = False
        '
        '_PictureBox_Offset_LB
        '
        Me._PictureBox_Offset_LB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._PictureBox_Offset_LB.Location = New System.Drawing.Point(0, 309)
        Me._PictureBox_Offset_LB.Name = "_PictureBox_Offset_LB"
        Me._PictureBox_Offset_LB.Size = New System.Drawing.Size(80, 1)
        Me._PictureBox_Offset_LB.TabIndex = 25
        Me._PictureBox_Offset_LB.TabStop = False
        '
        'OsiChannelSelector_Left
        '
        Me.OsiChannelSelector_Left.Dock = System.Windows.Forms.DockStyle.Top
        Me.OsiChannelSelector_Left.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OsiChannelSelector_Left.FormattingEnabled = True
        Me.OsiChannelSelector_Left.Location = New System.Drawing.Point(0, 0)
        Me.OsiChannelSelector_Left.Name = "OsiChannelSelector_Left"
        Me.OsiChannelSelector_Left.Size = New System.Drawing.Size(80, 21)
        Me.OsiChannelSelector_Left.TabIndex = 24
        '
        '_TotalClip_Left
        '
        Me._TotalClip_Left.BackColor = System.Drawing.Color.White
        Me._TotalClip_Left.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.17"
        Me._TotalClip_Left.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._TotalClip_Left.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._TotalClip_Left.Location = New System.Drawing.Point(0, 310)
        Me._TotalClip_Left.Name = "_TotalClip_Left"
        Me._TotalClip_Left.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._TotalClip_Left.RangeXgridAuto = True
        Me._TotalClip_Left.RangeYdisplayFormat = Nothing
        Me._TotalClip_Left.RangeYgridAuto = True
        Me._TotalClip_Left.Size = New System.Drawing.Size(80, 73)
        Me._TotalClip_Left.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._TotalClip_Left.TabIndex = 18
        Me._TotalClip_Left.TabPage = CType(Nothing, DALDATOR.Core.INTERFACEs.ITabpage)
        Me._TotalClip_Left.TabStop = False
        '
        '_PictureBox_Offset_LR
        '
        Me._PictureBox_Offset_LR.Dock = System.Windows.Forms.DockStyle.Right
        Me._PictureBox_Offset_LR.Location = New System.Drawing.Point(80, 0)
        Me._PictureBox_Offset_LR.Name = "_PictureBox_Offset_LR"
        Me._PictureBox_Offset_LR.Size = New System.Drawing.Size(1, 383)
        Me._PictureBox_Offset_LR.TabIndex = 28
        Me._PictureBox_Offset_LR.TabStop = False
        '
        '_PictureBox_Rght
        '
        Me._PictureBox_Rght.Controls.Add(Me._ScalingY_Rght)
        Me._PictureBox_Rght.Controls.Add(Me._PictureBox_right_top_cc)
        Me._PictureBox_Rght.Controls.Add(Me._PictureBox_Offset_RT)
        Me._PictureBox_Rght.Controls.Add(Me._PictureBox_Offset_RB)
        Me._PictureBox_Rght.Controls.Add(Me.OsiChannelSelector_Right)
        Me._PictureBox_Rght.Controls.Add(Me._TotalClip_Unique)
        Me._PictureBox_Rght.Controls.Add(Me._PictureBox_Offset_RL)
        Me._PictureBox_Rght.Dock = System.Windows.Forms.DockStyle.Right
        Me._PictureBox_Rght.Location = New System.Drawing.Point(558, 0)
        Me._PictureBox_Rght.Name = "_PictureBox_Rght"
        Me._PictureBox_Rght.Size = New System.Drawing.Size(82, 383)
        Me._PictureBox_Rght.TabIndex = 30
        Me._PictureBox_Rght.TabStop = False
        '
        '_ScalingY_Rght
        '
        Me._ScalingY_Rght.BottomRectVisible = True
        Me._ScalingY_Rght.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.17"
        Me._ScalingY_Rght.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ScalingY_Rght.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._ScalingY_Rght.Location = New System.Drawing.Point(1, 23)
        Me._ScalingY_Rght.Name = "_ScalingY_Rght"
        Me._ScalingY_Rght.RangeMouseAccessable = True
        Me._ScalingY_Rght.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._ScalingY_Rght.RangeXgridAuto = True
        Me._ScalingY_Rght.RangeYdisplayFormat = Nothing
        Me._ScalingY_Rght.RangeYgridAuto = True
        Me._ScalingY_Rght.RangeZoomMouseAccessable = True
        Me._ScalingY_Rght.Size = New System.Drawing.Size(81, 286)
        Me._ScalingY_Rght.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._ScalingY_Rght.TabIndex = 25
        Me._ScalingY_Rght.TabPage = CType(Nothing, DALDATOR.Core.INTERFACEs.ITabpage)
        Me._ScalingY_Rght.TabStop = False
        Me._ScalingY_Rght.TopRectVisible = True
        '
        '_PictureBox_right_top_cc
        '
        Me._PictureBox_right_top_cc.BackColor = System.Drawing.Color.Transparent
        Me._PictureBox_right_top_cc.Dock = System.Windows.Forms.DockStyle.Top
        Me._PictureBox_right_top_cc.Location = New System.Drawing.Point(1, 22)
        Me._PictureBox_right_top_cc.Name = "_PictureBox_right_top_cc"
        Me._PictureBox_right_top_cc.Size = New System.Drawing.Size(81, 1)
        Me._PictureBox_right_top_cc.TabIndex = 32
        Me._PictureBox_right_top_cc.TabStop = False
        '
        '_PictureBox_Offset_RT
        '
        Me._PictureBox_Offset_RT.Dock = System.Windows.Forms.DockStyle.Top
        Me._PictureBox_Offset_RT.Location = New System.Drawing.Point(1, 21)
        Me._PictureBox_Offset_RT.Name = "_PictureBox_Offset_RT"
        Me._PictureBox_Offset_RT.Size = New System.Drawing.Size(81, 1)
        Me._PictureBox_Offset_RT.TabIndex = 29
        Me._PictureBox_Offset_RT.TabStop = False
        '
        '_PictureBox_Offset_RB
        '
        Me._PictureBox_Offset_RB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._PictureBox_Offset_RB.Location = New System.Drawing.Point(1, 309)
        Me._PictureBox_Offset_RB.Name = "_PictureBox_Offset_RB"
        Me._PictureBox_Offset_RB.Size = New System.Drawing.Size(81, 1)
        Me._PictureBox_Offset_RB.TabIndex = 30
        Me._PictureBox_Offset_RB.TabStop = False
        '
        'OsiChannelSelector_Right
        '
        Me.OsiChannelSelector_Right.Dock = System.Windows.Forms.DockStyle.Top
        Me.OsiChannelSelector_Right.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OsiChannelSelector_Right.FormattingEnabled = True
        Me.OsiChannelSelector_Right.Location = New System.Drawing.Point(1, 0)
        Me.OsiChannelSelector_Right.Name = "OsiChannelSelector_Right"
        Me.OsiChannelSelector_Right.Size = New System.Drawing.Size(81, 21)
        Me.OsiChannelSelector_Right.TabIndex = 27
        '
        '_TotalClip_Unique
        '
        Me._TotalClip_Unique.BackColor = System.Drawing.Color.White
        Me._TotalClip_Unique.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.17"
        Me._TotalClip_Unique.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._TotalClip_Unique.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._TotalClip_Unique.Location = New System.Drawing.Point(1, 310)
        Me._TotalClip_Unique.Name = "_TotalClip_Unique"
        Me._TotalClip_Unique.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._TotalClip_Unique.RangeXgridAuto = True
        Me._TotalClip_Unique.RangeYdisplayFormat = Nothing
        Me._TotalClip_Unique.RangeYgridAuto = True
        Me._TotalClip_Unique.Size = New System.Drawing.Size(81, 73)
        Me._TotalClip_Unique.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._TotalClip_Unique.TabIndex = 28
        Me._TotalClip_Unique.TabPage = CType(Nothing, DALDATOR.Core.INTERFACEs.ITabpage)
        Me._TotalClip_Unique.TabStop = False
        '
        '_PictureBox_Offset_RL
        '
        Me._PictureBox_Offset_RL.Dock = System.Windows.Forms.DockStyle.Left
        Me._PictureBox_Offset_RL.Location = New System.Drawing.Point(0, 0)
        Me._PictureBox_Offset_RL.Name = "_PictureBox_Offset_RL"
        Me._PictureBox_Offset_RL.Size = New System.Drawing.Size(1, 383)
        Me._PictureBox_Offset_RL.TabIndex = 31
        Me._PictureBox_Offset_RL.TabStop = False
        '
        '_PictureBox_Mdle
        '
        Me._PictureBox_Mdle.Controls.Add(Me._TabPagesControl)
        Me._PictureBox_Mdle.Controls.Add(Me._PictureBox_Offset_BB)
        Me._PictureBox_Mdle.Controls.Add(Me._ScalingX)
        Me._PictureBox_Mdle.Dock = System.Windows.Forms.DockStyle.Fill
        Me._PictureBox_Mdle.Location = New System.Drawing.Point(81, 0)
        Me._PictureBox_Mdle.Name = "_PictureBox_Mdle"
        Me._PictureBox_Mdle.Size = New System.Drawing.Size(477, 383)
        Me._PictureBox_Mdle.TabIndex = 31
        Me._PictureBox_Mdle.TabStop = False
        '
        '_PictureBox_Offset_BB
        '
        Me._PictureBox_Offset_BB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._PictureBox_Offset_BB.Location = New System.Drawing.Point(0, 309)
        Me._PictureBox_Offset_BB.Name = "_PictureBox_Offset_BB"
        Me._PictureBox_Offset_BB.Size = New System.Drawing.Size(477, 1)
        Me._PictureBox_Offset_BB.TabIndex = 32
        Me._PictureBox_Offset_BB.TabStop = False
        '
        '_ScalingX
        '
        Me._ScalingX.BottomRectVisible = True
        Me._ScalingX.Controls.Add(Me._ScrollBarX)
        Me._ScalingX.Controls.Add(Me._Panel_RangeXshiftShadow)
        Me._ScalingX.CopyClipDocumentName = "DALDATOR.CarSystemControl3.5.0.17"
        Me._ScalingX.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._ScalingX.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._ScalingX.Location = New System.Drawing.Point(0, 310)
        Me._ScalingX.Name = "_ScalingX"
        Me._ScalingX.RangeMouseAccessable = True
        Me._ScalingX.RangeXdisplayFormat = "{time}/{date}/{sw}"
        Me._ScalingX.RangeXgridAuto = True
        Me._ScalingX.RangeYdisplayFormat = Nothing
        Me._ScalingX.RangeYgridAuto = True
        Me._ScalingX.RangeZoomMouseAccessable = True
        Me._ScalingX.Size = New System.Drawing.Size(477, 73)
        Me._ScalingX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._ScalingX.TabIndex = 15
        Me._ScalingX.TabPage = CType(Nothing, DALDATOR.Core.INTERFACEs.ITabpage)
        Me._ScalingX.TabStop = False
        Me._ScalingX.TopRectVisible = True
        '
        '_ScrollBarX
        '
        Me._ScrollBarX.BackColor = System.Drawing.Color.Black
        Me._ScrollBarX.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._ScrollBarX.LargeChange = 101
        Me._ScrollBarX.Location = New System.Drawing.Point(0, 43)
        Me._ScrollBarX.Name = "_ScrollBarX"
        Me._ScrollBarX.Padding = New System.Windows.Forms.Padding(3)
        Me._ScrollBarX.Size = New System.Drawing.Size(477, 15)
        Me._ScrollBarX.TabIndex = 21
        '
        '_Panel_RangeXshiftShadow
        '
        Me._Panel_RangeXshiftShadow.Controls.Add(Me._ScrollBarHistory)
        Me._Panel_RangeXshiftShadow.Controls.Add(Me._Button_RangeXshiftShadow_start)
        Me._Panel_RangeXshiftShadow.Controls.Add(Me._Button_RangeXshiftShadow_now)
        Me._Panel_RangeXshiftShadow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._Panel_RangeXshiftShadow.Location = New System.Drawing.Point(0, 58)
        Me._Panel_RangeXshiftShadow.Name = "_Panel_RangeXshiftShadow"
        Me._Panel_RangeXshiftShadow.Size = New System.Drawing.Size(477, 15)
        Me._Panel_RangeXshiftShadow.TabIndex = 32
        '
        '_ScrollBarHistory
        '
        Me._ScrollBarHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ScrollBarHistory.LargeChange = 1
        Me._ScrollBarHistory.Location = New System.Drawing.Point(50, 0)
        Me._ScrollBarHistory.Maximum = 0
        Me._ScrollBarHistory.Name = "_ScrollBarHistory"
        Me._ScrollBarHistory.Size = New System.Drawing.Size(377, 15)
        Me._ScrollBarHistory.TabIndex = 2
        '
        '_Button_RangeXshiftShadow_start
        '
        Me._Button_RangeXshiftShadow_start.Cursor = System.Windows.Forms.Cursors.Hand
        Me._Button_RangeXshiftShadow_start.Dock = System.Windows.Forms.DockStyle.Left
        Me._Button_RangeXshiftShadow_start.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Button_RangeXshiftShadow_start.Location = New System.Drawing.Point(0, 0)
        Me._Button_RangeXshiftShadow_start.Name = "_Button_RangeXshiftShadow_start"
        Me._Button_RangeXshiftShadow_start.Size = New System.Drawing.Size(50, 15)
        Me._Button_RangeXshiftShadow_start.TabIndex = 4
        Me._Button_RangeXshiftShadow_start.Text = "Start"
        Me._Button_RangeXshiftShadow_start.UseVisualStyleBackColor = True
        '
        '_Button_RangeXshiftShadow_now
        '
        Me._Button_RangeXshiftShadow_now.Cursor = System.Windows.Forms.Cursors.Hand
        Me._Button_RangeXshiftShadow_now.Dock = System.Windows.Forms.DockStyle.Right
        Me._Button_RangeXshiftShadow_now.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Button_RangeXshiftShadow_now.Location = New System.Drawing.Point(427, 0)
        Me._Button_RangeXshiftShadow_now.Name = "_Button_RangeXshiftShadow_now"
        Me._Button_RangeXshiftShadow_now.Size = New System.Drawing.Size(50, 15)
        Me._Button_RangeXshiftShadow_now.TabIndex = 1
        Me._Button_RangeXshiftShadow_now.Text = "Now"
        Me._Button_RangeXshiftShadow_now.UseVisualStyleBackColor = True
        '
        'DaldatorPointStreamTrendViewerExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._PictureBox_Mdle)
        Me.Controls.Add(Me._PictureBox_Rght)
        Me.Controls.Add(Me._PictureBox_Left)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Name = "DaldatorPointStreamTrendViewerExplorer"
        Me.Size = New System.Drawing.Size(640, 383)
        CType(Me._PictureBox_Left, System.ComponentModel.ISupportInitialize).EndInit()
        Me._PictureBox_Left.ResumeLayout(False)
        CType(Me._ScalingY_Left, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ScalingY_Left.ResumeLayout(False)
        Me._ScalingY_Left.PerformLayout()
        CType(Me._PictureBox_Offset_LT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_left_top_cc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Offset_LB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TotalClip_Left, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Offset_LR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Rght, System.ComponentModel.ISupportInitialize).EndInit()
        Me._PictureBox_Rght.ResumeLayout(False)
        CType(Me._ScalingY_Rght, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_right_top_cc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Offset_RT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Offset_RB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TotalClip_Unique, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Offset_RL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PictureBox_Mdle, System.ComponentModel.ISupportInitialize).EndInit()
        Me._PictureBox_Mdle.ResumeLayout(False)
        CType(Me._PictureBox_Offset_BB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._ScalingX, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ScalingX.ResumeLayout(False)
        Me._ScalingX.PerformLayout()
        Me._Panel_RangeXshiftShadow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
