' Tracks the file currently open in a file manager: its full path, whether it has unsaved changes,
' and a status string for display. Assigning a path through SetFullFileName or FullFileName clears
' the dirty flag and points the open and save dialog data at the file's folder. It then moves the
' file to the front of the last-used list, after asking the manager through
' OnAddingFileToLastUsedFiles. Every property setter goes through its Set method, so those methods
' hold all side effects. The instance depends on the FileManagerData passed in, which Dispose
' releases.
Imports System.Diagnostics
Imports System.IO
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerDisplay("{ToString}")> _
    <DebuggerNonUserCode()> _
    Public Class FileData
        Implements IDisposableEx

        Private _dirty As Boolean
        Private _fullFileName As String
        ''' <summary>
        ''' Required owner, set once by the constructor and cleared by Dispose; after Dispose,
        ''' SetFullFileName and StatusText cannot be used because both dereference it.
        ''' </summary>
        Private _fileManagerData As FileManagerData

        Private _IsDisposed As Boolean

        Public Sub New(fileManagerData As FileManagerData)
            If fileManagerData Is Nothing Then Throw New ExNullParamException("fileManagerData")
            _fileManagerData = fileManagerData
        End Sub

        Public Overrides Function ToString() As String
            Return $"file={FullFileName}, dirty={Dirty}, stausText=={StatusText}"
        End Function

        Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _IsDisposed
            End Get
        End Property

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _IsDisposed Then
                If disposing Then
                    ' { dispose managed state (managed objects) }
                    _fileManagerData = Nothing
                End If
            End If

            ' Set even on repeated calls, so calling Dispose twice only clears the reference once
            ' and does nothing more.
            _IsDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposableEx.Dispose
            ' Do Not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' A null or empty value clears the stored name and the dirty flag but leaves the dialog
        ''' folders and the last-used list unchanged.
        ''' </summary>
        Public Sub SetFullFileName(value As String)
            _fullFileName = value
            ' setting a new filename resets the dirty flag
            _fileManagerData.FileData.SetDirty(False)

            If Not String.IsNullOrEmpty(value) Then
                ' this is a valid filename

                ' update open and save dialog with this one
                _fileManagerData.OpenDialogData.SetInitialDirectory(New FileInfo(value).DirectoryName)
                _fileManagerData.SaveDialogData.SetInitialDirectory(New FileInfo(value).DirectoryName)
            End If

            ' add file to LastUsedFiles
            If Not String.IsNullOrEmpty(value) Then
                ' IndexOf gives -1 for a file not in the list and 0 for the file already at the
                ' top, and only 0 skips the add. For example, with list [a, b], value b gives 1
                ' and is moved to the front, while value a does nothing.
                Dim vIndex = _fileManagerData.LastUsedFilesData.LastUsedFiles.IndexOf(value)
                ' AndAlso short-circuits, so the handler is not raised for a file that is already
                ' first; the add happens only when the handler returns True, which lets it cancel.
                If vIndex <> 0 AndAlso _fileManagerData.OnAddingFileToLastUsedFiles(New FileCancelEventArgs(value)) Then
                    ' -> #index=0 is number one at LastUsedFiles
                    _fileManagerData.AddFileToLastUsedFiles(value)
                End If
            End If
        End Sub

        Public Sub SetDirty(value As Boolean)
            _dirty = value
        End Sub

#Region "sugar coating"

        Public Property FullFileName As String
            Get
                Return _fullFileName
            End Get
            Set(value As String)
                SetFullFileName(value)
            End Set
        End Property

        Public Property Dirty As Boolean
            Get
                Return _dirty
            End Get
            Set(value As Boolean)
                SetDirty(value)
            End Set
        End Property

        Public ReadOnly Property StatusText As String
            <DebuggerNonUserCode()> _
            Get
                ' Shows the file name without its folder, or the default save name when no file is
                ' set, followed by * while dirty; an unsaved C:\data\scan.tid gives scan.tid*. IIf
                ' evaluates both branches, so SaveDialogData is read even when a file name exists.
                Return $"{IIf(String.IsNullOrEmpty(_fullFileName), _fileManagerData.SaveDialogData.DefaultSaveShortFilename, Path.GetFileName(_fullFileName))}{IIf(_dirty, "*", "")}"
            End Get
        End Property

#End Region

    End Class
End Namespace
