' A label showing the client's URI shortened with a limit of 50 while busy. SetState also puts the
' full URI in the tooltip during a transfer and clears it otherwise.
Namespace Classes

    Public Class ToolWebClientExLabelURL : Inherits ToolWebClientExLabelcore

        Protected Overrides ReadOnly Property UniqueText As String
            Get
                Return Basics.GetFilenameShortCut(_WebClientEx.Uri.ToString, 50)
            End Get
        End Property

        Protected Overrides Sub SetState()
            MyBase.SetState()

            Dim newTip As String = Nothing
            If _WebClientEx Is Nothing Then
                newTip = Nothing
            ElseIf Not _WebClientEx.IsBusy Then
                newTip = Nothing
            Else
                newTip = _WebClientEx.Uri.ToString
            End If
            ' Skips the update when the tip is unchanged.
            If newTip = Me.ToolTipText Then Exit Sub
            SetToolTipText(newTip)
        End Sub

    End Class

End Namespace
