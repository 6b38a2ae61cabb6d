Imports DALDATOR.API.Parameter

Namespace DALDATOR.Devices.Forms

    Partial Class DeviceParameterDisplay

        Private Sub InitializeComponent()
            Me.lbl_presentedparameter_nam = New DeviceParameterLabel
            Me.lbl_presentedparameter_val = New DeviceParameterLabel
            Me.lbl_presentedparameter_max = New DeviceParameterLabel
            Me.lbl_presentedparameter_min = New DeviceParameterLabel
            Me.lbl_sourceobject_name = New DeviceNameLabel
            Me.Button1 = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lbl_presentedparameter_nam
            '
            Me.lbl_presentedparameter_nam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl_presentedparameter_nam.AutoEllipsis = True
            Me.lbl_presentedparameter_nam.BackColor = Drawing.Color.White
            Me.lbl_presentedparameter_nam.Font = New Drawing.Font("Arial Black", 9.0!, Drawing.FontStyle.Bold)
            Me.lbl_presentedparameter_nam.Location = New Drawing.Point(2, 26)
            Me.lbl_presentedparameter_nam.Name = "lbl_presentedparameter_nam"
            Me.lbl_presentedparameter_nam.PresentedObject = Nothing
            Me.lbl_presentedparameter_nam.PresentedParameter = Nothing
            Me.lbl_presentedparameter_nam.PresentedParameterProperty = Parameter.ParameterProperty.Value
            Me.lbl_presentedparameter_nam.Size = New Drawing.Size(210, 22)
            Me.lbl_presentedparameter_nam.TabIndex = 0
            Me.lbl_presentedparameter_nam.Text = "DeviceParameterLabel1"
            Me.lbl_presentedparameter_nam.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lbl_presentedparameter_nam.AutoSize = False

            '
            'lbl_presentedparameter_val
            '
            Me.lbl_presentedparameter_val.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl_presentedparameter_val.AutoEllipsis = True
            Me.lbl_presentedparameter_val.BackColor = Drawing.Color.White
            Me.lbl_presentedparameter_val.Font = New Drawing.Font("Arial Narrow", 24.0!, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbl_presentedparameter_val.Location = New Drawing.Point(2, 50)
            Me.lbl_presentedparameter_val.Name = "lbl_presentedparameter_val"
            Me.lbl_presentedparameter_val.PresentedObject = Nothing
            Me.lbl_presentedparameter_val.PresentedParameter = Nothing
            Me.lbl_presentedparameter_val.PresentedParameterProperty = Parameter.ParameterProperty.Value
            Me.lbl_presentedparameter_val.Size = New Drawing.Size(371, 40)
            Me.lbl_presentedparameter_val.TabIndex = 0
            Me.lbl_presentedparameter_val.Text = "DeviceParameterLabel1"
            Me.lbl_presentedparameter_val.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.lbl_presentedparameter_val.AutoSize = False
            '
            'lbl_presentedparameter_max
            '
            Me.lbl_presentedparameter_max.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl_presentedparameter_max.AutoEllipsis = True
            Me.lbl_presentedparameter_max.BackColor = Drawing.Color.White
            Me.lbl_presentedparameter_max.Font = New Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbl_presentedparameter_max.Location = New Drawing.Point(214, 2)
            Me.lbl_presentedparameter_max.Name = "lbl_presentedparameter_max"
            Me.lbl_presentedparameter_max.PresentedObject = Nothing
            Me.lbl_presentedparameter_max.PresentedParameter = Nothing
            Me.lbl_presentedparameter_max.PresentedParameterProperty = Parameter.ParameterProperty.Value
            Me.lbl_presentedparameter_max.Size = New Drawing.Size(159, 22)
            Me.lbl_presentedparameter_max.TabIndex = 1
            Me.lbl_presentedparameter_max.Text = "DeviceParameterLabel3"
            Me.lbl_presentedparameter_max.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lbl_presentedparameter_max.AutoSize = False
            '
            'lbl_presentedparameter_min
            '
            Me.lbl_presentedparameter_min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl_presentedparameter_min.AutoEllipsis = True
            Me.lbl_presentedparameter_min.BackColor = Drawing.Color.White
            Me.lbl_presentedparameter_min.Font = New Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lbl_presentedparameter_min.Location = New Drawing.Point(214, 26)
            Me.lbl_presentedparameter_min.Name = "lbl_presentedparameter_min"
            Me.lbl_presentedparameter_min.PresentedObject = Nothing
            Me.lbl_presentedparameter_min.PresentedParameter = Nothing
            Me.lbl_presentedparameter_min.PresentedParameterProperty = Parameter.ParameterProperty.Value
            Me.lbl_presentedparameter_min.Size = New Drawing.Size(159, 22)
            Me.lbl_presentedparameter_min.TabIndex = 2
            Me.lbl_presentedparameter_min.Text = "DeviceParameterLabel4"
            Me.lbl_presentedparameter_min.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lbl_presentedparameter_min.AutoSize = False
            '
            'lbl_sourceobject_name
            '
            Me.lbl_sourceobject_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lbl_sourceobject_name.AutoEllipsis = True
            Me.lbl_sourceobject_name.BackColor = Drawing.Color.White
            Me.lbl_sourceobject_name.Font = New Drawing.Font("Arial Black", 9.0!, Drawing.FontStyle.Bold)
            Me.lbl_sourceobject_name.Location = New Drawing.Point(2, 2)
            Me.lbl_sourceobject_name.Name = "lbl_sourceobject_name"
            Me.lbl_sourceobject_name.PresentedObject = Nothing
            Me.lbl_sourceobject_name.Size = New Drawing.Size(210, 22)
            Me.lbl_sourceobject_name.TabIndex = 3
            Me.lbl_sourceobject_name.Text = "DeviceParameterLabel1"
            Me.lbl_sourceobject_name.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.lbl_sourceobject_name.AutoSize = False
            '
            'Button1
            '
            Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
            Me.Button1.Location = New Drawing.Point(356, 3)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New Drawing.Size(16, 16)
            Me.Button1.TabIndex = 4
            Me.Button1.UseVisualStyleBackColor = True
            '
            'DeviceParameterDisplay
            '
            Me.BackColor = Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.lbl_sourceobject_name)
            Me.Controls.Add(Me.lbl_presentedparameter_min)
            Me.Controls.Add(Me.lbl_presentedparameter_max)
            Me.Controls.Add(Me.lbl_presentedparameter_val)
            Me.Controls.Add(Me.lbl_presentedparameter_nam)
            Me.Name = ""
            Me.Size = New Drawing.Size(375, 93)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents lbl_presentedparameter_val As DeviceParameterLabel
        Friend WithEvents lbl_presentedparameter_max As DeviceParameterLabel
        Friend WithEvents lbl_presentedparameter_min As DeviceParameterLabel
        Friend WithEvents lbl_presentedparameter_nam As DeviceParameterLabel
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents lbl_sourceobject_name As DeviceNameLabel

    End Class

End Namespace
