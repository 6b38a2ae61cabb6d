' Blue toolbar label for zoom. The constructor sets the colour and calls PerformLanguageChanged.
' The caption is assigned only in the _LanguageChanged handler: English when the event carries no
' language, otherwise the translated lookup with English as the fallback argument.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolStripLabelCarSystemZoom
        Inherits ToolMenuLabelBase
        Public Sub New()
            Me.ForeColor = Drawing.Color.Blue
            Me.PerformLanguageChanged()

        End Sub

#Region "Method"
        ''' <summary>
        ''' The body is empty, so state updates never change this label.
        ''' </summary>
        Public Overrides Sub SetState()

        End Sub
#End Region

#Region "Delegates"
        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles MyBase._LanguageChanged
            If e.Language Is Nothing Then
                Me.Text = "Zoom"
            Else
                Me.Text = Me.Language.Get(Enums.Translate.ToolStripLabelZoom, "Zoom")
            End If
        End Sub
#End Region
    End Class


End Namespace
