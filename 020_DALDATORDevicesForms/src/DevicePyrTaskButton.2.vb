' A button that runs one backup, restore, delete or print task on the presented Py or device
' collection and then shows a progress dialog. The stored task is first mapped by the PyrTask
' property to the task actually run, and RunFunctionByMyPyrTask starts it with the shared
' AutoResetEvent. Only an OK result opens DevicePyrForm with that same event and the stored dialog
' bounds. File streaming events load and save those bounds and two dialog flags. State events
' repaint the button, whose caption is built from the task and the presented object unless a user
' text has been set.
Imports System.IO
Imports System.Threading
Imports DALDATOR.Framework.[Global].Fields
Imports DALDATOR.Framework.[Global].Extensions
Imports DALDATOR.Topic.Data.Helper
Imports DALDATOR.Framework
Imports DALDATOR.Framework.[Global].Enums
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DALDATOR.Devices.Exceptions
Imports DALDATOR.Devices.Exceptions.Exceptions
Imports DALDATOR.Devices.Forms.Settings.SettingsExtensions
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
	Partial Public Class DevicePyrTaskButton
		Inherits DeviceButton(Of DevicePyrSettings)

		''' <summary>
		''' This one event instance is passed both to the started task and to the progress form,
		''' which links the two inside RunFunction.
		''' </summary>
		Private ReadOnly _autoresetevent As New AutoResetEvent(False)

		Public Sub New()
			Me.New(Nothing, Nothing, False)
		End Sub
		Public Sub New(task As Py.PyrTask, Optional bShowdialog As Boolean = False)
			Me.New(Nothing, task, bShowdialog)
		End Sub
		Public Sub New(py As Py, task As Py.PyrTask, Optional bShowdialog As Boolean = False)
			MyBase.New(py, New DevicePyrSettings)
			' Settings are filled before SetButtonImage, which runs again whenever the PyrTask
			' setting changes.
			Me.Settings.PyrTask = task
			Me.Settings.bShowdialog = bShowdialog

			'--- set button´s image
			SetButtonImage()

			' Clearing the text leaves bUserTextEnabled false, so the Text getter composes the
			' caption from the task.
			Me.Text = ""
			Me.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			Me.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

			Me.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
			Me.AutoEllipsis = True

		End Sub
		Private Sub DevicePyrTaskButton_PresentationSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles Me.PresentationSettingChanged
			'--- check settings
			If e.SettingName = SettingName.PyrTask Then
				Me.SetButtonImage()
			End If
		End Sub
		Protected Overrides Sub RunFunction(ByVal settings As DevicePresentationSettings)
			' Any result other than OK ends here without showing the progress dialog, including
			' None from a task this method does not handle.
			If Me.RunFunctionByMyPyrTask <> Windows.Forms.DialogResult.OK Then Return

			Dim r = Me.Settings.DialogBounds
			Using progressForm As New DevicePyrForm()
				progressForm.ShowDialog(r.Location, r.Size, Me.PresentedObject,
										Me.Settings.bExpandTheList,
										Me.Settings.bDontShowMsgBoxAgain,
										Me.Font, _autoresetevent)
			End Using
			Me.Settings.DialogBounds = r
		End Sub

		Protected Overridable Sub OnFileStreaming(ByVal e As RaiseEventArgs)
			Const section = "DevicePyrButton"
			' The section is nested twice: key is "DevicePyrButton.Form", so the X key becomes
			' "DevicePyrButton.Form.Form.X".
			Dim key = String.Format("{0}.Form", section)

			'--- load the file
			Select Case e.EventName
				Case EventName.FileStreamLoading
					Dim args As FileStreamLoadingEventArgs = e.e

					' A missing entry yields the default "0", which fails the check below and
					' leaves the current bounds untouched.
					Dim posx As Integer = args.Load(String.Format("{0}.Form.X", key), "0")
					Dim posy As Integer = args.Load(String.Format("{0}.Form.Y", key), "0")
					Dim width As Integer = args.Load(String.Format("{0}.Form.Width", key), "0")
					Dim height As Integer = args.Load(String.Format("{0}.Form.Height", key), "0")
					' All four values must be positive, so stored bounds with X=0 and Y=120 are
					' not restored and the old bounds stay.
					If posx > 0 AndAlso posy > 0 AndAlso width > 0 AndAlso height > 0 Then
						Me.Settings.DialogBounds = New Rectangle(posx, posy, width, height)
					End If

					' The current flag value is the default, so a file without these keys leaves
					' both flags as they were.
					Me.Settings.bExpandTheList = args.Load(String.Format("{0}.Form.ExpandtheList", key), Me.Settings.bExpandTheList.ToString)
					Me.Settings.bDontShowMsgBoxAgain = args.Load(String.Format("{0}.Form.DontShowMsgBoxAgain", key), Me.Settings.bDontShowMsgBoxAgain.ToString)
				Case EventName.FileStreamSaving
					Dim args As FileStreamSavingEventArgs = e.e

					' Saving uses the same positive test, so bounds that could not be loaded back
					' are not written either.
					If Me.Settings.DialogBounds.X > 0 _
					   AndAlso Me.Settings.DialogBounds.Y > 0 _
					   AndAlso Me.Settings.DialogBounds.Width > 0 _
					   AndAlso Me.Settings.DialogBounds.Height > 0 Then

						args.Save(String.Format("{0}.Form.X", key), Me.Settings.DialogBounds.X)
						args.Save(String.Format("{0}.Form.Y", key), Me.Settings.DialogBounds.Y)
						args.Save(String.Format("{0}.Form.Width", key), Me.Settings.DialogBounds.Width)
						args.Save(String.Format("{0}.Form.Height", key), Me.Settings.DialogBounds.Height)
					End If
					args.Save(String.Format("{0}.Form.ExpandtheList", key), Me.Settings.bExpandTheList.ToString)
					args.Save(String.Format("{0}.Form.DontShowMsgBoxAgain", key), Me.Settings.bDontShowMsgBoxAgain.ToString)
			End Select
		End Sub
		Protected Overridable Function RunFunctionByMyPyrTask() As Windows.Forms.DialogResult
			Dim Result As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.None

			' The branch follows the mapped task from the PyrTask property, not the raw setting.
			Select Case Me.PyrTask
				Case Py.PyrTask.BackupCollection, _
					Py.PyrTask.RestoreCollection, _
					Py.PyrTask.DeleteCollection, _
					Py.PyrTask.PrintCollection
					' Collection tasks need a device collection as the presented object, otherwise
					' DeviceCollectionRequired is thrown before any work starts.
					If Not Me.Presentation.PresentedObjectIsDeviceCollection Then
						Throw New DALDATOR.Devices.Exceptions.Exceptions.DeviceCollectionRequired
					End If

					Select Case Me.PyrTask
						Case Py.PyrTask.BackupCollection
							Me.Presentation.PresentedDeviceCollection.BackupPyrs(True, _autoresetevent)
							Result = Windows.Forms.DialogResult.OK
						Case Py.PyrTask.RestoreCollection
							Me.Presentation.PresentedDeviceCollection.RestorePyrs(True, _autoresetevent)
							Result = Windows.Forms.DialogResult.OK
						Case Py.PyrTask.DeleteCollection
							Me.Presentation.PresentedDeviceCollection.DeletePyrs(True, _autoresetevent)
							Result = Windows.Forms.DialogResult.OK
						Case Py.PyrTask.PrintCollection
							Me.Presentation.PresentedDeviceCollection.PrintPyrs(True, _autoresetevent)
							Result = Windows.Forms.DialogResult.OK
					End Select
				Case Else
					Dim py As Py = Me.Presentation.PresentedSourceObject
					' All other tasks work on the presented source Py and throw
					' NoSourceObjectSelected when there is none.
					If py Is Nothing Then Throw New DALDATOR.Devices.Exceptions.Exceptions.NoSourceObjectSelected

					' This reads the raw setting, not the bShowDialog property. Without a dialog
					' the last used file is cleared first, so the task below receives an empty
					' file name.
					If Not Me.Settings.bShowdialog Then
						py.LastUsedPyrFile = ""
					End If

					Select Case Me.PyrTask
						Case Py.PyrTask.Backup,
							Py.PyrTask.Restore,
							Py.PyrTask.Delete,
							Py.PyrTask.Print,
							Py.PyrTask.Backup_inclCalTab,
							Py.PyrTask.Restore_inclCalTab
							Result = py.RunPyrTask(
								Me.PyrTask,
								py.LastUsedPyrFile,
								Me.Settings.bShowdialog, True, _autoresetevent
							)
						' Each Auto variant calls its own Py method with the same file, dialog
						' flag and event arguments.
						Case Py.PyrTask.Restore_Auto
							Result = py.LoadPyrAuto(py.LastUsedPyrFile, Me.Settings.bShowdialog, True, _autoresetevent)
						Case Py.PyrTask.Backup_Auto
							Result = py.SavePyrAuto(py.LastUsedPyrFile, Me.Settings.bShowdialog, True, _autoresetevent)
						Case Py.PyrTask.Delete_Auto
							Result = py.DeletePyrAuto(py.LastUsedPyrFile, Me.Settings.bShowdialog, True, _autoresetevent)
						Case Py.PyrTask.Print_Auto
							Result = py.PrintPyrAuto(py.LastUsedPyrFile, Me.Settings.bShowdialog, True, _autoresetevent)
					End Select
			End Select
			' Tasks matched by no case, such as Print_inclCalTab, return None.
			Return Result
		End Function
		Protected Overrides ReadOnly Property IsEnabled As Boolean
			Get
				If Me.Presentation Is Nothing Then Return False
				Return Me.Presentation.IsVisibleForPyr
			End Get
		End Property
		Private Sub DevicePyrTaskButton_PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
			Select Case e.EventName
				Case EventName.FileStreamSaving, EventName.FileStreamLoading
					' Load and save requests run on the raising thread because they only touch
					' settings.
					Me.OnFileStreaming(e)

					'--- possible reasons to call RefreshButtonText
				Case EventName.LoadOrSavingBegin, _
					EventName.FileStreamLoadingBegin, _
					EventName.PrintingBegin, _
					EventName.PrintingEnd, _
					EventName.PropertyChanged, _
					EventName.FileStreamLoadingEnd, _
					EventName.LoadingOrSavingEnd
					If Me.InvokeRequired Then
						' Repainting must happen on the UI thread; without a handle Invoke is
						' impossible, so the refresh is dropped.
						If Me.IsHandleCreated Then
							Me.Invoke(New ThreadStart(AddressOf RefreshButtonText))
						End If
					Else
						RefreshButtonText()
					End If
			End Select
		End Sub
		Private Sub RefreshButtonText()
			' Only a composed caption depends on the presentation's state, so a user-set text
			' needs no repaint.
			If Not bUserTextEnabled Then
				Me.Invalidate()
			End If
		End Sub
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public Overloads Overrides Property Text() As String
			Get
				' While the setter writes MyBase.Text, reads return the raw base value, so code
				' raised by that write does not see a composed caption.
				If _bchangingtext Then Return MyBase.Text
				If Not bUserTextEnabled Then
					' An unmapped task shows a diagnostic caption that names the control and the
					' task value.
					If Me.PyrTask = Py.PyrTask.Unknown Then
						Return String.Format("{0}.Settings.PyrTask={1}", Me.Name, Me.PyrTask.ToString)
					End If

					Dim task As String = Nothing
					Dim file As String = Nothing
					Dim template As String = "{0}" & vbCrLf & "{1}"
					Dim aboutwhat As String = Nothing

					' Each task family collapses to one verb, whichever variant or collection form
					' it is.
					Select Case Me.PyrTask
						Case Py.PyrTask.Backup, _
							Py.PyrTask.Backup_inclCalTab, _
							Py.PyrTask.Backup_Auto, _
							Py.PyrTask.BackupCollection
							task = "Backup"
						Case Py.PyrTask.Restore, _
							Py.PyrTask.Restore_inclCalTab, _
							Py.PyrTask.Restore_Auto, _
							Py.PyrTask.RestoreCollection
							task = "Restore"
						Case Py.PyrTask.Print, _
							Py.PyrTask.Print_inclCalTab, _
							Py.PyrTask.Print_Auto, _
							Py.PyrTask.PrintCollection, _
							Py.PyrTask.Show_NoPyr_PrintCollection
							task = "Print"
						Case Py.PyrTask.Delete, _
							Py.PyrTask.Delete_inclCalTab, _
							Py.PyrTask.Delete_Auto, _
							Py.PyrTask.DeleteCollection, _
							Py.PyrTask.Show_NoPyr_DeleteCollection
							task = "Delete"
						Case Py.PyrTask.Unknown
							task = "??"
						Case Else
							' A task value outside these lists throws, so any new PyrTask member
							' must be added here.
							Throw New NotSupportedException
					End Select

					' bShowDialog is False for delete and print tasks, so in practice only Backup
					' gets "as" and Restore gets "from" as a third caption line.
					If Me.bShowDialog Then
						Select Case task.ToLower
							Case "backup"
								aboutwhat = "as"
							Case "restore"
								aboutwhat = "from"
							Case Else
						End Select
						template = template & vbCrLf & String.Format("{0} ...", aboutwhat)
					End If

					'--- enabled ?
					If Me.IsEnabled Then
						Select Case Me.PyrTask
							Case Py.PyrTask.BackupCollection, _
								Py.PyrTask.RestoreCollection, _
								Py.PyrTask.DeleteCollection, _
								Py.PyrTask.PrintCollection
								If Me.Presentation.PresentedObjectIsDeviceCollection Then
									file = Me.Presentation.DeviceCollection.ToString
								End If
							Case Else
								If Me.Presentation.PresentedSourceObject IsNot Nothing Then
									file = Me.Presentation.PresentedSourceObject.ToString
								End If
						End Select
					End If
					' For example, Restore with a dialog and a source Py whose ToString is "P1"
					' gives "Restore", "P1" and "from ..." on three lines. With no object it gives
					' "Restore from ...", and without a dialog just "Restore".
					If file Is Nothing Then
						If Me.bShowDialog Then
							Return String.Format("{0} {1} ...", task, aboutwhat)
						Else
							Return String.Format("{0}", task)
						End If
					Else
						Return String.Format(template, task, file)
					End If
				Else
					Return MyBase.Text
				End If
			End Get
			Set(value As String)
				'--- prevent recursion ... ;-()
				If value IsNot Nothing AndAlso value.ToLower.StartsWith(Me.GetType.Name.ToLower) Then
					Return
				End If
				If MyBase.Text <> value Then
					' The flag is cleared in Finally, so a throwing base setter cannot leave the
					' getter stuck returning raw text.
					Try
						_bchangingtext = True
						MyBase.Text = value
					Finally
						_bchangingtext = False
					End Try
				End If
			End Set
		End Property
		Protected Overrides Sub OnTextChanged(e As EventArgs)
			MyBase.OnTextChanged(e)
		End Sub
		Public ReadOnly Property bUserTextEnabled() As Boolean
			<DebuggerNonUserCode()> _
			Get
				' Any non-empty base text counts as user text and turns off the composed caption.
				If String.IsNullOrEmpty(MyBase.Text) Then Return False
				Return True
			End Get
		End Property

		Protected ReadOnly Property PyrTask() As Py.PyrTask
			<DebuggerNonUserCode()> _
			Get
				' With nothing presented, only the backup and restore Show_NoPyr tasks map to
				' their collection task; the delete and print ones are returned unchanged.
				If Me.PresentedObject Is Nothing Then
					Select Case Me.Settings.PyrTask
						Case Py.PyrTask.Show_NoPyr_BackupCollection
							Return Py.PyrTask.BackupCollection
						Case Py.PyrTask.Show_NoPyr_RestoreCollection
							Return Py.PyrTask.RestoreCollection
					End Select
				Else
					' Show_NoPyr tasks become their collection task when a selected device
					' collection is presented, and the matching Auto task for any other presented
					' object.
					Select Case Me.Settings.PyrTask
						Case Py.PyrTask.Show_NoPyr_BackupCollection, _
							Py.PyrTask.Show_NoPyr_RestoreCollection, _
							Py.PyrTask.Show_NoPyr_DeleteCollection, _
							Py.PyrTask.Show_NoPyr_PrintCollection
							If Me.Presentation.PresentedObjectIsDeviceCollection Then
								If Me.Presentation.PresentedDeviceCollection.Selected Then
									Select Case Me.Settings.PyrTask
										Case Py.PyrTask.Show_NoPyr_BackupCollection
											Return Py.PyrTask.BackupCollection
										Case Py.PyrTask.Show_NoPyr_RestoreCollection
											Return Py.PyrTask.RestoreCollection
										Case Py.PyrTask.Show_NoPyr_DeleteCollection
											Return Py.PyrTask.DeleteCollection
										Case Py.PyrTask.Show_NoPyr_PrintCollection
											Return Py.PyrTask.PrintCollection
									End Select
								End If
							End If

							Select Case Me.Settings.PyrTask
								Case Py.PyrTask.Show_NoPyr_BackupCollection
									Return Py.PyrTask.Backup_Auto
								Case Py.PyrTask.Show_NoPyr_RestoreCollection
									Return Py.PyrTask.Restore_Auto
								Case Py.PyrTask.Show_NoPyr_DeleteCollection
									Return Py.PyrTask.Delete_Auto
								Case Py.PyrTask.Show_NoPyr_PrintCollection
									Return Py.PyrTask.Print_Auto
							End Select
					End Select
				End If
				Return Me.Settings.PyrTask
			End Get
		End Property
		Public Property bShowDialog() As Boolean
			Get
				' No dialog is offered for collection or Show_NoPyr tasks while a selected
				' collection is presented.
				If Me.Presentation Is Nothing Then Return False
				If Me.Settings Is Nothing Then Return False
				If Me.Presentation.PresentedObjectIsDeviceCollection Then
					If Me.Presentation.PresentedDeviceCollection.Selected Then
						If Me.Presentation.PresentedObjectIsDeviceCollection Then
							If Me.Presentation.PresentedDeviceCollection.Selected Then
								Select Case Me.Settings.PyrTask
									Case Py.PyrTask.BackupCollection, _
										Py.PyrTask.RestoreCollection, _
										Py.PyrTask.DeleteCollection, _
										Py.PyrTask.PrintCollection
										Return False
								End Select
							End If
							Select Case Me.Settings.PyrTask
								Case Py.PyrTask.Show_NoPyr_BackupCollection, _
									Py.PyrTask.Show_NoPyr_RestoreCollection, _
									Py.PyrTask.Show_NoPyr_DeleteCollection, _
									Py.PyrTask.Show_NoPyr_PrintCollection
									Return False
							End Select
						End If
					End If
				End If


				' The mapped task is tested, so Show_NoPyr_DeleteCollection turned into
				' Delete_Auto also gives False.
				If Me.PyrTask.ToString.ToLower.StartsWith("delete") OrElse _
					Me.PyrTask.ToString.ToLower.StartsWith("print") Then
					Return False
				End If
				Return Me.Settings.bShowdialog
			End Get
			Set(value As Boolean)
				' The setter ignores the value under the same conditions in which the getter
				' forces False, so the stored flag only changes where it can take effect.
				If Me.Presentation Is Nothing Then Return
				If Me.Settings Is Nothing Then Return
				If Me.Presentation.PresentedObjectIsDeviceCollection Then
					If Me.Presentation.PresentedDeviceCollection.Selected Then
						If Me.Presentation.PresentedObjectIsDeviceCollection Then
							If Me.Presentation.PresentedDeviceCollection.Selected Then
								Select Case Me.Settings.PyrTask
									Case Py.PyrTask.BackupCollection, _
										Py.PyrTask.RestoreCollection, _
										Py.PyrTask.DeleteCollection, _
										Py.PyrTask.PrintCollection
										Return
								End Select
							End If
							Select Case Me.Settings.PyrTask
								Case Py.PyrTask.Show_NoPyr_BackupCollection, _
									Py.PyrTask.Show_NoPyr_RestoreCollection, _
									Py.PyrTask.Show_NoPyr_DeleteCollection, _
									Py.PyrTask.Show_NoPyr_PrintCollection
									Return
							End Select
						End If
					End If
				End If

				If Me.PyrTask.ToString.ToLower.StartsWith("delete") OrElse _
					Me.PyrTask.ToString.ToLower.StartsWith("print") Then
					Return
				End If

				Me.Settings.bShowdialog = value
			End Set
		End Property
	End Class
End Namespace
