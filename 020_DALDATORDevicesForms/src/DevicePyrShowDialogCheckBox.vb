' A check box whose checked state becomes the show-dialog setting of every DevicePyrTaskButton on
' the same form. Toggling it stores the value in its own settings and then walks the whole control
' tree under the top-level control. A loading end or a property change repeats that walk, so
' buttons that are reloaded or changed later pick up the current value.
Imports System.Threading
Imports DALDATOR.Framework.[Global].Enums
Imports DALDATOR.Framework.[Global].Tools.Diagnostics
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
	<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.UserControl))> _
	Public Class DevicePyrShowDialogCheckBox
		Inherits DeviceCheckBox(Of DALDATOR.Devices.Forms.Settings.DevicePyrSettings)

		Public Sub New()
			Me.New(Nothing, False)
		End Sub
		Public Sub New(value As Boolean)
			Me.New(Nothing, value)
		End Sub
		Public Sub New(py As Py, value As Boolean)
			MyBase.New(py, New DevicePyrSettings)

			Me.Checked = value
		End Sub
		Protected Overrides Sub RunFunction(ByVal settings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
			Me.Settings.bShowdialog = Me.Checked
			SyncShowdialogForAllPyrButtons()
		End Sub
		Friend Sub SyncShowdialogForAllPyrButtons()
			' Before the box sits on a form there is no control tree to walk, so nothing is
			' synced.
			If Me.TopLevelControl Is Nothing Then Return
			SetbShowdialogForAllPyrButtons(Me.TopLevelControl.Controls)
		End Sub
		Friend Sub SetbShowdialogForAllPyrButtons(ByVal col As Control.ControlCollection)
			' Recurses into every child collection, so buttons nested in panels or group boxes are
			' reached too; each button's own setter may still ignore the value.
			For Each ctrl As Control In col
				If TypeOf ctrl Is DevicePyrTaskButton Then
					DirectCast(ctrl, DevicePyrTaskButton).bShowDialog = Me.Settings.bShowdialog
				End If
				SetbShowdialogForAllPyrButtons(ctrl.Controls)
			Next
		End Sub
		Private Sub DevicePyrbShowDialogCheckBox_PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
			Select Case e.EventName
				Case EventName.FileStreamLoadingEnd, EventName.PropertyChanged
					If Me.InvokeRequired Then
						' Invoke needs a window handle, so off the UI thread the sync is skipped
						' until the handle exists.
						If Me.IsHandleCreated Then
							Me.Invoke(New ThreadStart(AddressOf SyncShowdialogForAllPyrButtons))
						End If
					Else
						SyncShowdialogForAllPyrButtons()
					End If
			End Select
		End Sub
		Protected Overrides ReadOnly Property IsEnabled As Boolean
			Get
				If Me.Presentation Is Nothing Then Return False
				' Enabled only when the presentation allows pyr work and the presented object is
				' not a selected device collection.
				If Presentation.IsVisibleForPyr Then
					If Presentation.PresentedObjectIsDeviceCollection Then
						If Presentation.PresentedDeviceCollection.Selected Then
							Return False
						End If
					End If
					Return True
				Else
					Return False
				End If
			End Get
		End Property

	End Class
End Namespace
