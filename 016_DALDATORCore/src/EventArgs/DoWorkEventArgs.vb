' Thin subclass of the ComponentModel DoWorkEventArgs that passes the argument straight through.
Namespace EventArgs
Public Class DoWorkEventArgs
    Inherits ComponentModel.DoWorkEventArgs

    Sub New(vArgument As Object)
        MyBase.New(vArgument)
    End Sub

End Class
End Namespace
