' Bundles the state a file manager works with: settings for the open dialog, settings for the save
' dialog, the last-used-files list and the data of the current file. The constructors fill any
' missing part with a default instance, so all four fields are set once construction ends. Most
' setters and properties forward to one of these four objects. Filter and initial directory are
' written to both dialog objects so they stay in step, while the getters read them from the
' open-dialog object. A Friend event lets code in this assembly veto a file being added to the
' last-used list, and the dispose pattern releases all four parts.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
<System.Diagnostics.DebuggerDisplay("{ToString}"), System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileManagerData
    Implements IDisposableEx

    Private _IsDisposed As Boolean
    Private _fileData As FileData
    Private _lastUsedFilesData As LastUsedFilesData
    Private _openDialogData As OpenFileDialogData
    Private _saveDialogData As SaveFileDialogData

    ''' <summary>
    ''' Both dialog objects get the same initial directory and filter, so a call such as New
    ''' FileManagerData("new.txt", "Text|*.txt", "C:\docs", files) gives the open and save dialogs
    ''' identical settings. The open dialog keeps multiselect off and the list maximum passed on is
    ''' 20 unless the optional arguments say otherwise.
    ''' </summary>
    Public Sub New(ByVal saveDialogDefaultShortFilename As String, ByVal dialogFilter As String, ByVal dialogIniDir As String, ByVal lastUsedFiles() As String, Optional ByVal openDialogMultiSelect As Boolean = False, Optional ByVal lastUsedFilesMaximum As UInt32 = 20)
        Me.New(New OpenFileDialogData(dialogIniDir, dialogFilter, 0UI, Nothing, Nothing, openDialogMultiSelect), New SaveFileDialogData(dialogIniDir, dialogFilter, 0UI, Nothing, Nothing, saveDialogDefaultShortFilename), New LastUsedFilesData(lastUsedFiles, lastUsedFilesMaximum))
    End Sub

    ''' <summary>
    ''' Each argument left as Nothing is replaced by a parameterless default instance, so later
    ''' members can read the fields without a Nothing check.
    ''' </summary>
    Public Sub New(Optional ByVal openDialogData As OpenFileDialogData = Nothing, Optional ByVal saveDialogData As SaveFileDialogData = Nothing, Optional ByVal lastUsedFilesData As LastUsedFilesData = Nothing)
        If (openDialogData Is Nothing) Then openDialogData = New OpenFileDialogData
        If (saveDialogData Is Nothing) Then saveDialogData = New SaveFileDialogData
        If (lastUsedFilesData Is Nothing) Then lastUsedFilesData = New LastUsedFilesData

        _openDialogData = openDialogData
        _saveDialogData = saveDialogData
        _lastUsedFilesData = lastUsedFilesData
        ' FileData is created last, after the other three fields are assigned, and it receives
        ' this instance.
        _fileData = New FileData(Me)
    End Sub

    ''' <summary>
    ''' DebuggerDisplay shows this text. It goes through StatusText to _fileData, which Dispose sets
    ''' to Nothing, so it needs an instance that has not been disposed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("FileManager ({0})", StatusText)
    End Function

    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The parts are disposed and released only on the first call with disposing True, and only
    ''' those that implement IDisposable are disposed. The flag is set on every path, so any later
    ''' call, or a call with disposing False, leaves the parts untouched.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not (_IsDisposed) Then
            If (disposing) Then
                ' release managed resources
                If (TypeOf _openDialogData Is IDisposable) Then CType(_openDialogData, IDisposable).Dispose()
                _openDialogData = Nothing
                If (TypeOf _saveDialogData Is IDisposable) Then CType(_saveDialogData, IDisposable).Dispose()
                _saveDialogData = Nothing
                If (TypeOf _lastUsedFilesData Is IDisposable) Then CType(_lastUsedFilesData, IDisposable).Dispose()
                _lastUsedFilesData = Nothing
                If (TypeOf _fileData Is IDisposable) Then CType(_fileData, IDisposable).Dispose()
                _fileData = Nothing
            End If
        End If
        _IsDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this object, because cleanup has
        ' already happened.
        System.GC.SuppressFinalize(Me)
    End Sub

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
    Public Sub SetFullFileName(ByVal value As String)
        _fileData.FullFileName = value
    End Sub
    ''' <summary>
    ''' Changes the existing list in place (Clear, then AddRange) instead of swapping in a new list
    ''' object.
    ''' </summary>
    Public Sub SetLastUsedFiles(ByVal value() As String)
        _lastUsedFilesData.LastUsedFiles.Clear()
        _lastUsedFilesData.LastUsedFiles.AddRange(value)
    End Sub
    Public Sub SetOpenDialogMultiSelect(ByVal value As Boolean)
        _openDialogData.Multiselect = value
    End Sub
    Public Sub SetLastUsedFilesMaximum(ByVal value As Int32)
        _lastUsedFilesData.Maximum = value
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
    Public Sub AddFileToLastUsedFiles(ByVal fullFilename As String)
        _lastUsedFilesData.AddFileToLastUsedFiles(fullFilename)
    End Sub

    Public Property DefaultSaveShortFilename() As String
        Get
            Return _saveDialogData.DefaultSaveShortFilename
        End Get
        Set(ByVal value As String)
            _saveDialogData.DefaultSaveShortFilename = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads only the open-dialog filter. The setter writes both dialogs, so reads stay
    ''' correct as long as the filter is set through this class.
    ''' </summary>
    Public Property DialogFilter() As String
        Get
            Return _openDialogData.Filter
        End Get
        Set(ByVal value As String)
            _openDialogData.Filter = value
            _saveDialogData.Filter = value
        End Set
    End Property
    ''' <summary>
    ''' The initial directory works like DialogFilter: it is read from the open dialog and written
    ''' to both dialogs.
    ''' </summary>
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
        Set(ByVal value() As String)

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
            Return _lastUsedFilesData.Maximum
        End Get
        Set(ByVal value As Int32)
            _lastUsedFilesData.Maximum = value
        End Set
    End Property
    Public Property Dirty() As Boolean
        Get
            Return _fileData.Dirty
        End Get
        Set(ByVal value As Boolean)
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

    ''' <summary>
    ''' The event is Friend, so only code in this assembly can handle it. A handler sets e.Cancel to
    ''' block the addition.
    ''' </summary>
    Friend Event _AddingFileToLastUsedFiles(ByVal e As FileCancelEventArgs)

    ''' <summary>
    ''' Returns True when adding may go ahead. With no handlers, or none setting Cancel, the result
    ''' is Not False, which is True. If any handler sets Cancel to True, the result is False.
    ''' </summary>
    Friend Function OnAddingFileToLastUsedFiles(ByVal e As FileCancelEventArgs) As Boolean
        RaiseEvent _AddingFileToLastUsedFiles(e)
        Return Not (e.Cancel)
    End Function
    ''' <summary>
    ''' This replaces the whole object, unlike SetLastUsedFiles, which edits the list in place.
    ''' Unlike the constructor, these three setters store the value exactly as given, including
    ''' Nothing.
    ''' </summary>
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
    ''' <summary>
    ''' FileData has no setter. Its instance is created only in the constructor.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property FileData() As FileData
        Get
            Return _fileData
        End Get
    End Property
End Class
End Namespace
