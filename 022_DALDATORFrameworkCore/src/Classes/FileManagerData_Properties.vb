' Flat facade over the manager's parts: each Set method and property forwards to FileData, the
' recent-files data or the dialog data. Filter and start folder are written to both dialogs but
' read back from the open dialog only, so the read values differ from the save dialog's if a
' dialog object is changed directly.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
	Partial Public Class FileManagerData


#Region "Access from here or FileData/LastUsedFilesData/OpenDialogData/SaveDialogData"


		Public Sub SetDefaultSaveFilename(ByVal value As String)
			_saveDialogData.DefaultSaveShortFilename = value
		End Sub

		Public Sub SetDialogFilter(ByVal value As String)
			_openDialogData.Filter = value
			_saveDialogData.Filter = value
		End Sub

		Public Sub SetDialogIniDir(ByVal value As String)
			_openDialogData.InitialDirectory = value
			_saveDialogData.InitialDirectory = value
		End Sub

		''' <summary>
		''' Goes through FileData, so the dirty flag, dialog folders and recent-files list are
		''' updated as well.
		''' </summary>
		Public Sub SetFullFileName(ByVal value As String)
			_fileData.FullFileName = value
		End Sub

		''' <summary>
		''' Replaces the list as given, without removing duplicates or trimming to Maximum; trimming
		''' happens only on the next AddFileToLastUsedFiles.
		''' </summary>
		Public Sub SetLastUsedFiles(ByVal value As String())
			_lastUsedFilesData.LastUsedFiles.Clear()
			_lastUsedFilesData.LastUsedFiles.AddRange(value)
		End Sub

		''' <summary>
		''' Only the open dialog carries a multiselect setting.
		''' </summary>
		Public Sub SetOpenDialogMultiSelect(ByVal value As Boolean)
			_openDialogData.Multiselect = value
		End Sub

		''' <summary>
		''' A negative value makes CUInt throw OverflowException.
		''' </summary>
		Public Sub SetLastUsedFilesMaximum(ByVal value As Int32)
			_lastUsedFilesData.Maximum = CUInt(value)
		End Sub

		Public Sub SetDirty(ByVal value As Boolean)
			_fileData.Dirty = value
		End Sub


		Public Sub SetOpenDialogTitle(ByVal value As String)
			_openDialogData.Title = value
		End Sub

		Public Sub SetSaveDialogTitle(ByVal value As String)
			_saveDialogData.Title = value
		End Sub


		Public Sub RemoveFileFromLastUsedFiles(ByVal fullFilename As String)
			_lastUsedFilesData.RemoveFileFromLastUsedFiles(fullFilename)
		End Sub

		''' <summary>
		''' Moves the path straight to the front of the list without raising the cancellable adding
		''' event that setting FullFileName raises.
		''' </summary>
		Public Sub AddFileToLastUsedFiles(ByVal fullFilename As String)
			_lastUsedFilesData.AddFileToLastUsedFiles(fullFilename)
		End Sub


		''' <summary>
		''' The value is what StatusText shows while no path is set.
		''' </summary>
		Public Property DefaultSaveShortFilename() As String
			Get
				Return _saveDialogData.DefaultSaveShortFilename
			End Get
			Set(ByVal value As String)
				_saveDialogData.DefaultSaveShortFilename = value
			End Set
		End Property

		Public Property DialogFilter() As String
			Get
				Return _openDialogData.Filter
			End Get
			Set(ByVal value As String)
				_openDialogData.Filter = value
				_saveDialogData.Filter = value
			End Set
		End Property

		Public Property DialogIniDir() As String
			Get
				Return _openDialogData.InitialDirectory
			End Get
			Set(ByVal value As String)
				_openDialogData.InitialDirectory = value
				_saveDialogData.InitialDirectory = value
			End Set
		End Property

		Public Property FullFileName() As String
			Get
				Return _fileData.FullFileName
			End Get
			Set(ByVal value As String)
				_fileData.FullFileName = value
			End Set
		End Property

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property StatusText() As String
			Get
				Return _fileData.StatusText
			End Get
		End Property

		Public Property LastUsedFiles() As String()
			Get
				Return _lastUsedFilesData.LastUsedFiles.ToArray
			End Get
			Set(ByVal value As String())
			End Set
		End Property

		Public Property OpenDialogMultiSelect() As Boolean
			Get
				Return _openDialogData.Multiselect
			End Get
			Set(ByVal value As Boolean)
				_openDialogData.Multiselect = value
			End Set
		End Property

		Public Property LastUsedFilesMaximum() As Int32
			Get
				' A maximum above Int32.MaxValue makes CInt throw OverflowException.
				Return CInt(_lastUsedFilesData.Maximum)
			End Get
			Set(ByVal value As Int32)
				_lastUsedFilesData.Maximum = CUInt(value)
			End Set
		End Property

		Public Property Dirty() As Boolean
			Get
				Return _fileData.Dirty
			End Get
			Set(ByVal value As Boolean)
				' Sets the flag directly; unlike setting a path, this leaves the dialogs and
				' recent-files list untouched.
				_fileData.Dirty = value
			End Set
		End Property


		Public Property OpenDialogTitle() As String
			Get
				Return _openDialogData.Title
			End Get
			Set(ByVal value As String)
				_openDialogData.Title = value
			End Set
		End Property

		Public Property SaveDialogTitle() As String
			Get
				Return _saveDialogData.Title
			End Get
			Set(ByVal value As String)
				_saveDialogData.Title = value
			End Set
		End Property


#End Region


	End Class
End Namespace
