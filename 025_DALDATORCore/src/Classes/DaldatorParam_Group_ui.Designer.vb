Namespace Classes
  Partial Class DaldatorParam_Group_ui
    Inherits System.Windows.Forms.UserControl

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private Sub InitializeComponent()
      Me.GroupBox1 = New System.Windows.Forms.GroupBox
      Me.SuspendLayout()
      '
      'GroupBox1
      '
      Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.Size = New System.Drawing.Size(357, 78)
      Me.GroupBox1.TabIndex = 0
      Me.GroupBox1.TabStop = False
      Me.GroupBox1.Text = "GroupBox1"
      '
      'DaldatorParam_Group_ui
      '
      Me.Controls.Add(Me.GroupBox1)
      Me.Name = "DaldatorParam_Group_ui"
      Me.Size = New System.Drawing.Size(363, 84)
      Me.ResumeLayout(False)

    End Sub
  End Class
End Namespace
