' Abstract label that keeps itself current by polling. A ToolTimer created in CreateInstance calls
' SetState on each tick, and any exception thrown there goes to Basics.HandleException instead of
' escaping the timer. The label also holds a language reference that raises _LanguageChanged when
' it is replaced, plus a tooltip whose text starts as the concrete type name.
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Label))> _
Partial Public MustInherit Class ToolLabelBase
	Inherits Label
	Implements INTERFACEs.ITool, INTERFACEs.ILanguageProperty

#Region " MEMBER: ILANGUAGEPROPERTY "
	<DebuggerNonUserCode()> _
	Public Shadows Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
		Me.OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Me.Language))
	End Sub

	Private _Language As INTERFACEs.ILanguage
	Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
		' The check is by reference, so reassigning the current language raises no event; call
		' PerformLanguageChanged to force one.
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

	Private WithEvents _Timer As ToolTimer
	Private WithEvents _ToolTip As ToolTip
	Private _ToolTipText As String

	Public Sub New()
		' Uses a default polling interval of 100 for the ToolTimer.
		CreateInstance(100)
	End Sub

	Public Sub New(ByVal vInterval As Integer)
		CreateInstance(vInterval)
	End Sub

	''' <summary>
	''' Runs from both constructors. SetState is called here before a derived class's constructor
	''' body has run, so the state code must cope with an object whose own fields are not set up
	''' yet.
	''' </summary>
	Friend Sub CreateInstance(ByVal vInterval As Integer)
		Me._Timer = New ToolTimer(Me)
		Me._Timer.Interval = vInterval
		Me._Timer.Enabled = True
		Me._ToolTip = Basics.InitToolTip(Me._ToolTip)

		Me.Name = Me.GetType.Name
		MyBase.Text = Me.GetType.Name
		Me.SetToolTipText(Me.GetType.Name)

		PerformLanguageChanged()
		Me.SetState()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' This guard turns a second Dispose into a no-op, which matters because the timer and
		' tooltip fields are Nothing after the first pass.
		If Me.IsDisposed Then Return
		'dispose the timer to avoid further calls to the tick function
		Me._Timer.Enabled = False
		Me._Timer.Dispose()
		Me._Timer = Nothing

		Me._ToolTip.RemoveAll()
		Me._ToolTip.Dispose()
		Me._ToolTip = Nothing

		MyBase.Dispose(disposing)
	End Sub

	Private Sub _Timer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Disposed

	End Sub
	Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
		Try
			Me.SetState()
		Catch ex As Exception
			Basics.HandleException(Me, ex)
		End Try
	End Sub

	Private Sub SetShortCutKey(ByVal value As System.Windows.Forms.Keys) Implements ITool.SetShortCutKeys
	End Sub

	Public Sub SetToolTipText(ByVal value As String) Implements ITool.SetToolTipText
		' The cached text avoids registering the same tooltip again on every call.
		If Me._ToolTipText = value Then Return
		Me._ToolTipText = value
		Me._ToolTip.SetToolTip(Me, value)
	End Sub

	Private ReadOnly Property shortCutKeys() As System.Windows.Forms.Keys
		<DebuggerNonUserCode()> _
		Get
			Return Keys.None
		End Get
	End Property

	Public ReadOnly Property ToolTipText() As String
		Get
			' Reads from the ToolTip component rather than the cached field, so it reflects what
			' is actually registered.
			Return Me._ToolTip.GetToolTip(Me)
		End Get
	End Property

End Class
End Namespace
