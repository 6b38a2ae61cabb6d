Namespace Classes
Partial Class DeviceManagerNotifyWindow__base
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DeviceManagerNotifyWindow
        '
        Me.Name = "DeviceManagerNotifyWindow"
        Me.Size = New System.Drawing.Size(316, 254)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
