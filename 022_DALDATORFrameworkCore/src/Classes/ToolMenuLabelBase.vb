' Abstract ToolStripLabel drawn in blue that implements the shared tool and language interfaces.
' It raises _LanguageChanged when a different language object is set or when
' PerformLanguageChanged is called.
Namespace Classes
<DebuggerNonUserCode()> _
Public MustInherit Class ToolMenuLabelBase
	Inherits ToolStripLabel
	Implements INTERFACEs.ITool, INTERFACEs.ILanguageProperty

#Region " MEMBER: ILANGUAGEPROPERTY "
	<DebuggerNonUserCode()> _
	Public Shadows Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
		Me.OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Me.Language))
	End Sub

	Private _Language As INTERFACEs.ILanguage
	Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
		' The check is by identity, so setting the same object again raises nothing.
		If _Language Is value Then Return
		_Language = value
		Me.OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
	End Sub

	<DebuggerNonUserCode()> _
	Protected Overridable Overloads Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
		RaiseEvent _LanguageChanged(Me, e)
	End Sub

	Public Event _LanguageChanged(ByVal sender As System.Object, ByVal e As EventArgs.LanguageChangedEventArgs) Implements INTERFACEs.ILanguageProperty._LanguageChanged

	Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
		<DebuggerNonUserCode()> _
		Get
			Return Me._Language
		End Get
	End Property
#End Region

	Public Sub New()
		' Passes the label's current base Text back in, so the parameterless constructor keeps
		' whatever text ToolStripLabel starts with.
		CreateInstance(MyBase.Text)
	End Sub

	Public Sub New(ByVal labelText As String)
		CreateInstance(labelText)
	End Sub

	Private Sub CreateInstance(ByVal labelText As String)
		MyBase.Text = labelText
		MyBase.ForeColor = Color.Blue
		' Raises _LanguageChanged during construction with a Nothing language, before any derived
		' constructor body has run.
		PerformLanguageChanged()
	End Sub

	Private Sub SetShortCutKey(ByVal value As System.Windows.Forms.Keys) Implements INTERFACEs.ITool.SetShortCutKeys
	End Sub

	Public Sub SetToolTipText(ByVal value As String) Implements INTERFACEs.ITool.SetToolTipText
	End Sub

	Public ReadOnly Property ShortCutKeys() As System.Windows.Forms.Keys
		Get
			Return Keys.None
		End Get
	End Property

	''' <summary>
	''' Shadows the settable base property with a read-only one, so code typed as this class can
	''' only read the tooltip.
	''' </summary>
	Public Shadows ReadOnly Property ToolTipText() As String
		Get
			Return MyBase.ToolTipText
		End Get
	End Property

End Class
End Namespace
