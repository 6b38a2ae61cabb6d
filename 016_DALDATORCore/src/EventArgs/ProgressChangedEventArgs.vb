' Passes the percentage and user state unchanged to the ComponentModel ProgressChangedEventArgs
' base.
Namespace EventArgs
Public Class ProgressChangedEventArgs
    Inherits ComponentModel.ProgressChangedEventArgs

    Sub New(value As Integer, vUserState As Object)
        MyBase.New(value, vUserState)
    End Sub
End Class
End Namespace
