Namespace Classes
Partial Class ParamDialog
    Inherits System.Windows.Forms.Form

    'Form überschreibt Dispose, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If _paramPanel IsNot Nothing Then
            _paramPanel.ToControl.Parent = Nothing
            _paramPanel = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Button_close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button_close
        '
        Me.Button_close.Location = New System.Drawing.Point(25, 12)
        Me.Button_close.Name = "Button_close"
        Me.Button_close.Size = New System.Drawing.Size(117, 23)
        Me.Button_close.TabIndex = 0
        Me.Button_close.Text = "Close"
        Me.Button_close.UseVisualStyleBackColor = True
        '
        'ParamDialog
        '
        Me.ClientSize = New System.Drawing.Size(612, 504)
        Me.Controls.Add(Me.Button_close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "ParamDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Button_close As System.Windows.Forms.Button
    Friend WithEvents _paramPanel As INTERFACEs.IParamPanel
End Class
End Namespace
