' Tracks the current document's path and unsaved-changes flag for a FileManagerData and builds the
' status caption from them. Setting a non-empty path points both file dialogs at the file's folder
' and, unless a handler of the manager's adding event cancels, moves the path to the top of the
' recent-files list. The owning manager must already hold its dialog and recent-files data, since
' these members reach through it.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
		Partial Public Class FileData


		Private _dirty As Boolean
		Private _fullFileName As String

		Private _fileManagerData As FileManagerData


		Public Sub SetFullFileName(ByVal value As String)
			_fullFileName = value
			' Cleared through the manager's FileData, which is this instance when the manager
			' built it, so a newly named file starts unmodified.
			_fileManagerData.FileData.SetDirty(False)
			If String.IsNullOrEmpty(value) = False Then _
			_fileManagerData.OpenDialogData.SetInitialDirectory(New IO.FileInfo(value).DirectoryName) : _
			_fileManagerData.SaveDialogData.SetInitialDirectory(New IO.FileInfo(value).DirectoryName)

			If String.IsNullOrEmpty(value) = False Then
				Dim indx As Int32 = _fileManagerData.LastUsedFilesData.LastUsedFiles.IndexOf(value)
				' A path already first in the list is left alone and the cancellable adding event
				' is not raised.
				If indx = 0 Then Exit Sub
				If _fileManagerData.OnAddingFileToLastUsedFiles(New FileCancelEventArgs(value)) Then _
					_fileManagerData.AddFileToLastUsedFiles(value)
			End If
		End Sub

		Public Sub SetDirty(ByVal value As Boolean)
			_dirty = value
		End Sub

		Public Property FullFileName() As String
			Get
				Return _fullFileName
			End Get
			Set(ByVal value As String)
				SetFullFileName(value)
			End Set
		End Property

		Public Property Dirty() As Boolean
			Get
				Return _dirty
			End Get
			Set(ByVal value As Boolean)
				SetDirty(value)
			End Set
		End Property

		Public ReadOnly Property StatusText() As String
			<System.Diagnostics.DebuggerNonUserCode()> _
			Get
				' Example: with no path and the default name New File, a dirty file reads New
				' File*; a clean file at D:\work\a.txt reads a.txt.
				Return String.Format("{0}{1}", IIf(String.IsNullOrEmpty(_fullFileName), _fileManagerData.SaveDialogData.DefaultSaveShortFilename, IO.Path.GetFileName(_fullFileName)), IIf(_dirty, "*", ""))
			End Get
		End Property


		Public Sub New(ByVal fileManagerData As FileManagerData)
			If fileManagerData Is Nothing Then Throw New ExNullParamException("fileManagerData")
			_fileManagerData = fileManagerData
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format("file={0}, dirty={1}, stausText=={2}", FullFileName, Dirty, StatusText)
		End Function

	End Class
End Namespace
