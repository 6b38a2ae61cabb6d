' A label variant whose own text is the estimated time left, read from _WebClientEx.
Namespace Classes

    Public Class ToolWebClientExLabelEstimatedTimeLeft : Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return _WebClientEx.EstimatedTimeLeftText
            End Get
        End Property

    End Class

End Namespace
