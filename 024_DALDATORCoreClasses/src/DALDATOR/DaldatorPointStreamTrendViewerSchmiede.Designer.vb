Imports DALDATOR.Core.Classes
Namespace Global.DALDATOR

    Partial Class DaldatorPointStreamTrendViewerSchmiede

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'DaldatorPointStreamTrendViewerExplorerEx
            '
            Me.Name = "DaldatorPointStreamTrendViewerExplorerEx"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
