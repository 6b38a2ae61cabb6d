' Exception used to signal that no viewer is selected, with an optional custom message.
Namespace Classes

    Public Class ExViewerSelectedNotFoundException
        Inherits Exception

        Public Sub New()
            MyBase.New("No viewer selected")
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class
End Namespace
