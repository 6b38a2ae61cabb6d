' Shows the folder of the presented Py's last used pyr file as a link that opens that folder.
' Source-object events are marshalled to the UI thread and switch the text between blank, a
' loading notice and the folder path. The link is enabled only while the file still exists, and
' both properties return an empty string when there is no presentation.
Imports System.Windows.Forms
Imports DALDATOR.Framework.[Global].Enums
Imports DALDATOR.Framework.[Global].Tools.Diagnostics

Namespace DALDATOR.Devices.Forms
	Public Class DevicePyrLastUsedFileLabel
		Inherits DeviceLinkLabelBase

		Public Sub New()
			Me.New(Nothing)
		End Sub
		''' <summary>
		''' The passed Py, which is Nothing when the parameterless constructor is used, becomes the
		''' presented object of a new DevicePresentation owned by this label.
		''' </summary>
		Public Sub New(py As Py)
			MyBase.New()

			'--- change if you need another DevicePresentation
			Me.Presentation = New DevicePresentation(Me, py, Nothing)
		End Sub
		Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
			' Visibility is reported as a Boolean string, "True" whenever a presentation exists,
			' without looking at the file itself.
			value = If(Me.Presentation IsNot Nothing, Boolean.TrueString, Boolean.FalseString)
		End Sub
		Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
			If Me.InvokeRequired Then
				' Events may arrive on a worker thread, so the handler re-enters itself through
				' Invoke and Text and Enabled are only touched on the control's thread.
				Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), New Object() {e})
			Else
				Select Case e.EventName
					Case EventName.FileStreamLoadingBegin
						Me.Text = ""
					Case EventName.LoadOrSavingBegin
						Me.Text = "LOADING ..."
					Case Else
						' Any other event refreshes the path and disables the link when the file
						' is gone.
						Me.Text = Me.LastUsedPyrFileDirectory
						Me.Enabled = IO.File.Exists(Me.LastUsedPyrFile)
				End Select
			End If
		End Sub
		Private Sub DevicePyrLastUsedFileLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Me.LinkClicked
			Try
				Process.Start(Me.LastUsedPyrFileDirectory)
			Catch ex As Exception
				' Failures from opening the folder go to the presentation's exception handling
				' instead of escaping the click event.
				Me.Presentation.HandleException(ex)
			End Try
		End Sub
		Public Overridable ReadOnly Property LastUsedPyrFile As String
			Get
				If Me.Presentation Is Nothing Then Return ""
				Return Me.Presentation.LastUsedPyrFile
			End Get
		End Property
		Public Overridable ReadOnly Property LastUsedPyrFileDirectory As String
			Get
				If Presentation Is Nothing Then
					Return ""
				Else
					If IO.File.Exists(Presentation.LastUsedPyrFile) Then
						Return IO.Path.GetDirectoryName(Me.Presentation.LastUsedPyrFile)
					Else
						Return ""
					End If
				End If
			End Get
		End Property

	End Class
End Namespace
