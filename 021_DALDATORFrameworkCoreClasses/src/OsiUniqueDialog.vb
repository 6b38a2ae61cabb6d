' A dialog that asks the user to choose the left or right reference scale. It reports the choice
' as DialogResult No for left and Yes for right, and Escape clicks the cancel button. SetLanguage
' raises _LanguageChanged only when a different language instance is given. The handler relabels
' the prompt from that language, falling back to built-in English text. The constructor sets the
' button images first and then calls PerformLanguageChanged so the label is filled before the
' dialog is shown.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums

Namespace DALDATOR.Framework.Core.Classes
Public Class OsiUniqueDialog
    Implements INTERFACEs.ILanguageProperty

#Region "ILanguage"

    Private _Language As Core.INTERFACEs.ILanguage
    Public Event _LanguageChanged As INTERFACEs.ILanguageProperty._LanguageChangedEventHandler Implements INTERFACEs.ILanguageProperty._LanguageChanged

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
        ' Raises with the current language, possibly Nothing, to force a relabel.
        OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
    End Sub

    Public Sub SetLanguage(value As INTERFACEs.ILanguage) Implements Core.INTERFACEs.ILanguageProperty.SetLanguage
        ' Compared by reference, so passing the same instance again raises no event. Nothing is
        ' accepted and gives the default text.
        If Not _Language Is value Then
            _Language = value
            OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
        End If
    End Sub

    Protected Overridable Sub OnLanguageChanged(e As EventArgs.LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub

    Public ReadOnly Property Language As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _Language
        End Get
    End Property

#End Region

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        CancelButton = Me.Button_Cancel
        Button_Right.Image = My.Resources.Right_31
        Button_Left.Image = My.Resources.Left_31
        Button_Cancel.Image = My.Resources.Cancel_16
        Button_Cancel.Text = ""
        PerformLanguageChanged()
    End Sub

    Private Sub OsiUniqueDialog__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim mYscalingText As String = "Select a reference Scale for comment object"

        If Not e.Language Is Nothing Then
            ' The language must also implement ILanguageGet. The English text is passed as the
            ' fallback.
            mYscalingText = DirectCast(e.Language, Core.INTERFACEs.ILanguageGet).Get(Translate.ReferenceScale, mYscalingText)
        End If

        Label1.Text = mYscalingText + ":"
        'X,- Buttons
        Button_Cancel.Text = String.Empty
        Button_Left.Text = String.Empty
        Button_Right.Text = String.Empty

    End Sub

    Private Sub Left_Click(sender As Object, e As System.EventArgs) Handles Button_Left.Click
        ' Left maps to No and Right to Yes. Callers read the side from DialogResult after
        ' ShowDialog returns.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Right_Click(sender As Object, e As System.EventArgs) Handles Button_Right.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
