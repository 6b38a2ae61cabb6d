Partial Class User3ColorPalette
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
        Me.RadioButton_Schema2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Schema1 = New System.Windows.Forms.RadioButton()
        Me.Button_RangeMin = New System.Windows.Forms.Button()
        Me.Button_RangeMax = New System.Windows.Forms.Button()
        Me.DaldatorTrackBarDoubleControl1 = New DALDATORTrackBarDoubleControl()
        Me.DaldatorScalingControl1 = New DALDATOR.Core.Obsolete.Classes._DaldatorCarSystemControl()
        Me.NumericUpDown_SwitchContactTop = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_SwitchContactBottom = New System.Windows.Forms.NumericUpDown()
        CType(Me.NumericUpDown_SwitchContactTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_SwitchContactBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButton_Schema2
        '
        Me.RadioButton_Schema2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton_Schema2.BackColor = System.Drawing.Color.Violet
        Me.RadioButton_Schema2.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.RadioButton_Schema2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton_Schema2.Location = New System.Drawing.Point(49, 351)
        Me.RadioButton_Schema2.Name = "RadioButton_Schema2"
        Me.RadioButton_Schema2.Size = New System.Drawing.Size(35, 52)
        Me.RadioButton_Schema2.TabIndex = 18
        Me.RadioButton_Schema2.UseVisualStyleBackColor = False
        '
        'RadioButton_Schema1
        '
        Me.RadioButton_Schema1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton_Schema1.BackColor = System.Drawing.Color.Violet
        Me.RadioButton_Schema1.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.RadioButton_Schema1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton_Schema1.Location = New System.Drawing.Point(2, 351)
        Me.RadioButton_Schema1.Name = "RadioButton_Schema1"
        Me.RadioButton_Schema1.Size = New System.Drawing.Size(35, 52)
        Me.RadioButton_Schema1.TabIndex = 19
        Me.RadioButton_Schema1.UseVisualStyleBackColor = False
        '
        'Button_RangeMin
        '
        Me.Button_RangeMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_RangeMin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_RangeMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_RangeMin.Location = New System.Drawing.Point(1, 330)
        Me.Button_RangeMin.Name = "Button_RangeMin"
        Me.Button_RangeMin.Size = New System.Drawing.Size(84, 20)
        Me.Button_RangeMin.TabIndex = 13
        Me.Button_RangeMin.Text = "9999°C"
        Me.Button_RangeMin.UseVisualStyleBackColor = True
        '
        'Button_RangeMax
        '
        Me.Button_RangeMax.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_RangeMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_RangeMax.Location = New System.Drawing.Point(1, 1)
        Me.Button_RangeMax.Name = "Button_RangeMax"
        Me.Button_RangeMax.Size = New System.Drawing.Size(84, 20)
        Me.Button_RangeMax.TabIndex = 15
        Me.Button_RangeMax.Text = "9999°C"
        Me.Button_RangeMax.UseVisualStyleBackColor = True
        '
        'DaldatorTrackBarDoubleControl1
        '
        Me.DaldatorTrackBarDoubleControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DaldatorTrackBarDoubleControl1.DrawnStyle = DALDATOR.Framework.Core.Enums.TrackBarDrawnStyle.Trackbutton
        Me.DaldatorTrackBarDoubleControl1.Location = New System.Drawing.Point(60, 43)
        Me.DaldatorTrackBarDoubleControl1.Maximum = 10
        Me.DaldatorTrackBarDoubleControl1.MinDiff = 1
        Me.DaldatorTrackBarDoubleControl1.Minimum = 0
        Me.DaldatorTrackBarDoubleControl1.Name = "DaldatorTrackBarDoubleControl1"
        Me.DaldatorTrackBarDoubleControl1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.DaldatorTrackBarDoubleControl1.Size = New System.Drawing.Size(25, 266)
        Me.DaldatorTrackBarDoubleControl1.SmallChange = 1
        Me.DaldatorTrackBarDoubleControl1.TabIndex = 22
        Me.DaldatorTrackBarDoubleControl1.Text = "DaldatorTrackBarDoubleControl1"
        Me.DaldatorTrackBarDoubleControl1.ValueHigh = 10
        Me.DaldatorTrackBarDoubleControl1.ValueLow = 0
        '
        'DaldatorScalingControl1
        '
        Me.DaldatorScalingControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.DaldatorScalingControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DaldatorScalingControl1.Location = New System.Drawing.Point(2, 48)
        Me.DaldatorScalingControl1.Name = "DaldatorScalingControl1"
        Me.DaldatorScalingControl1.Size = New System.Drawing.Size(60, 255)
        Me.DaldatorScalingControl1.TabIndex = 23
        '
        'NumericUpDown_SwitchContactTop
        '
        Me.NumericUpDown_SwitchContactTop.Location = New System.Drawing.Point(2, 22)
        Me.NumericUpDown_SwitchContactTop.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SwitchContactTop.Name = "NumericUpDown_SwitchContactTop"
        Me.NumericUpDown_SwitchContactTop.Size = New System.Drawing.Size(82, 20)
        Me.NumericUpDown_SwitchContactTop.TabIndex = 24
        Me.NumericUpDown_SwitchContactTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_SwitchContactTop.Value = New Decimal(New Integer() {9999, 0, 0, 0})
        '
        'NumericUpDown_SwitchContactBottom
        '
        Me.NumericUpDown_SwitchContactBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_SwitchContactBottom.Location = New System.Drawing.Point(2, 309)
        Me.NumericUpDown_SwitchContactBottom.Name = "NumericUpDown_SwitchContactBottom"
        Me.NumericUpDown_SwitchContactBottom.Size = New System.Drawing.Size(82, 20)
        Me.NumericUpDown_SwitchContactBottom.TabIndex = 24
        Me.NumericUpDown_SwitchContactBottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'User3ColorPalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RadioButton_Schema2)
        Me.Controls.Add(Me.RadioButton_Schema1)
        Me.Controls.Add(Me.NumericUpDown_SwitchContactBottom)
        Me.Controls.Add(Me.NumericUpDown_SwitchContactTop)
        Me.Controls.Add(Me.DaldatorScalingControl1)
        Me.Controls.Add(Me.DaldatorTrackBarDoubleControl1)
        Me.Controls.Add(Me.Button_RangeMin)
        Me.Controls.Add(Me.Button_RangeMax)
        Me.Name = "User3ColorPalette"
        Me.Size = New System.Drawing.Size(88, 407)
        CType(Me.NumericUpDown_SwitchContactTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_SwitchContactBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioButton_Schema2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Schema1 As System.Windows.Forms.RadioButton
	Friend WithEvents Button_RangeMin As System.Windows.Forms.Button
    Friend WithEvents Button_RangeMax As System.Windows.Forms.Button
    Friend WithEvents DaldatorTrackBarDoubleControl1 As DALDATORTrackBarDoubleControl
    Friend WithEvents DaldatorScalingControl1 As DALDATOR.Core.Obsolete.Classes._DaldatorCarSystemControl
    Friend WithEvents NumericUpDown_SwitchContactTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_SwitchContactBottom As System.Windows.Forms.NumericUpDown

End Class
