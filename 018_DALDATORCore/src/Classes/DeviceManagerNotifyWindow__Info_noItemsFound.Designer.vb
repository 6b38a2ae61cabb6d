Namespace Classes
Partial Class DeviceManagerNotifyWindow__Info_noItemsFound
    Inherits DeviceManagerNotifyWindow__base

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        Me._splittedWindow = Nothing
        Me._items = Nothing
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me._label = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me._label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._label.Location = New System.Drawing.Point(0, 0)
        Me._label.Name = "Label1"
        Me._label.Size = New System.Drawing.Size(316, 254)
        Me._label.TabIndex = 0
        Me._label.Text = "Label1"
        Me._label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InfoWindow
        '
        Me.Controls.Add(Me._label)
        Me.Name = "InfoWindow"
        Me.Size = New System.Drawing.Size(316, 254)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _label As System.Windows.Forms.Label

End Class
End Namespace
