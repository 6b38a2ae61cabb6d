' Blue toolbar label that shows the word for cursor, translated when a language is available. The
' constructor runs the language handler once so the text exists from creation. SetState is empty.
Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolStripLabelCarSystemShowCursors
        Inherits ToolMenuLabelBase

		Public Sub New()
            MyBase.New
            Me.ForeColor = Color.Blue
            PerformLanguageChanged()
        End Sub
		
#Region " Declarations "

#Region " Methods "

        Public Overrides Sub SetState()
        End Sub

#End Region

#Region " Subs "

        Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
            Me.Text = "Cursor"
            If e.Language Is Nothing Then Exit Sub
            ' Me.Text, already set to "Cursor", is the fallback passed to the lookup.
            Me.Text = Language.Get(Enums.Translate.ShowCursor, Me.Text)
        End Sub
#End Region

#End Region

    End Class

End Namespace
