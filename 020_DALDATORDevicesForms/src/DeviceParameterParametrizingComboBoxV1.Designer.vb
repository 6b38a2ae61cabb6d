Namespace DALDATOR.Devices.Forms
Partial Class DeviceParameterParametrizingComboBoxV1
    Inherits DALDATOR.Devices.Forms.DeviceParameterHost


    'UserControl szpiegz miejsce na dodatkowy kod do usuwania komponentu.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents DeviceParameterComboBox1 As DALDATOR.Devices.Forms.DeviceParameterComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelParameterName As System.Windows.Forms.Label

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Do jej modyfikowania uzywaj Projektanta formularzy systemu Windows.  
    'Nie uzywaj Edytora kodu.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LabelParameterName = New System.Windows.Forms.Label
        Me.DeviceParameterComboBox1 = New DALDATOR.Devices.Forms.DeviceParameterComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'LabelParameterName
        '
        Me.LabelParameterName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabelParameterName.AutoEllipsis = True
        Me.LabelParameterName.BackColor = System.Drawing.Color.Transparent
        Me.LabelParameterName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelParameterName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabelParameterName.Location = New System.Drawing.Point(3, 0)
        Me.LabelParameterName.Name = "LabelParameterName"
        Me.LabelParameterName.Size = New System.Drawing.Size(504, 37)
        Me.LabelParameterName.TabIndex = 0
        Me.LabelParameterName.Text = "Label1"
        Me.LabelParameterName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DeviceParameterComboBox1
        '
        Me.DeviceParameterComboBox1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceParameterComboBox1.FormattingEnabled = True
        Me.DeviceParameterComboBox1.Location = New System.Drawing.Point(513, 9)
        Me.DeviceParameterComboBox1.Name = "DeviceParameterComboBox1"
        Me.DeviceParameterComboBox1.PresentedObject = Nothing
        Me.DeviceParameterComboBox1.PresentedParameter = Nothing
        Me.DeviceParameterComboBox1.PresentedParameterProperty = DALDATOR.API.Parameter.Parameter.ParameterProperty.CurrentDisplayed
        Me.DeviceParameterComboBox1.Size = New System.Drawing.Size(140, 21)
        Me.DeviceParameterComboBox1.TabIndex = 1
        '
        'DeviceParameterParametrizingComboBox1
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.DeviceParameterComboBox1)
        Me.Controls.Add(Me.LabelParameterName)
        Me.Name = "DeviceParameterParametrizingComboBoxV1"
        Me.Size = New System.Drawing.Size(656, 41)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
