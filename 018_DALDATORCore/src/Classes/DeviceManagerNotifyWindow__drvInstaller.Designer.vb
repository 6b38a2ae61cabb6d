Namespace Classes
Partial Class DeviceManagerNotifyWindow__drvInstaller
  Inherits DeviceManagerNotifyWindow__WaitSignal__base

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Private Sub InitializeComponent()
    Me.SuspendLayout()
    '
    'DeviceManagerNotifyWindow__drvInstaller
    '
    Me.Location = New System.Drawing.Point(0, 0)
    Me.Name = "DeviceManagerNotifyWindow__drvInstaller"
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
