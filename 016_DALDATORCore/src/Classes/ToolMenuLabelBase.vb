' Menu-strip counterpart of the tool label: it carries a language and the ITool members but has no
' timer or tool tip handling of its own. Both constructors set the text, colour it blue and raise
' the language-changed event once with the current language. Nothing in this class calls SetState,
' so refreshes must be triggered from outside.
Imports System.Windows.Forms
Imports System.Diagnostics.DebuggerDisplayAttribute
Imports System.Drawing
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
#If netFramework < 4 Then
Imports DALDATOR.Core.ExtensionsFW3
#End If
Namespace Classes
<DebuggerNonUserCode()> _
Public MustInherit Class ToolMenuLabelBase
    Inherits ToolStripLabel
    Implements ITool

    Private _Language As ILanguage

#Region "Constructors (Hauptkonstruktor)"
    Public Sub New()
        ' Passes the inherited Text as it stands, so the default constructor keeps the base
        ' label's text.
        createInstance(Text)
    End Sub

    Public Sub New(ByVal labelText As String)
        createInstance(labelText)
    End Sub

    Private Sub createInstance(ByVal labelText As String)
        Me.Text = labelText
        Me.ForeColor = Color.Blue
        PerformLanguageChanged()
    End Sub
#End Region ' Constructors (Hauptkonstruktor)

#Region "Interface"
    ''' <summary>
    ''' Refreshes the tool's state; the timer calls it on every tick.
    ''' </summary>
    Public MustOverride Sub SetState() Implements IToolStateFunction.SetState

#Region "Implements ITool"

    Private Sub SetShortCutKeys(ByVal value As System.Windows.Forms.Keys) Implements ITool.SetShortCutKeys
        'Label can not hold a shortcut key
    End Sub

    ''' <summary>
    ''' Ignores the value; the tool tip comes only from the inherited ToolStripLabel ToolTipText.
    ''' </summary>
    Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
    End Sub

    Public Shadows ReadOnly Property ShortCutKeys As System.Windows.Forms.Keys Implements ITool.ShortCutKeys
        Get
            Return Keys.None
        End Get
    End Property

    Public Shadows ReadOnly Property ToolTipText() As String Implements IToolTipTextProperty.ToolTipText
        Get
            ' Exposes the value set on the ToolStripLabel through the interface.
            Return MyBase.ToolTipText
        End Get
    End Property

    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
        OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
    End Sub
    Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
        ' Reference comparison: assigning the same object again raises no event.
        If (Me._Language Is value) Then
            ' Vermeidung der Endlosschleife, wenn zwei Controls sich gegenseitig abhängig sind
            Exit Sub
        End If
        Me._Language = value
        OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public Event _LanguageChanged(sender As System.Object, e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    <DebuggerNonUserCode()> _
    Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
        Get
            Return Me._Language
        End Get
    End Property
#End Region ' Implements ITool
#End Region ' Interface
End Class
End Namespace
