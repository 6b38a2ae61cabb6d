Namespace Classes
Partial Class DaldatorParamMaskTextBox

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ParamMaskInputTextBoxValue
        '
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ParamMaskInputTextBoxValue"
        Me.Size = New System.Drawing.Size(57, 21)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
