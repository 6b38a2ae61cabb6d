Namespace Classes
    Partial Class DaldatorParamMaskInputTextBoxRange
        Inherits System.Windows.Forms.UserControl

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.InputTextBox_min = New DALDATOR.Core.Classes.InputTextBox()
            Me.InputTextBox_max = New DALDATOR.Core.Classes.InputTextBox()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(66, 3)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(13, 15)
            Me.Label1.TabIndex = 2
            Me.Label1.Text = ".."
            '
            'InputTextBox_min
            '
            Me.InputTextBox_min.AcceptOnEnter = False
            Me.InputTextBox_min.AcceptOnLostFocus = False
            Me.InputTextBox_min.CancelOnEscape = False
            Me.InputTextBox_min.CancelOnLostFocus = False
            Me.InputTextBox_min.Digits = 1
            Me.InputTextBox_min.InputMode = DALDATOR.Core.Enums.TextBoxInputMode.Float
            Me.InputTextBox_min.Location = New System.Drawing.Point(0, 0)
            Me.InputTextBox_min.MinusAllowed = True
            Me.InputTextBox_min.Name = "InputTextBox_min"
            Me.InputTextBox_min.ShowToolTip = True
            Me.InputTextBox_min.Size = New System.Drawing.Size(66, 21)
            Me.InputTextBox_min.TabIndex = 3
            Me.InputTextBox_min.TempValue = 0.0!
            Me.InputTextBox_min.Text = "0,0"
            Me.InputTextBox_min.ToolTipText = Nothing
            Me.InputTextBox_min.Value = 0.0!
            '
            'InputTextBox_max
            '
            Me.InputTextBox_max.AcceptOnEnter = False
            Me.InputTextBox_max.AcceptOnLostFocus = False
            Me.InputTextBox_max.CancelOnEscape = False
            Me.InputTextBox_max.CancelOnLostFocus = False
            Me.InputTextBox_max.Digits = 1
            Me.InputTextBox_max.InputMode = DALDATOR.Core.Enums.TextBoxInputMode.Float
            Me.InputTextBox_max.Location = New System.Drawing.Point(78, 0)
            Me.InputTextBox_max.MinusAllowed = True
            Me.InputTextBox_max.Name = "InputTextBox_max"
            Me.InputTextBox_max.ShowToolTip = True
            Me.InputTextBox_max.Size = New System.Drawing.Size(66, 21)
            Me.InputTextBox_max.TabIndex = 3
            Me.InputTextBox_max.TempValue = 0.0!
            Me.InputTextBox_max.Text = "0,0"
            Me.InputTextBox_max.ToolTipText = Nothing
            Me.InputTextBox_max.Value = 0.0!
            '
            'DaldatorParamMaskRangeF
            '
            Me.Controls.Add(Me.InputTextBox_max)
            Me.Controls.Add(Me.InputTextBox_min)
            Me.Controls.Add(Me.Label1)
            Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "DaldatorParamMaskRangeF"
            Me.Size = New System.Drawing.Size(144, 21)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents InputTextBox_min As InputTextBox
        Friend WithEvents InputTextBox_max As InputTextBox

    End Class
End Namespace
