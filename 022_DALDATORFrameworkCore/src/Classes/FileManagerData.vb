' Central object for file handling: it owns the open-dialog data, save-dialog data, recent-files
' list and the FileData that tracks the current path. FileData keeps a reference back to this
' manager and, when a path is set, calls into its dialog and recent-files parts and its
' cancellable adding event. Missing parts are filled with defaults in the constructor before
' FileData is created.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
		Partial Public Class FileManagerData


		Private _fileData As FileData
		Private _lastUsedFilesData As LastUsedFilesData
		Private _openDialogData As OpenFileDialogData
		Private _saveDialogData As SaveFileDialogData


		''' <summary>
		''' Raised synchronously before FileData moves a path to the front of the recent-files list;
		''' a handler can set Cancel to keep the list unchanged.
		''' </summary>
		Friend Event _AddingFileToLastUsedFiles(ByVal e As FileCancelEventArgs)

		''' <summary>
		''' Returns True when the addition may proceed, that is when Cancel is not set after the
		''' handlers ran.
		''' </summary>
		Friend Function OnAddingFileToLastUsedFiles(ByVal e As FileCancelEventArgs) As Boolean
			RaiseEvent _AddingFileToLastUsedFiles(e)
			Return Not e.Cancel
		End Function


		Public Sub SetLastUsedFilesData(ByVal value As LastUsedFilesData)
			_lastUsedFilesData = value
		End Sub

		Public Sub SetOpenDialogData(ByVal value As OpenFileDialogData)
			_openDialogData = value
		End Sub

		Public Sub SetSaveDialogData(ByVal value As SaveFileDialogData)
			_saveDialogData = value
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public Property LastUsedFilesData() As LastUsedFilesData
			Get
				Return _lastUsedFilesData
			End Get
			Set(ByVal value As LastUsedFilesData)
				SetLastUsedFilesData(value)
			End Set
		End Property

		<System.ComponentModel.Browsable(False)> _
		Public Property OpenDialogData() As OpenFileDialogData
			Get
				Return _openDialogData
			End Get
			Set(ByVal value As OpenFileDialogData)
				SetOpenDialogData(value)
			End Set
		End Property

		<System.ComponentModel.Browsable(False)> _
		Public Property SaveDialogData() As SaveFileDialogData
			Get
				Return _saveDialogData
			End Get
			Set(ByVal value As SaveFileDialogData)
				SetSaveDialogData(value)
			End Set
		End Property

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property FileData() As FileData
			Get
				Return _fileData
			End Get
		End Property


		''' <summary>
		''' Builds open and save dialog data with the same start folder and filter and default
		''' index, title and owner; the short default name goes to the save side and the multiselect
		''' flag to the open side.
		''' </summary>
		Public Sub New(ByVal saveDialogDefaultShortFilename As String, ByVal dialogFilter As String, ByVal dialogIniDir As String, ByVal lastUsedFiles As String(), Optional ByVal openDialogMultiSelect As Boolean = False, Optional ByVal lastUsedFilesMaximum As UInt32 = 20)
			MyClass.New(New OpenFileDialogData(dialogIniDir, dialogFilter, Nothing, Nothing, Nothing, openDialogMultiSelect), New SaveFileDialogData(dialogIniDir, dialogFilter, Nothing, Nothing, Nothing, saveDialogDefaultShortFilename), New LastUsedFilesData(lastUsedFiles, lastUsedFilesMaximum))
		End Sub

		Public Sub New(Optional ByVal openDialogData As OpenFileDialogData = Nothing, Optional ByVal saveDialogData As SaveFileDialogData = Nothing, Optional ByVal lastUsedFilesData As LastUsedFilesData = Nothing)
			If openDialogData Is Nothing Then openDialogData = New OpenFileDialogData
			If saveDialogData Is Nothing Then saveDialogData = New SaveFileDialogData
			If lastUsedFilesData Is Nothing Then lastUsedFilesData = New LastUsedFilesData
			_openDialogData = openDialogData
			_saveDialogData = saveDialogData
			_lastUsedFilesData = lastUsedFilesData
			' Created last because FileData's members reach through this manager to the dialog and
			' recent-files data assigned just above.
			_fileData = New FileData(Me)
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format("FileManager ({0})", StatusText)
		End Function

	End Class
End Namespace
