' Tracks where a form should come back to. It listens to the form's show, focus, move and resize
' events and keeps two things: the last window state that was not Minimized, and the last bounds
' seen while the state was Normal. SaveToSettings hands those values out for storage,
' LoadFromSettings applies stored values to the form, and RestoreForm reapplies the recorded ones.
' The _resorting flag stops recording while RestoreForm writes to the form. Dispose() clears the
' WithEvents field, which detaches every handler.
Imports System.Xml.XPath
Imports System.Runtime.Serialization.Formatters.Binary
Imports DALDATOR.Framework.Core.Helper
Namespace Classes
<DebuggerNonUserCode()> _
Public Class ToolFormRestoreData
	Implements IDisposable

	''' <summary>
	''' Declared WithEvents so that every Handles clause below attaches to whichever form is
	''' assigned here; assigning Nothing detaches them all.
	''' </summary>
	Friend WithEvents _form As Form
	Friend _restoreBounds As Rectangle
	''' <summary>
	''' -1 is not a FormWindowState member; it marks that nothing has been recorded yet, and while
	''' it holds, RestoreWindowState falls back to the live form state.
	''' </summary>
	Friend _restoreWindowState As FormWindowState
	''' <summary>
	''' True only while RestoreForm runs, so setState ignores the events raised by RestoreForm's own
	''' assignments.
	''' </summary>
	Friend _resorting As Boolean
	Friend _isDisposed As Boolean

	''' <summary>
	''' Takes an immediate snapshot through setState, so the restore values reflect the form as
	''' handed in unless it is minimized.
	''' </summary>
	Sub New(ByVal form As Form)
		If form Is Nothing OrElse form.IsDisposed Then Throw New ExNullParamException("form")
		Me._form = form
		Me._restoreWindowState = -1
		Me._restoreBounds = Constants.EmptyRectangle
		setState()
	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me._isDisposed Then
			If disposing Then
				Me._form = Nothing
			End If
		End If
		Me._isDisposed = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Private Sub _form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles _form.FormClosing
	End Sub

	''' <summary>
	''' Every handler funnels into setState; one user action can fire several of them, which is
	''' harmless because setState only overwrites with the current values.
	''' </summary>
	Friend Sub _form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Resize
		setState()
	End Sub

	Friend Sub _form_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.ResizeBegin
		setState()
	End Sub

	Friend Sub _form_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.ResizeEnd
		setState()
	End Sub

	Friend Sub _form_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.SizeChanged
		setState()
	End Sub

	Private Sub _form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Load
		setState()
	End Sub

	Private Sub _form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Shown
		setState()
	End Sub

	Private Sub _form_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.GotFocus
		setState()
	End Sub

	Private Sub _form_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.LostFocus
		setState()
	End Sub

	Private Sub _form_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.LocationChanged
		setState()
	End Sub

	Private Sub _form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Activated
		setState()
	End Sub

	''' <summary>
	''' Combines a separately stored location and size into one rectangle; for example, location
	''' (10,20) and size 640x480 become a rectangle at 10,20 that is 640 wide and 480 high.
	''' </summary>
	Public Sub LoadFromSettings(ByVal MySettings_formLocation As System.Drawing.Point, ByVal MySettings_formSize As System.Drawing.Size, ByVal MySettings_formWindowState As System.Windows.Forms.FormWindowState)
		LoadFromSettings(New Rectangle(MySettings_formLocation.X, MySettings_formLocation.Y, MySettings_formSize.Width, MySettings_formSize.Height), MySettings_formWindowState)
	End Sub

	Public Sub LoadFromSettings(ByVal MySettings_formBounds As Rectangle, ByVal MySettings_formWindowState As System.Windows.Forms.FormWindowState)
		If MySettings_formBounds = Constants.EmptyRectangle Then Throw New ExNullParamException("formBounds")
		If Me.Form Is Nothing Then Throw New ExNullParamException("Form")

		'the restore position does not work well if the start position is set to autmatic
		'we set it to manual so the restore position works
		Me.Form.StartPosition = FormStartPosition.Manual

		' These assignments are not guarded by _resorting, so the resize and move handlers pass
		' them through setState and record them as the new restore values whenever the form is
		' Normal.
		Me.Form.Size = MySettings_formBounds.Size
		Me.Form.Location = MySettings_formBounds.Location
		Me.Form.WindowState = MySettings_formWindowState
	End Sub

	Public Sub SaveToSettings(ByRef MySettings_formLocation As System.Drawing.Point, ByRef MySettings_formSize As System.Drawing.Size, ByRef MySettings_formWindowState As System.Windows.Forms.FormWindowState)
		' Returns the recorded values, not the live ones: a form that sat at 100,100 with size
		' 800x600 and was then maximized saves that location and size with state Maximized.
		If Me.Form Is Nothing Then Throw New ExNullParamException("Form")
		MySettings_formLocation = Me.RestoreBounds.Location
		MySettings_formSize = Me.RestoreBounds.Size
		MySettings_formWindowState = Me.RestoreWindowState
	End Sub

	''' <summary>
	''' Minimized is never recorded, so a restore after minimizing returns to the earlier Normal or
	''' Maximized state; bounds are only taken while Normal, so maximizing keeps the last normal
	''' rectangle.
	''' </summary>
	Friend Sub setState()
		If Me._resorting Then Return
		If Me._form Is Nothing Then
			Throw New ExNullParamException("form")
		End If
		If Me._form.WindowState = FormWindowState.Minimized Then Exit Sub

		Me._restoreWindowState = Me._form.WindowState
		If Not Me._form.WindowState = FormWindowState.Normal Then Exit Sub

		Me._restoreBounds = New Rectangle(Me._form.Location.X, Me._form.Location.Y, Me._form.Width, Me._form.Height)
	End Sub

	Public Sub RestoreForm()
		Try
			' While this is set, setState ignores every move or resize event raised by the
			' assignments below, so intermediate sizes cannot overwrite the recorded values
			' halfway through.
			Me._resorting = True

			'first set the state
			Me._form.WindowState = Me.RestoreWindowState

			'copy the size
			Me._form.Size = Me.RestoreBounds.Size

			'the restore position is not working when the start position is "windows default"
			Me._form.StartPosition = FormStartPosition.Manual

			'then set the location
			Me._form.Location = Me.RestoreBounds.Location

		Finally
			' Cleared in Finally so that an exception from any assignment cannot leave recording
			' switched off.
			Me._resorting = False
		End Try
	End Sub

#Region " Properties "
	Public ReadOnly Property Form() As System.Windows.Forms.Form
		Get
			Return Me._form
		End Get
	End Property

	Public ReadOnly Property RestoreWindowState() As System.Windows.Forms.FormWindowState
		Get
			' Before anything is recorded, a minimized form maps to Normal, so a restore never
			' reopens the form minimized.
			If Me._restoreWindowState = -1 Then
				Select Case Me._form.WindowState
					Case FormWindowState.Minimized
						Return FormWindowState.Normal
					Case Else
						Return Me._form.WindowState
				End Select
			Else
				Return Me._restoreWindowState
			End If
		End Get
	End Property

	Public ReadOnly Property RestoreBounds() As Rectangle
		Get
			' With nothing recorded, a Normal form reports its live Bounds and a maximized or
			' minimized form reports Form.RestoreBounds; in every other case the stored rectangle
			' is returned.
			If Me._restoreBounds = Constants.EmptyRectangle Then
				Select Case Me._form.WindowState
					Case FormWindowState.Normal
						Return Me._form.Bounds
					Case FormWindowState.Maximized, FormWindowState.Minimized
						Return Me._form.RestoreBounds
				End Select
			End If
			Return Me._restoreBounds
		End Get
	End Property
#End Region

End Class
End Namespace
