' Blue label heading the comment group, whose text follows the current language.
Imports DALDATOR.Core.Classes.ToolMenuItem
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' .net-Namespace --> DALDATOR.Core.Classes
''' <para>Label for the comment category</para>
''' </summary>
Public Class ToolStripLabelCarSystemComment
    Inherits ToolMenuLabelBase


    Public Sub New()
        MyBase.New()

        Me.ForeColor = Drawing.Color.Blue
        Me.PerformLanguageChanged()
    End Sub

    ''' <summary>
    ''' Left empty: the label keeps no state besides its text.
    ''' </summary>
    Public Overrides Sub SetState()
    End Sub

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        ' Without a language the English word is shown. Otherwise that word serves as the fallback
        ' for the translation lookup.
        If e.Language Is Nothing Then
            Me.Text = "Comment"
        Else
            Me.Text = Me.Language.Get(Enums.Translate._Comment, "Comment")
        End If
    End Sub

End Class
