' Button that copies its top-level window to the clipboard as a bitmap, with the current mouse
' cursor drawn onto it. A capture starts on a click, or when Alt+PrintScreen is released on the
' button, its parent or the parent's form. Whenever its own parent or the owner's parent changes,
' it rebinds OwnerControl and OwnerControl_TopForm, whose WithEvents handlers supply those key
' events. KeyPreview is turned on for the form so it sees keys meant for its child controls.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.ScreenShotCapture

Namespace Classes
<DebuggerNonUserCodeAttribute()> _
<ToolboxBitmap(GetType(Button))> _
Public Class ScreenshotCaptureButton
	Inherits Button

	Public WithEvents OwnerControl As Control
	Public WithEvents OwnerControl_TopForm As Form
	''' <summary>
	''' Set after a key-up and cleared by any key-down, so one release reported by several sources
	''' captures only once.
	''' </summary>
	Dim _vLocked As Boolean
	Sub New()
		CreateInstance()
	End Sub
	Sub New(ByVal vOwner As Control)
		CreateInstance(vOwner)
	End Sub
	''' <summary>
	''' With an owner, the button sits in the owner's top-right corner and stays there when the
	''' owner is resized, e.g. an owner 400 wide gives location (250, 0).
	''' </summary>
	Private Sub CreateInstance(Optional vOwner As Control = Nothing)
		SetDefaultText()
		Me.Size = New Size(150, 50)
		Me.Cursor = Cursors.Hand
		Me.BackColor = SystemColors.Control
		If vOwner Is Nothing Then Exit Sub
		Me.Location = New Point(vOwner.Width - Me.Width, 0)
		Me.Anchor = AnchorStyles.Top Or AnchorStyles.Right
		Me.Parent = vOwner
		Me.BringToFront()
	End Sub
	Private Sub ButtonScreenShot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
		CaptureScreenShot()
	End Sub
	Private Sub ScreenCaptureButton_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		' Clearing the WithEvents fields detaches their handlers from the owner and form.
		OwnerControl = Nothing
		OwnerControl_TopForm = Nothing
	End Sub
	Private Sub OwnerControl_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles OwnerControl.ControlAdded
		' Keeps the button above controls added to the owner later.
		Me.BringToFront()
	End Sub

	Private Sub Control_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged, OwnerControl.ParentChanged
		' Rebinds when the button moves, or when its owner is placed in another container.
		BindWithParents()
	End Sub

	Private Sub ScreenCaptureButton_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

	End Sub

	Private Sub ScreenCaptureButton_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, OwnerControl.KeyDown, OwnerControl_TopForm.KeyDown
		_vLocked = False
	End Sub
	Private Sub ScreenCaptureButton_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp, OwnerControl.KeyUp, OwnerControl_TopForm.KeyUp
		If _vLocked Then Exit Sub
		_vLocked = True
		' Only Alt+PrintScreen captures; any other key combination is written to the console.
		Select Case e.KeyData
			Case Keys.Alt Or Keys.PrintScreen
				CaptureScreenShot()
			Case Else
				Console.WriteLine(e.KeyData.ToString)
		End Select


	End Sub
	Private Sub BindWithParents()
		' OwnerControl follows Parent even when that is Nothing; the form is bound only when the
		' top-level control is a Form.
		OwnerControl = Me.Parent
		If Me.TopLevelControl Is Nothing Then Exit Sub
		If Not TypeOf (Me.TopLevelControl) Is Form Then Exit Sub
		OwnerControl_TopForm = CType(Me.TopLevelControl, Form)
		OwnerControl_TopForm.KeyPreview = True
	End Sub
	Public Sub CaptureScreenShot()
		' Hiding and pumping messages lets the button vanish from the screen before the window is
		' grabbed; Finally restores it even on failure.
		Me.Visible = False
		Application.DoEvents()

		Try

			If Not Me.TopLevelControl Is Nothing Then

				With Me.TopLevelControl
					Dim v_ScreenCapture As New ScreenShotCapture

					Dim vCaptureImg As Bitmap
					vCaptureImg = v_ScreenCapture.CaptureWindow(.Handle)

					If Not BitmapEx.IsEmptyOrNull(vCaptureImg) Then
						Dim vCurrentCursor As Cursor = Cursor.Current
						Dim cursorImg As Bitmap = GetImageFromCursor(vCurrentCursor, Brushes.Transparent)
						Dim h As Graphics = Graphics.FromImage(vCaptureImg)
						' Half the width difference is one side border, and the height difference
						' minus one border is the title bar plus the top edge. E.g. width 816 with
						' client 800 gives 8 (CInt rounds half to even, so 7 / 2 gives 4), and
						' height 639 with client 600 gives 31.
						Dim v_BorderWidth As Integer = (.Width - .ClientRectangle.Width)
						v_BorderWidth = CInt(v_BorderWidth / 2)

						Dim v_BorderHeight As Integer = .Height - .ClientRectangle.Height - v_BorderWidth

						' Moves the cursor from client coordinates onto the captured image and
						' shifts it by the hotspot, so the arrow tip lands where the mouse points.
						Dim pp = .PointToClient(MousePosition) - vCurrentCursor.HotSpot + New Point(v_BorderWidth, v_BorderHeight)

						h.DrawImage(cursorImg, New Rectangle(pp.X, pp.Y, vCurrentCursor.Size.Width, vCurrentCursor.Size.Height))

						Clipboard.SetImage(vCaptureImg)

						CType(vCaptureImg, Bitmap).Dispose()
						h.Dispose()
						cursorImg.Dispose()
					End If
				End With

			End If

		Catch ex As Exception
			HandleException(Me, ex)
		Finally
			Me.Visible = True

		End Try
	End Sub

	Public Sub SetDefaultText()
		' Two-line caption naming the action and its shortcut.
		Me.Text = DefaultText
	End Sub
	Public ReadOnly Property DefaultText As String
		Get
			Return String.Format("{0}{1}{2}", "Capture screenshot", vbCrLf, "Alt + Print")

		End Get
	End Property

End Class
End Namespace
