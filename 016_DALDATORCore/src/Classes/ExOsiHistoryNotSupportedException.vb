Namespace Classes

    ''' <summary>
    ''' Thrown when a trend view is asked for a history it does not support. Carries a default
    ''' message when no text is given.
    ''' </summary>
    Public Class ExOsiHistoryNotSupportedException
        Inherits Exception

        Public Sub New()
            MyBase.New("History not supported")
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class
End Namespace
