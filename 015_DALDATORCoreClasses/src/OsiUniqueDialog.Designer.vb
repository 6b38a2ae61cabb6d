<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OsiUniqueDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents Button_Left As System.Windows.Forms.Button
    Friend WithEvents Button_Right As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button_Left = New System.Windows.Forms.Button
        Me.Button_Right = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button_Left
        '
        Me.Button_Left.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Left.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Left.Location = New System.Drawing.Point(68, 70)
        Me.Button_Left.Name = "Button_Left"
        Me.Button_Left.Size = New System.Drawing.Size(91, 31)
        Me.Button_Left.TabIndex = 4
        '
        'Button_Right
        '
        Me.Button_Right.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Right.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Right.Location = New System.Drawing.Point(161, 70)
        Me.Button_Right.Name = "Button_Right"
        Me.Button_Right.Size = New System.Drawing.Size(91, 31)
        Me.Button_Right.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 36)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Bitte selektieren Sie eine Skalierung ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button_Cancel
        '
        Me.Button_Cancel.BackColor = System.Drawing.Color.Transparent
        Me.Button_Cancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Cancel.FlatAppearance.BorderSize = 0
        Me.Button_Cancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Cancel.Location = New System.Drawing.Point(297, 2)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(23, 23)
        Me.Button_Cancel.TabIndex = 7
        Me.Button_Cancel.Text = "x"
        Me.Button_Cancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Cancel.UseVisualStyleBackColor = False
        '
        'OsiUniqueDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Button_Right
        Me.ClientSize = New System.Drawing.Size(322, 109)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Right)
        Me.Controls.Add(Me.Button_Left)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(338, 125)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(338, 125)
        Me.Name = "OsiUniqueDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
End Class
