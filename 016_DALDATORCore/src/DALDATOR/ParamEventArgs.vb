' Event arguments with no data beyond System.EventArgs.
Imports DALDATOR.Core
Namespace Global.DALDATOR
    Public Class ParamEventArgs
        Inherits System.EventArgs

        Public Sub New()
            MyBase.New()
        End Sub

    End Class
End Namespace
