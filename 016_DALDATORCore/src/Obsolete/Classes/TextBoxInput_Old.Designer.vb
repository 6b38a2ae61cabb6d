Namespace Obsolete.Classes
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class TextBoxInput_Old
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
            Me.TextBoxNum1 = New DALDATOR.Core.Classes.TextBoxNum()
            Me.ButtonOk = New System.Windows.Forms.Button()
            Me.ButtonFocus = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'TextBoxNum1
            '
            Me.TextBoxNum1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TextBoxNum1.BackColor = System.Drawing.Color.White
            Me.TextBoxNum1.Location = New System.Drawing.Point(-1, 0)
            Me.TextBoxNum1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.TextBoxNum1.MaxLength = 6
            Me.TextBoxNum1.Name = "TextBoxNum1"
            Me.TextBoxNum1.SetShowToolTip(True)
            Me.TextBoxNum1.Size = New System.Drawing.Size(86, 21)
            Me.TextBoxNum1.TabIndex = 3
            '
            'ButtonOk
            '
            Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonOk.Cursor = System.Windows.Forms.Cursors.Hand
            Me.ButtonOk.Location = New System.Drawing.Point(86, -1)
            Me.ButtonOk.Margin = New System.Windows.Forms.Padding(0)
            Me.ButtonOk.Name = "ButtonOk"
            Me.ButtonOk.Size = New System.Drawing.Size(32, 23)
            Me.ButtonOk.TabIndex = 2
            Me.ButtonOk.Text = "Ok"
            Me.ButtonOk.UseVisualStyleBackColor = True
            '
            'ButtonFocus
            '
            Me.ButtonFocus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonFocus.Cursor = System.Windows.Forms.Cursors.Hand
            Me.ButtonFocus.Location = New System.Drawing.Point(29, -7)
            Me.ButtonFocus.Margin = New System.Windows.Forms.Padding(0)
            Me.ButtonFocus.Name = "ButtonFocus"
            Me.ButtonFocus.Size = New System.Drawing.Size(64, 23)
            Me.ButtonFocus.TabIndex = 4
            Me.ButtonFocus.Text = "Fucos"
            Me.ButtonFocus.UseVisualStyleBackColor = True
            '
            'TextBoxInput_Old
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.ButtonFocus)
            Me.Controls.Add(Me.TextBoxNum1)
            Me.Controls.Add(Me.ButtonOk)
            Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MinimumSize = New System.Drawing.Size(63, 21)
            Me.Name = "TextBoxInput_Old"
            Me.Size = New System.Drawing.Size(117, 21)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Public WithEvents ButtonOk As System.Windows.Forms.Button
        Public WithEvents TextBoxNum1 As DALDATOR.Core.Classes.TextBoxNum
        Public WithEvents ButtonFocus As System.Windows.Forms.Button
    End Class
End Namespace
