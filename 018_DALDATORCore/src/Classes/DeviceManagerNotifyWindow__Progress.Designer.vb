Namespace Classes
Partial Friend Class DeviceManagerNotifyWindow__Progress
    Friend WithEvents _progressBar As ProgressBar
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        Me._progress = Nothing
    End Sub
End Class
End Namespace
