' A label variant whose own text is the transfer rate, read from _WebClientEx.
Namespace Classes

    Public Class ToolWebClientExLabelTransferRate : Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return _WebClientEx.TransferRateText
            End Get
        End Property

    End Class

End Namespace
