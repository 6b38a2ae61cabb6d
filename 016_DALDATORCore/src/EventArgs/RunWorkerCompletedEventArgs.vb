' Hands the result, error and cancelled flag unchanged to the ComponentModel
' RunWorkerCompletedEventArgs base constructor.
Namespace EventArgs
Public Class RunWorkerCompletedEventArgs
    Inherits ComponentModel.RunWorkerCompletedEventArgs

    Sub New(vResult As Object, exception As Exception, vCancelled As Boolean)
        MyBase.New(vResult, exception, vCancelled)
    End Sub

End Class
End Namespace
