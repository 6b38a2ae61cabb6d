' Blue tool strip label for the file group. The constructor calls PerformLanguageChanged, and the
' handler sets the text to "File" or its translation.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace DALDATOR.Framework.Core.Classes
Public Class ToolStripLabelCarSystemFile
    Inherits ToolMenuLabelBase

#Region "Construction"

    Public Sub New()
        Me.ForeColor = System.Drawing.Color.Blue
        PerformLanguageChanged()
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub SetState()

    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        ' A Nothing language gives the English text without calling Language.Get.
        If e.Language Is Nothing Then
            Me.Text = "File"
            Return
        End If
        Me.Text = Language.Get(Translate.File, "File")
    End Sub

#End Region

End Class
End Namespace
