' A label whose busy-state text is the attached client's BytesReceivedText, chosen by the base
' label's Text rules.
Namespace Classes

    Public Class ToolWebClientExLabelBytesReceived : Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return _WebClientEx.BytesReceivedText
            End Get
        End Property

    End Class

End Namespace
