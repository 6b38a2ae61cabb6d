' Coordinates a document's new, open, save, close, print, preview and clipboard commands for a
' host application, asking the user through standard dialogs and leaving the real work to handlers
' of its events. Requests flow from the public methods through openFilecore or saveFilecore into
' filecore, which raises _FileLoad or _FileSave and records the resulting file name in the shared
' FileManagerData. Each event is raised through a private wrapper that sets _raisingEvent for the
' duration, then through an overridable On method that turns the event arguments into the result.
' Printing and preview draw, one per page, the bitmaps that a _FilePrintBegin handler supplies.
' Shared PrintFile and PreviewFile overloads reuse one lazily created instance for callers that
' already hold images.
Imports System.Threading
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
	<DebuggerDisplay("{ToString}")> _
	Public Class FileManager
		Implements IFileManager

		''' <summary>
		''' Holds the current file name, the dirty flag, the dialog settings and the last-used file
		''' list; every file operation reads or updates it, and ToString and the debugger display
		''' show its ToString.
		''' </summary>
		Friend WithEvents _FileManagerData As FileManagerData

		Public Sub New()
			' All three FileManagerData arguments are Nothing, so a default instance starts with
			' no preset file, dialog or list data.
			Me.New(New FileManagerData(Nothing, Nothing, Nothing))
		End Sub

		Public Sub New(ByVal managerData As FileManagerData)
			Me._FileManagerData = managerData
			' Lets _LUFAddingFile handlers veto a file before FileManagerData adds it to the
			' last-used list; the Boolean from onLUFAddingFileMethod is the answer.
			AddHandler Me._FileManagerData._AddingFileToLastUsedFiles, AddressOf Me.onLUFAddingFileMethod
			' The print objects must exist before any print or preview call, since printcore and
			' PreviewFile use them.
			Me.ctrPrintFile()
			' Fills the localized message fields through FileManager__LanguageChanged; until this
			' runs they are Nothing, and checkDirty and showFileDialog would show empty text.
			Me.PerformLanguageChanged()
		End Sub

#Region "INTERFACE IDisposable"
		''' <summary>
		''' True while one of the event wrappers below is running and reset in their Finally blocks;
		''' RaisingEvent exposes it.
		''' </summary>
		Friend _raisingEvent As Boolean
		Private _IsDisposed As Boolean
		Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
			Get
				Return _IsDisposed
			End Get
		End Property

		''' <summary>
		''' Print objects are disposed one by one with their exceptions ignored, so a failure in one
		''' does not stop the others; the flag is set after the check, so later calls do nothing.
		''' </summary>
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			If Not Me._IsDisposed Then
				If disposing Then

					If Not Me._PrintDocument Is Nothing Then
						Try : Me._PrintDocument.Dispose() : Catch ExceptIgnore As Exception : End Try
					End If
					If Not Me._PrintPreviewDialog Is Nothing Then
						Try : Me._PrintPreviewDialog.Dispose() : Catch ExceptIgnore As Exception : End Try
					End If
					If Not Me._PrintDialog Is Nothing Then
						Try : Me._PrintDialog.Dispose() : Catch ExceptIgnore As Exception : End Try
					End If

					Me._PrintDialog = Nothing
					Me._PrintDocument = Nothing
					Me._PrintPreviewDialog = Nothing

				End If
			End If
			Me._IsDisposed = True
		End Sub

		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			' Only this explicit path passes disposing=True.
			GC.SuppressFinalize(Me)
		End Sub
#End Region

#Region "INTERFACE IFileManager"
		Public ReadOnly Property FileManagerData As FileManagerData Implements IFileManager.FileManagerData
			Get
				Return Me._FileManagerData
			End Get
		End Property

		Public ReadOnly Property RaisingEvent As Boolean Implements IFileManager.RaisingEvent
			Get
				Return _raisingEvent
			End Get
		End Property

		Public Overrides Function ToString() As String
			' After disposal the debugger display and ToString show an empty string instead of
			' reaching into FileManagerData.
			If Me.IsDisposed Then Return ""
			Return Me.FileManagerData.ToString
		End Function

#Region "NEW FILE"
		''' <summary>
		''' Ok means the caller may discard or replace the document: it is not dirty, the user chose
		''' No, or the chosen save returned Ok. Cancel gives UserCanceled, and a save that fails
		''' throws out of here.
		''' </summary>
		Private Function checkDirty(Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult
			If Not Me.FileManagerData.Dirty Then Return FileRequestResult.Ok

			' The box has no owner window; the owner argument only reaches the save dialog if Yes
			' is chosen.
			Select Case MessageBox.Show(Me._msgSaveChanges, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
				Case DialogResult.Yes : Return Me.SaveFile(owner)
				Case DialogResult.No : Return FileRequestResult.Ok
				Case DialogResult.Cancel : Return FileRequestResult.UserCanceled
				Case Else : Throw New NotImplementedException("Unknown user action")
			End Select
		End Function
#End Region

#Region "SHOWFILEDIALOG"
		''' <summary>
		''' Returns the chosen full paths, or an empty array when the user cancels, which callers
		''' turn into UserCanceled. coreName must contain the SAVE or the OPEN bit; if both are set,
		''' the OPEN checks come later and win.
		''' </summary>
		Private Function showFileDialog(ByVal coreName As FilecoreName) As String()
			Using dlgSave As New SaveFileDialog
				Using dlgOpen As New OpenFileDialog
					Dim dlg As FileDialog = Nothing
					Dim fddata As FileDialogData = Nothing
					Dim currentFile As FileData = Me.FileManagerData.FileData

					' Both dialogs are created by the Using blocks, but only the one picked here
					' is shown; the other is disposed unused.
					If (coreName And FilecoreName.SAVE) <> 0 Then dlg = dlgSave
					If (coreName And FilecoreName.OPEN) <> 0 Then dlg = dlgOpen
					If (coreName And FilecoreName.SAVE) <> 0 Then fddata = Me.FileManagerData.SaveDialogData
					If (coreName And FilecoreName.OPEN) <> 0 Then fddata = Me.FileManagerData.OpenDialogData
					' A missing or nonexistent initial directory falls back to the process's
					' current directory.
					If IO.Directory.Exists(fddata.InitialDirectory) Then
						dlg.InitialDirectory = fddata.InitialDirectory
					Else
						dlg.InitialDirectory = FileSystem.CurDir
					End If
					If String.IsNullOrEmpty(fddata.Filter) Then
						' With no filter configured the dialog offers only the localized "All
						' Files|*.*" entry.
						dlg.Filter = String.Format("{0}|*.*", Me._msgAllFiles)
						dlg.FilterIndex = 0
					Else
						dlg.Filter = fddata.Filter
						dlg.FilterIndex = fddata.FilterIndex
					End If
					If (coreName And FilecoreName.SAVE) <> 0 Then
						' A plain save with a known current file proposes only its short name, for
						' example "report.dat" from a full path ending in that name; otherwise the
						' configured default short name is proposed, or the localized "File" when
						' none is set.
						If (coreName And FilecoreName.SAVEAS) = 0 AndAlso Not String.IsNullOrEmpty(currentFile.FullFileName) Then
							'set filename
							dlg.FileName = IO.Path.GetFileName(currentFile.FullFileName)
						Else
							'SAVE NOT FULLY CLEAR
							If String.IsNullOrEmpty(CType(fddata, SaveFileDialogData).DefaultSaveShortFilename) Then
								dlg.FileName = Me._msgFile
							Else
								dlg.FileName = CType(fddata, SaveFileDialogData).DefaultSaveShortFilename
							End If
						End If
					ElseIf (coreName And FilecoreName.OPEN) <> 0 Then

					End If

					If (coreName And FilecoreName.OPEN) <> 0 Then
						' Only open dialogs have Multiselect; when it is on, several paths can
						' come back and openFilecore handles each of them.
						CType(dlg, OpenFileDialog).Multiselect = CType(fddata, OpenFileDialogData).Multiselect
					End If
					If String.IsNullOrEmpty(fddata.Title) Then
						'do not change the title
					Else
						dlg.Title = fddata.Title
					End If

					If fddata.Owner Is Nothing Then
						If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
							Return New String() {}
						End If
					ElseIf dlg.ShowDialog(fddata.Owner) <> Windows.Forms.DialogResult.OK Then
						Return New String() {}
					End If
					' The chosen filter index is written back, so the next dialog of the same kind
					' opens on the same filter.
					fddata.FilterIndex = dlg.FilterIndex

					Return dlg.FileNames
				End Using 'OPEN
			End Using 'SAVE
		End Function
#End Region

		''' <summary>
		''' Runs one open or save of a single file through its event and keeps FileManagerData
		''' consistent with the outcome: success stores the path as the current file, while a cancel
		''' leaves it unchanged.
		''' </summary>
		Private Function filecore(ByVal coreName As FilecoreName, ByVal fullFilename As String) As FileRequestResult
			' The same arguments object goes to the handler and is then read back for Cancel, so a
			' handler cancels by setting e.Cancel.
			Dim ea As New FileCancelEventArgs(fullFilename)
			Dim result As FileRequestResult
			' The handler's exception is held instead of propagating at once, so the Cancel check
			' and the last-used cleanup can run first.
			Dim caughtException As Exception = Nothing

			Try
				If (coreName = FilecoreName.SAVE) Then result = Me.onFileSaveMethod(ea)
				If (coreName = FilecoreName.OPEN) Then result = Me.onFileLoadMethod(ea)
			Catch ex As Exception
				caughtException = ex
			End Try
			' Cancel is checked before the exception, so a handler that both sets Cancel and
			' throws yields UserCanceled and its exception is dropped.
			If ea.Cancel Then
				result = FileRequestResult.UserCanceled
			ElseIf caughtException Is Nothing Then
				'Set filename
				Me.FileManagerData.SetFullFileName(fullFilename)
			Else
				'Error occured
				If (coreName = FilecoreName.OPEN) AndAlso Me.FileManagerData.LastUsedFilesData.LastUsedFiles.Contains(fullFilename) Then
					'if the file fails to load than remove from lastuse
					If Me.onLUFRemovingFileMethod(New FileCancelEventArgs(fullFilename)) Then
						' A file that failed to open leaves the last-used list unless a
						' _LUFRemovingFile handler cancels the removal.
						Me.FileManagerData.RemoveFileFromLastUsedFiles(fullFilename)
					End If
				End If
				If (Not caughtException Is Nothing) Then
					If (coreName = FilecoreName.SAVE) Then
						If TypeOf caughtException Is ExFileSaveException Then
							' Exceptions already of the save or open type keep their own message;
							' any other exception is wrapped with the localized failure text and
							' the path, for example "File save failed C:\a.dat".
							Throw caughtException
						End If
						Throw New ExFileSaveException(String.Format("{0} {1}", Me._msgFileSaveFailed, fullFilename), caughtException)
					ElseIf (coreName = FilecoreName.OPEN) Then
						If TypeOf caughtException Is ExFileOpenException Then
							Throw caughtException
						End If
						Throw New ExFileOpenException(String.Format("{0} {1}", Me._msgFileOpenFailed, fullFilename), caughtException)
					End If
				End If
			End If

			Return result
		End Function

#Region "OPEN FILE"
		''' <param name="fullFilename">FULL PATH</param>
		Public Function OpenFile(ByVal fullFilename As String, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.OpenFile
			' A non-empty path opens directly with no dialog; an empty one falls through to the
			' open dialog.
			Return Me.openFilecore(fullFilename, checkDirty, False)
		End Function

		Public Function OpenFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.OpenFile
			With Me.FileManagerData.OpenDialogData
				.SetOwner(owner)
			End With

			' The owner is stored in OpenDialogData, so it also applies to later open dialogs
			' until it is set again.
			Return Me.openFilecore("", checkDirty, False)
		End Function

		''' <summary>
		''' Filter and index stay in OpenDialogData for later open dialogs as well.
		''' </summary>
		Public Function OpenFile(ByVal filter As String, ByVal filterIndex As UInt32, Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.OpenFile
			With Me.FileManagerData.OpenDialogData
				.SetFilter(filter)
				.SetFilterIndex(filterIndex)
				.SetOwner(owner)
			End With

			Return Me.openFilecore("", checkDirty, False)
		End Function
#End Region

#Region "OPEN FILE ASYNC"
		''' <summary>
		''' Returns as soon as the work is queued; the outcome reaches the caller only through the
		''' _FileLoad and _AsyncError events.
		''' </summary>
		Public Function OpenFileAsync(Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.OpenFileAsync
			Return Me.openFilecore("", checkDirty, True)
		End Function

		''' <param name="fullFilename">FULL PATH</param>
		Public Function OpenFileAsync(ByVal fullFilename As String, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.OpenFileAsync
			Return Me.openFilecore(fullFilename, checkDirty, True)
		End Function

#End Region

#Region "OPEN FILECORE"
		''' <summary>
		''' The dialog runs before the dirty check, so the user picks the file first and is asked
		''' about unsaved changes only if a file was chosen. Any result from checkDirty other than
		''' Ok counts as a cancel.
		''' </summary>
		Private Function openFilecore(ByVal fullFilename As String, ByVal checkDirty As Boolean, ByVal [async] As Boolean) As FileRequestResult
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If

			Dim fullFilenames As String() = New String() {fullFilename}

			If String.IsNullOrEmpty(fullFilename) Then
				fullFilenames = Me.showFileDialog(FilecoreName.OPEN)
				If fullFilenames.Length = 0 Then Return FileRequestResult.UserCanceled
			End If

			If checkDirty Then
				If Me.checkDirty(Me.FileManagerData.OpenDialogData.Owner) <> FileRequestResult.Ok Then
					Return FileRequestResult.UserCanceled
				End If
			End If

			For Each fileNameToOpen As String In fullFilenames
				If [async] Then
					' Each chosen file is opened on its own thread-pool thread, so _FileLoad
					' handlers run off the calling thread and several files may load at the same
					' time.
					ThreadPool.QueueUserWorkItem(AddressOf Me.openFileAsyncThreadMethod, fileNameToOpen)
				Else
					' The Return inside the loop means a synchronous call opens only the first
					' name and hands back its result.
					Return Me.openFilecore(fileNameToOpen)
				End If
			Next

			Return FileRequestResult.Ok
		End Function

		''' <summary>
		''' Exceptions cannot travel back to the caller from a pool thread, so they are first
		''' offered to _AsyncError handlers; unhandled ones go to Basics.HandleException.
		''' </summary>
		Private Sub openFileAsyncThreadMethod(ByVal fullFilename As String)
			Try
				Me.openFilecore(fullFilename)
			Catch ex As Exception
				If Me.onFileAsyncErrorMethod(New FileErrorEventArgs(fullFilename, ex, False)) Then
					'Error handled
				Else
					'Error not handled
					Basics.HandleException(Me, ex)
				End If
			End Try
		End Sub

		Private Function openFilecore(ByVal fullfilename As String) As FileRequestResult
			Return Me.filecore(FilecoreName.OPEN, fullfilename)
		End Function
#End Region

#Region "OPEN EVENT"
		''' <summary>
		''' This wrapper and the others below mark the raise in _raisingEvent; the Finally clears
		''' the flag even when a handler throws.
		''' </summary>
		Private Function onFileLoadMethod(ByVal e As FileCancelEventArgs) As FileRequestResult
			Me._raisingEvent = True
			Try
				Return Me.OnFileLoad(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileLoad(ByVal e As FileCancelEventArgs) As FileRequestResult
			RaiseEvent _FileLoad(Me, e)
			' VB turns True into -1 and False into 0, so a load that is not canceled returns the
			' enum value -1 and a canceled one returns 0.
			Return CInt(Not e.Cancel)
		End Function
		Public Event _FileLoad(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._FileLoad
#End Region

#Region "LastUsedFiles.AllEvents"
		Private Function onLUFAddingFileMethod(ByVal e As FileCancelEventArgs) As Boolean
			Me._raisingEvent = True
			Try
				Return Me.OnLUFAddingFile(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		''' <summary>
		''' Returning False tells FileManagerData not to add the file to the last-used list.
		''' </summary>
		Protected Overridable Function OnLUFAddingFile(ByVal e As FileCancelEventArgs) As Boolean
			RaiseEvent _LUFAddingFile(Me, e)
			Return Not e.Cancel
		End Function
		Public Event _LUFAddingFile(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._LUFAddingFile

		Private Function onLUFRemovingFileMethod(ByVal e As FileCancelEventArgs) As Boolean
			Me._raisingEvent = True
			Try
				Return Me.OnLUFRemovingFile(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		''' <summary>
		''' Returning False keeps a file that failed to open in the last-used list.
		''' </summary>
		Protected Overridable Function OnLUFRemovingFile(ByVal e As FileCancelEventArgs) As Boolean
			RaiseEvent _LUFRemovingFile(Me, e)
			Return Not e.Cancel
		End Function
		Public Event _LUFRemovingFile(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._LUFRemovingFile
#End Region
#End Region

#Region "SAVE FILE"

		''' <summary>
		''' The path must be given; unlike the overload below, an empty name throws instead of
		''' opening a dialog.
		''' </summary>
		Public Function SaveFile(ByVal fullFilename As String) As FileRequestResult Implements IFileManager.SaveFile
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			If String.IsNullOrEmpty(fullFilename) Then
				Throw New ExNullParamException("fullFilename")
			End If

			Return Me.saveFilecore(SaveFileType.Save, fullFilename)
		End Function

		Public Function SaveFile(Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult Implements IFileManager.SaveFile
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			With Me.FileManagerData.SaveDialogData
				.SetOwner(owner)
			End With

			' With no current file name, saveFilecore turns this into a Save As with a dialog.
			Return Me.saveFilecore(SaveFileType.Save, Me.FileManagerData.FullFileName)
		End Function

		Public Function SaveFileAs(ByVal defaultSaveShortFilename As String, Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult Implements IFileManager.SaveFileAs
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			With Me.FileManagerData.SaveDialogData
				' The default short name and the settings below stay in SaveDialogData for later
				' save dialogs.
				.SetDefaultSaveFilename(defaultSaveShortFilename)
				.SetOwner(owner)
			End With

			Return Me.saveFilecore(SaveFileType.SaveAs, "")
		End Function

		Public Function SaveFileAs(ByVal defaultSaveShortFilename As String, ByVal filter As String, Optional ByVal filterIndex As UInt32 = 0, Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult Implements IFileManager.SaveFileAs
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			With Me.FileManagerData.SaveDialogData
				.SetDefaultSaveFilename(defaultSaveShortFilename)
				.SetFilter(filter)
				.SetFilterIndex(filterIndex)
				.SetOwner(owner)
			End With

			Return Me.saveFilecore(SaveFileType.SaveAs, "")
		End Function

		Public Function SaveFileAs(Optional ByVal owner As IWin32Window = Nothing) As FileRequestResult Implements IFileManager.SaveFileAs
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			With Me.FileManagerData.SaveDialogData
				.SetOwner(owner)
			End With

			Return Me.saveFilecore(SaveFileType.SaveAs, "")
		End Function

		''' <summary>
		''' Save writes to the given name without a dialog; Save As asks for one and saves to the
		''' first path returned. For example, Save with an empty current name and an empty argument
		''' becomes Save As.
		''' </summary>
		Private Function saveFilecore(ByVal saveType As SaveFileType, ByVal save_fullFilename As String) As FileRequestResult
			Dim result As FileRequestResult
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If
			' Both names must be empty before the dialog is forced; an explicit name is enough for
			' a direct save.
			If saveType = DALDATOR.Core.Enums.SaveFileType.Save AndAlso String.IsNullOrEmpty(Me.FileManagerData.FullFileName) AndAlso String.IsNullOrEmpty(save_fullFilename) Then
				saveType = SaveFileType.SaveAs
			End If
			Try
				Select Case saveType
					Case SaveFileType.Save
						result = Me.filecore(FilecoreName.SAVE, save_fullFilename)
					Case SaveFileType.SaveAs
						' showFileDialog receives only the SAVE bit, so even a Save As proposes
						' the current file's short name when there is one.
						Dim fullFilename As String() = Me.showFileDialog(FilecoreName.SAVE)
						If fullFilename.Length = 0 Then Return FileRequestResult.UserCanceled
						result = Me.filecore(FilecoreName.SAVE, fullFilename(0))
						save_fullFilename = fullFilename(0)
				End Select
			Finally
			End Try
			Return result
		End Function

		Private Function onFileSaveMethod(ByVal e As FileCancelEventArgs) As FileRequestResult
			Me._raisingEvent = True
			Try
				Return Me.OnFileSave(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileSave(ByVal e As FileCancelEventArgs) As FileRequestResult
			RaiseEvent _FileSave(Me, e)
			' Same -1 or 0 conversion as OnFileLoad.
			Return CInt(Not e.Cancel)
		End Function
		Public Event _FileSave(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._FileSave
#End Region

#Region "CLOSE FILE"
		''' <summary>
		''' Only an explicit UserCanceled from checkDirty stops the close; a failing save throws out
		''' of checkDirty instead.
		''' </summary>
		Public Function CloseFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.CloseFile
			If checkDirty Then
				If Me.checkDirty(owner) = FileRequestResult.UserCanceled Then
					Return FileRequestResult.UserCanceled
				End If
			End If

			' The handler gets the name of the file being closed; the stored name is cleared only
			' after no handler canceled.
			If Me.onFileCloseMethod(New FileCancelEventArgs(Me.FileManagerData.FullFileName)) = FileRequestResult.UserCanceled Then
				Return FileRequestResult.UserCanceled
			Else
				Me.FileManagerData.SetFullFileName("")
				Return FileRequestResult.Ok
			End If
		End Function

		Private Function onFileCloseMethod(ByVal e As FileCancelEventArgs) As FileRequestResult
			Me._raisingEvent = True
			Try
				Return Me.OnFileClose(e)
			Catch ex As Exception
				Throw ex
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileClose(ByVal e As FileCancelEventArgs) As FileRequestResult
			RaiseEvent _FileClose(Me, e)
			' Same -1 or 0 conversion as OnFileLoad.
			Return CInt(Not e.Cancel)
		End Function
		Public Event _FileClose(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._FileClose
#End Region

#Region "AsyncError"
		''' <summary>
		''' True means a handler dealt with the async error and it goes no further.
		''' </summary>
		Friend Function onFileAsyncErrorMethod(ByVal e As FileErrorEventArgs) As Boolean
			Me._raisingEvent = True
			Try
				Return Me.OnFileAsyncError(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileAsyncError(ByVal e As FileErrorEventArgs) As Boolean
			RaiseEvent _FileAsyncError(Me, e)
			Return e.Handled
		End Function
		''' <summary>
		''' Declared Private, so handlers can attach only through IFileManager._AsyncError.
		''' </summary>
		Private Event _FileAsyncError(ByVal sender As Object, ByVal e As FileErrorEventArgs) Implements IFileManager._AsyncError
#End Region

#Region "HANDLE LANGUAGE CHANGED"
		''' <summary>
		''' Resets every message to its English default before translating, so setting the language
		''' back to Nothing restores English. Each Get falls back to the current default when a key
		''' is missing, and " ?" is added after translating, giving "Save changes ?" by default.
		''' </summary>
		Private Sub FileManager__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles Me._LanguageChanged
			Me._msgSaveChanges = "Save changes"
			Me._msgFileSaveFailed = "File save failed"
			Me._msgFileOpenFailed = "File open failed"
			Me._msgFile = "File"
			Me._msgAllFiles = "All Files"
			If Not e.Language Is Nothing Then
				With e.Language
					Me._msgSaveChanges = .Get(Translate.SaveChanges, Me._msgSaveChanges)
					Me._msgFileSaveFailed = .Get(Translate.FileSaveFailed, Me._msgFileSaveFailed)
					Me._msgFileOpenFailed = .Get(Translate.FileOpenFailed, Me._msgFileOpenFailed)
					Me._msgFile = .Get(Translate.File, Me._msgFile)
					Me._msgAllFiles = .Get(Translate.AllFiles, Me._msgAllFiles)
				End With
			End If
			Me._msgSaveChanges += " ?"
		End Sub
		<DebuggerStepThrough()> _
		Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
			' Raises the event again with the current language, which is how the constructor fills
			' the message fields.
			Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
		End Sub

#Region "INTERFACE ILanguageProperty"
		Private _Language As ILanguage
		Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
			' Compares references, so setting the same language object again raises nothing.
			If Me._Language Is value Then Exit Sub
			Me._Language = value
			Me.OnLanguageChanged(New LanguageChangedEventArgs(value))
		End Sub
		<DebuggerStepThrough()> _
		Protected Overridable Overloads Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
			RaiseEvent _LanguageChanged(Me, e)
		End Sub
		Public Event _LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
		Public ReadOnly Property Language As ILanguage Implements ILanguageProperty.Language
			Get
				Return Me._Language
			End Get
		End Property
#End Region
		''' <summary>
		''' Localized texts for the save prompt, failure messages, default file name and all-files
		''' filter; they are rewritten on each language change.
		''' </summary>
		Private _msgSaveChanges As String
		Private _msgFileSaveFailed As String
		Private _msgFileOpenFailed As String
		Private _msgFile As String
		Private _msgAllFiles As String
#End Region

#Region "NEW FILE"
		''' <summary>
		''' Same flow as CloseFile, but it raises _FileNew; when no handler cancels, the current
		''' file name is cleared so the next save asks for a name.
		''' </summary>
		Public Function NewFile(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal checkDirty As Boolean = True) As FileRequestResult Implements IFileManager.NewFile
			If Me.FileManagerData Is Nothing Then
				Throw New ExNullParamException("FileManagerData")
			End If

			If checkDirty Then
				If Me.checkDirty(owner) = FileRequestResult.UserCanceled Then
					Return FileRequestResult.UserCanceled
				End If
			End If
			If Me.onFilNewMethod(New FileCancelEventArgs(Me.FileManagerData.FullFileName)) = FileRequestResult.UserCanceled Then
				Return FileRequestResult.UserCanceled
			Else
				Me.FileManagerData.SetFullFileName("")
				Return FileRequestResult.Ok
			End If
		End Function

		Private Function onFilNewMethod(ByVal e As FileCancelEventArgs) As FileRequestResult
			Me._raisingEvent = True
			Try
				Return Me.OnFileNew(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileNew(ByVal e As FileCancelEventArgs) As FileRequestResult
			RaiseEvent _FileNew(Me, e)
			' Same -1 or 0 conversion as OnFileLoad.
			Return CInt(Not e.Cancel)
		End Function
		Public Event _FileNew(ByVal sender As Object, ByVal e As FileCancelEventArgs) Implements IFileManager._FileNew
#End Region

#Region "PREVIEW FILE"
		''' <summary>
		''' WithEvents lets the Handles clauses below receive the document's print events.
		''' </summary>
		Private WithEvents _PrintDialog As PrintDialog
		Private WithEvents _PrintDocument As Drawing.Printing.PrintDocument
		Private WithEvents _PrintPreviewDialog As PrintPreviewDialog

		''' <summary>
		''' Creates the print objects that printcore and PreviewFile reuse for every job, until
		''' Dispose releases them.
		''' </summary>
		Private Sub ctrPrintFile()

			Me._PrintDialog = New PrintDialog
			Me._PrintDocument = New Printing.PrintDocument
			Me._PrintPreviewDialog = New PrintPreviewDialog

		End Sub

		Public Function CopyClip() As Boolean Implements IFileManager.CopyClip
			' The picture comes from a _FileCopyClip handler through e.Image; when none is set or
			' it is empty, the clipboard is left as it was and False is returned.
			Dim clipImage As Drawing.Bitmap = Me.onFileCopyClipMethod(New FileCopyClipEventArgs)
			If BitmapEx.IsEmptyOrNull(clipImage) Then Return False
			Clipboard.SetImage(clipImage)
			Return True
		End Function

		Public Function PreviewFile() As Boolean Implements IFileManager.PreviewFile
			If Me._PrintPreviewDialog Is Nothing Then
				Throw New ExNullParamException("PrintPreviewDialog")
			End If
			If Me._PrintDocument Is Nothing Then
				Throw New ExNullParamException("PrintDocument")
			End If
			' A fresh preview window is made on each call, even if disposing the old one throws,
			' so each preview starts from an undisposed dialog.
			Try : Me._PrintPreviewDialog.Dispose() : Catch ex As Exception : Finally : Me._PrintPreviewDialog = New PrintPreviewDialog : End Try

			With Me._PrintPreviewDialog
				.Document = Me._PrintDocument
				' The preview opens as an 800 by 550 window in the top-left corner of the screen.
				.Height = 550
				.Width = 800
				.Left = 0
				.Top = 0
				Dim printController As System.Drawing.Printing.PrintController = Me._PrintDocument.PrintController
				Try
					' FilePreviewed is True only while the preview is open. BeginPrint reads it to
					' close the preview when there is nothing to print. Mono's preview leaves its own
					' PrintController on the document; the Finally gives the document's back.
					Me._printPreviewed = True
					.ShowDialog()
				Finally
					Me._printPreviewed = False
					Me._PrintDocument.PrintController = printController
				End Try
			End With
			' Raised after the modal preview has closed, whether or not anything was printed from
			' it.
			Me.onPreviewFileClosedMethod(System.EventArgs.Empty)

			Return True
		End Function

		Private _printPreviewed As Boolean
		Public ReadOnly Property FilePreviewed As Boolean Implements IFileManager.FilePreviewed
			Get
				Return Me._printPreviewed
			End Get
		End Property

#Region "INTERFACE IFileManager : FAST PRINT / PRINT"
		''' <summary>
		''' True only during FastPrint, so BeginPrint can tell handlers, through
		''' FilePrintBeginEventArgs, that no print dialog was shown.
		''' </summary>
		Private _printFast As Boolean = False
		Public Function FastPrint() As Boolean Implements IFileManager.FastPrint
			Try
				Me._printFast = True
				Return Me.printcore(True)
			Finally
				Me._printFast = False
			End Try
		End Function

		Public Function PrintFile() As Boolean Implements IFileManager.PrintFile
			Return Me.printcore(False)
		End Function

		''' <summary>
		''' Tries the extended print dialog first; any exception, including one from Print itself,
		''' leads to one retry with the older dialog style.
		''' </summary>
		Private Function printcore(ByVal isFastPrint As Boolean) As Boolean
			Try
				Return Me.printcore(isFastPrint, True)
			Catch ex As Exception
				Return Me.printcore(isFastPrint, False)
			End Try
		End Function

		Private Function printcore(ByVal isFastPrint As Boolean, ByVal useEXDialog As Boolean) As Boolean
			Me._PrintDialog.UseEXDialog = useEXDialog

			' The spooler shows the current file's full path as the job name.
			Me._PrintDocument.DocumentName = Me._FileManagerData.FullFileName
			Me._PrintDialog.AllowPrintToFile = False
			Me._PrintDialog.AllowSelection = False
			Me._PrintDialog.AllowSomePages = False
			Me._PrintDialog.AllowCurrentPage = False
			Me._PrintDialog.PrintToFile = False
			Me._PrintDialog.ShowNetwork = False
			Me._PrintDialog.Document = Me._PrintDocument

			' Fast printing skips the dialog and prints at once with the document's current
			' settings.
			If isFastPrint Then
			ElseIf (Me._PrintDialog.ShowDialog <> Windows.Forms.DialogResult.OK) Then
				Return False
			End If

			' Print runs the BeginPrint, PrintPage and EndPrint handlers below.
			Me._PrintDocument.Print()
			Return True
		End Function
#End Region

#Region "PRINT PAGES"
		''' <summary>
		''' One bitmap per printed page, supplied by the _FilePrintBegin handler at the start of
		''' each job or preview.
		''' </summary>
		Private _printImageArray As Bitmap()
		''' <summary>
		''' _printBeginning marks a BeginPrint handler in progress; _printBeginSkipped records that
		''' a nested print was canceled while it ran.
		''' </summary>
		Private _printBeginning, _printBeginSkipped As Boolean
		Private _printPageCounter As Integer
		''' <summary>
		''' Frees every page bitmap through BitmapEx.Delete and drops the array; a later job needs a
		''' new array from its BeginPrint handler.
		''' </summary>
		Public Sub ReleasePrintImageArray() Implements IFileManager.ReleasePrintImageArray
			If Me._printImageArray Is Nothing Then Exit Sub
			For i As Integer = 0 To Me._printImageArray.Length - 1
				BitmapEx.Delete(Me._printImageArray(i))
			Next
			Me._printImageArray = Nothing
		End Sub

		''' <summary>
		''' enthält Bitmaps
		''' </summary>
		Public ReadOnly Property PrintImageArray As Bitmap() Implements IFileManager.PrintImageArray
			Get
				Return Me._printImageArray
			End Get
		End Property

		''' <summary>
		''' True when at least one page image is held.
		''' </summary>
		Public ReadOnly Property PrintJobAvialable As Boolean Implements IFileManager.PrintJobAvialable
			Get
				Return Not (Me.PrintImageArray Is Nothing OrElse Me.PrintImageArray.Length <= 0)
			End Get
		End Property

		Private Sub _PrintDocumentObj_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _PrintDocument.BeginPrint
			' Mono's preview prints again when it repaints while a handler shows a dialog (the comment
			' question): that print is skipped, and the preview is laid out anew from this one.
			If Me._printBeginning Then e.Cancel = True : Me._printBeginSkipped = True : Return
			' Each job, and each preview layout, starts numbering pages from zero.
			Me._printPageCounter = 0
			Dim ea As New FilePrintBeginEventArgs(Me._PrintDialog, Me._PrintDocument, Me._printFast, Me._printPreviewed, e.PrintAction)
			Me._printBeginning = True
			Try
				Me._printImageArray = Me.onFilePrintBeginMethod(ea)
			Finally
				Me._printBeginning = False
			End Try
			' When a nested print was skipped, the preview is told to lay itself out again now
			' that the page images are set.
			If Me._printBeginSkipped Then Me._printBeginSkipped = False : Me._PrintPreviewDialog.PrintPreviewControl.InvalidatePreview()

			If (Me._printImageArray Is Nothing OrElse Me._printImageArray.Length <= 0) Then
				' A handler that set Cancel gets no message box; either way an empty job is
				' canceled and an open preview is closed.
				If Not ea.Cancel Then
					MsgBox("no image to print found", MsgBoxStyle.Exclamation)
				End If
				e.Cancel = True
				If Me.FilePreviewed Then
					Me._PrintPreviewDialog.Close()
				End If
			End If
		End Sub

		Private Sub _PrintDocumentObj_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles _PrintDocument.QueryPageSettings

		End Sub

		Private Sub _PrintDocumentObj_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _PrintDocument.PrintPage
			Me._printPageCounter += 1

			' Page n shows image n-1. A null entry still counts as a page and prints blank; the
			' image is drawn at its own size at the top-left of the margins.
			Dim pageImage As Bitmap = Me._printImageArray(Me._printPageCounter - 1)
			If Not (pageImage Is Nothing) Then
				e.Graphics.DrawImage(pageImage, e.MarginBounds.Location.X, e.MarginBounds.Location.Y, pageImage.Width, pageImage.Height)
			End If

			' For three images the counter goes 1, 2, 3, so pages 1 and 2 report more pages and
			' page 3 ends the job.
			e.HasMorePages = Me._printPageCounter < Me._printImageArray.Length
		End Sub

		Private Sub _PrintDocumentObj_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _PrintDocument.EndPrint
			Try
				' FilePrintEndEventArgs carries this manager, so handlers can call
				' ReleasePrintImageArray through it.
				Me.OnFilePrintEndMethod(New FilePrintEndEventArgs(Me))
			Finally
			End Try
		End Sub
#End Region

#Region "PREVIEW EVENT"
		Private Sub onPreviewFileClosedMethod(ByVal e As System.EventArgs)
			Me._raisingEvent = True
			Try
				Me.OnPreviewFileClosed(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Sub

		Protected Overridable Sub OnPreviewFileClosed(ByVal e As System.EventArgs)
			RaiseEvent _FilePreviewClosed(Me, e)
		End Sub
		Public Event _FilePreviewClosed(ByVal sender As Object, ByVal e As System.EventArgs) Implements IFileManager._FilePreviewClosed
#End Region

#End Region

#Region "COPY CLIP"
		Private Function onFileCopyClipMethod(ByVal e As FileCopyClipEventArgs) As Drawing.Bitmap
			Me._raisingEvent = True
			Try
				Return Me.OnFileCopyClip(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		Protected Overridable Function OnFileCopyClip(ByVal e As FileCopyClipEventArgs) As Drawing.Bitmap
			RaiseEvent _FileCopyClip(Me, e)
			Return e.Image
		End Function
		Public Event _FileCopyClip(ByVal sender As Object, ByVal e As FileCopyClipEventArgs) Implements IFileManager._FileCopyClip
#End Region

#Region "PRINT EVENTS"
		Private Function onFilePrintBeginMethod(ByVal e As FilePrintBeginEventArgs) As Drawing.Bitmap()
			Me._raisingEvent = True
			Try
				Return Me.OnFilePrintBegin(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Function

		''' <summary>
		''' The handler fills e.PrintImageArray; the array returned here becomes _printImageArray.
		''' </summary>
		Protected Overridable Function OnFilePrintBegin(ByVal e As FilePrintBeginEventArgs) As Drawing.Bitmap()
			RaiseEvent _FilePrintBegin(Me, e)
			If e Is Nothing Then Return Nothing
			Return e.PrintImageArray
		End Function
		Public Event _FilePrintBegin(ByVal sender As Object, ByVal e As FilePrintBeginEventArgs) Implements IFileManager._FilePrintBegin

		Private Sub OnFilePrintEndMethod(ByVal e As FilePrintEndEventArgs)
			Try
				Me._raisingEvent = True
				Me.OnFilePrintEnd(e)
			Finally
				Me._raisingEvent = False
			End Try
		End Sub

		Protected Overridable Sub OnFilePrintEnd(ByVal e As FilePrintEndEventArgs)
			RaiseEvent _FilePrintEnd(Me, e)
		End Sub
		Public Event _FilePrintEnd(ByVal sender As Object, ByVal e As FilePrintEndEventArgs) Implements IFileManager._FilePrintEnd
#End Region

#Region "SHARED PRINT CORE"
		''' <summary>
		''' One manager shared by the shared PrintFile and PreviewFile overloads; its print events
		''' are handled by the shared methods below.
		''' </summary>
		Private Shared WithEvents _sharedFileManager As IFileManager
		''' <summary>
		''' Holds the caller's images only for the length of one shared call, for the shared
		''' _FilePrintBegin handler to pass on.
		''' </summary>
		Private Shared _sharedImageArray As Bitmap()
		Private Shared _sharedReleaseImageArrayAtPrintEnd As Boolean

		Public Shared Function PreviewFile(ByVal imageArray As Bitmap()) As Boolean
			Return PreviewFile(imageArray, True)
		End Function
		Public Shared Function PreviewFile(ByVal imageArray As Bitmap(), ByVal releaseImageArrayAtPrintEnd As Boolean) As Boolean
			Return sharedFilePrintcore(imageArray, releaseImageArrayAtPrintEnd, "PreviewFile")
		End Function

		Public Shared Function PrintFile(ByVal imageArray As Bitmap()) As Boolean
			Return PrintFile(imageArray, True)
		End Function
		Public Shared Function PrintFile(ByVal imageArray As Bitmap(), ByVal releaseImageArrayAtPrintEnd As Boolean) As Boolean
			Return sharedFilePrintcore(imageArray, releaseImageArrayAtPrintEnd, "PrintFile")
		End Function

		''' <summary>
		''' The images are set before printing and cleared afterwards, so they must be used while
		''' PrintFile or PreviewFile runs. A taskName other than the two known names prints nothing
		''' and returns False.
		''' </summary>
		Private Shared Function sharedFilePrintcore(ByVal imageArray As Bitmap(), ByVal releaseImageArrayAtPrintEnd As Boolean, ByVal taskName As String) As Boolean
			If _sharedFileManager Is Nothing Then
				' Created on first use and kept for later shared calls.
				_sharedFileManager = New FileManager
			End If
			_sharedImageArray = imageArray
			Dim result As Boolean
			Select Case taskName
				Case "PrintFile" : result = _sharedFileManager.PrintFile()
				Case "PreviewFile" : result = _sharedFileManager.PreviewFile()
			End Select
			_sharedImageArray = Nothing
			Return result
		End Function

		Private Shared Sub _FileManager__FilePrintBegin(ByVal sender As Object, ByVal e As FilePrintBeginEventArgs) Handles _sharedFileManager._FilePrintBegin
			' Gives the images stored by sharedFilePrintcore to the shared manager's print job.
			e.SetPrintImageArray(_sharedImageArray)
		End Sub

		Private Shared Sub _FileManager__FilePrintEnd(ByVal sender As Object, ByVal e As FilePrintEndEventArgs) Handles _sharedFileManager._FilePrintEnd
			' e.ReleasePrintImageArray is called only when _sharedReleaseImageArrayAtPrintEnd is
			' True.
			If _sharedReleaseImageArrayAtPrintEnd Then
				e.ReleasePrintImageArray()
			End If
		End Sub
#End Region

	End Class
End Namespace
