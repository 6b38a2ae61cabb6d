' Abstract progress bar that mirrors values supplied by a derived class. Maximum, Minimum and
' Value are MustOverride read-only properties, and SetState copies them into the underlying
' ProgressBar. A ToolTimer started in CreateInstance calls SetState on each tick and passes any
' exception to Basics.HandleException, so the bar follows its source without explicit updates.
' Language and tooltip handling work the same way as in the label base.
Imports DALDATOR.Framework.Core.Classes
Namespace Classes
<DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.ProgressBar))> _
Public MustInherit Class ToolProgressBarBase
	Inherits ProgressBar
	Implements INTERFACEs.ITool, _
						INTERFACEs.IToolMaximumProperty, _
						INTERFACEs.IToolMinimumProperty, _
						INTERFACEs.IToolValueProperty, _
						INTERFACEs.IToolStateFunction

#Region " MEMBER: ILANGUAGEPROPERTY "
	<DebuggerNonUserCode()> _
	Public Shadows Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
		' Raises _LanguageChanged with the current language even when it has not changed.
		OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(Language))
	End Sub

	Private _Language As INTERFACEs.ILanguage
	Public Sub SetLanguage(ByVal value As INTERFACEs.ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
		If _Language Is value Then Return
		_Language = value
		OnLanguageChanged(New EventArgs.LanguageChangedEventArgs(value))
	End Sub

	<DebuggerNonUserCode()> _
	Protected Overridable Overloads Sub OnLanguageChanged(ByVal e As EventArgs.LanguageChangedEventArgs)
		RaiseEvent _LanguageChanged(Me, e)
	End Sub

	Public Event _LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Implements INTERFACEs.ILanguageProperty._LanguageChanged

	Public ReadOnly Property Language() As INTERFACEs.ILanguage Implements INTERFACEs.ILanguageProperty.Language
		<DebuggerNonUserCode()> _
		Get
			Return _Language
		End Get
	End Property
#End Region

	Private WithEvents _Timer As ToolTimer
	Private WithEvents _ToolTip As ToolTip
	Private _ToolTipText As String

	Public Sub New()
		Me.CreateInstance(100)
	End Sub

	Public Sub New(ByVal vInterval As Integer)
		Me.CreateInstance(vInterval)
	End Sub

	''' <summary>
	''' SetState runs here, inside the base constructor, so the derived Maximum, Minimum and Value
	''' getters run before the derived constructor body. An exception they throw at this point
	''' escapes the constructor instead of reaching HandleException.
	''' </summary>
	Friend Sub CreateInstance(ByVal vInterval As Integer)
		Me._Timer = New ToolTimer(Me)
		Me._Timer.Interval = vInterval
		Me._Timer.Enabled = True
		Me._ToolTip = Basics.InitToolTip(Me._ToolTip)

		Me.Name = Me.GetType.Name
		Me.SetToolTipText(Me.GetType.Name)

		Me.PerformLanguageChanged()
		Me.SetState()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Returns early if already disposed, since the timer and tooltip fields are Nothing after
		' the first pass.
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

	''' <summary>
	''' These hide the ProgressBar properties of the same names: code typed as this class reads the
	''' derived source, and only SetState writes the real bar through MyBase.
	''' </summary>
	Public MustOverride ReadOnly Property Maximum() As Integer Implements INTERFACEs.IToolMaximumProperty.Maximum
	Public MustOverride ReadOnly Property Minimum() As Integer Implements INTERFACEs.IToolMinimumProperty.Minimum
	Public MustOverride ReadOnly Property Value() As Integer Implements INTERFACEs.IToolValueProperty.Value
	Protected Overridable Sub SetState() Implements INTERFACEs.IToolStateFunction.SetState
		' Sets Maximum, then Minimum, then Value. ProgressBar rejects a Value outside Minimum to
		' Maximum with ArgumentOutOfRangeException. For example, source values 0, 50 and 20 give a
		' bar from 0 to 50 showing 20, while a Value of 60 with Maximum 50 throws; on a timer tick
		' that exception goes to HandleException.
		MyBase.Maximum = Me.Maximum
		MyBase.Minimum = Me.Minimum
		MyBase.Value = Me.Value
	End Sub

	Private Sub SetShortCutKey(ByVal value As System.Windows.Forms.Keys) Implements INTERFACEs.ITool.SetShortCutKeys
	End Sub

	Public Sub SetToolTipText(ByVal value As String) Implements INTERFACEs.ITool.SetToolTipText
		' Skips the ToolTip call when the text has not changed.
		If Me._ToolTipText = value Then Return
		Me._ToolTipText = value
		Me._ToolTip.SetToolTip(Me, value)
	End Sub

	Private ReadOnly Property ShortCutKeys() As System.Windows.Forms.Keys
		<DebuggerNonUserCode()> _
		Get
			Return Keys.None
		End Get
	End Property

	Public ReadOnly Property ToolTipText() As String
		Get
			Return Me._ToolTip.GetToolTip(Me)
		End Get
	End Property
End Class
End Namespace
