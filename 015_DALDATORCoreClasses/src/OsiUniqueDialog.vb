' A dialog that asks which reference scale to use. Left closes it with DialogResult.No, Right with
' Yes and Cancel with Cancel. SetLanguage stores a new language and raises _LanguageChanged, whose
' handler sets the label from that language or from an English default. The constructor calls
' PerformLanguageChanged once, so the label has text before any language is set.
Imports DALDATOR.Core.Enums

Public Class OsiUniqueDialog
    Implements DALDATOR.Core.Interfaces.ILanguageProperty

    Private _Language As DALDATOR.Core.Interfaces.ILanguage

    Public Event _LanguageChanged As DALDATOR.Core.Interfaces.ILanguageProperty._LanguageChangedEventHandler Implements DALDATOR.Core.Interfaces.ILanguageProperty._LanguageChanged

    Private Sub OsiUniqueDialog__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
        Dim T As String = "Select a reference Scale for comment object"
        If Not e.Language Is Nothing Then
            ' When a language is set, the label text comes from its Get for this key, with the
            ' English text passed along.
            T = e.Language.Get(Translate.Str_Schreiber_SkalierungWählen, T)
        End If
        Me.Label1.Text = T & ":"
        ' The buttons show only images, so their text is cleared.
        Me.Button_Cancel.Text = String.Empty
        Me.Button_Left.Text = String.Empty
        Me.Button_Right.Text = String.Empty
    End Sub

    Private Sub Left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Left.Click
        ' Callers read No as the left scale and Yes as the right scale.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Right.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        'define cancel button also for Escape
        Me.CancelButton = Me.Button_Cancel

        Me.Button_Right.Image = My.Resources.Right_31
        Me.Button_Left.Image = My.Resources.Left_31
        Me.Button_Cancel.Image = My.Resources.Cancel_16
        Me.Button_Cancel.Text = String.Empty

        PerformLanguageChanged()
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements DALDATOR.Core.Interfaces.ILanguageProperty.PerformLanguageChanged
        OnLanguageChanged(New DALDATOR.Core.EventArgs.LanguageChangedEventArgs(Me.Language))
    End Sub

    Public Sub SetLanguage(ByVal value As DALDATOR.Core.Interfaces.ILanguage) Implements DALDATOR.Core.Interfaces.ILanguageProperty.SetLanguage
        ' Setting the same instance again raises no event.
        If _Language Is value Then Exit Sub
        _Language = value
        OnLanguageChanged(New DALDATOR.Core.EventArgs.LanguageChangedEventArgs(value))
    End Sub

    Protected Overridable Sub OnLanguageChanged(ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub

    Public ReadOnly Property Language() As DALDATOR.Core.Interfaces.ILanguage Implements DALDATOR.Core.Interfaces.ILanguageProperty.Language
        <DebuggerNonUserCode()> _
        Get
            Return _Language
        End Get
    End Property

End Class
