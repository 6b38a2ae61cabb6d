' Watches a folder and turns file-size changes in it into progress reports, measured either
' against a file count or against a folder size. Each Changed notification first recounts the
' top-level files, then recomputes the percentage from that count or from the folder size. It
' raises _FileChanged and _ProgressChanged only for what actually changed. The mode is fixed by
' which limit is not -1, with folder size taking precedence. No SynchronizingObject is set, so
' both events are raised on the watcher's thread-pool threads.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes

Namespace Classes
Public Class ProgressWatcher
    Implements IDisposableEx

    Friend WithEvents _Watchfolder As System.IO.FileSystemWatcher
    Friend _MaxFolderSize As Long '-1 => Alle oder nicht überprüfen

    Public Event _ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
    Public Event _FileChanged(sender As Object, e As System.IO.FileSystemEventArgs)

    Friend _MaxFilesCount As Integer
    Friend _CurFilesCount As Integer

    ''' <summary>
    ''' This is count mode. An Integer argument binds to this overload, so a size limit must be
    ''' passed as a Long to reach the other constructor.
    ''' </summary>
    Public Sub New(ByVal directory As String, ByVal maxFilesCount As Integer)
        _Watchfolder = New System.IO.FileSystemWatcher
        Call Me.CreateInstance(directory, -1, maxFilesCount)
    End Sub

    Public Sub New(ByVal directory As String, ByVal maxFolderSize As Long)
        _Watchfolder = New System.IO.FileSystemWatcher
        Call Me.CreateInstance(directory, maxFolderSize, -1)
    End Sub

    ''' <summary>
    ''' NotifyFilter is set to Size, so Changed fires when a file's size changes. Raising starts as
    ''' soon as this runs, and assigning a Path that is not an existing directory throws.
    ''' </summary>
    Friend Sub CreateInstance(ByVal directory As String, ByVal maxFolderSize As Long, ByVal maxFilesCount As Integer)
        'Initialisiere das Verzeichnis
        _Watchfolder = New System.IO.FileSystemWatcher
        _Watchfolder.Path = directory
        _MaxFolderSize = maxFolderSize
        _MaxFilesCount = maxFilesCount

        _Watchfolder.NotifyFilter = System.IO.NotifyFilters.Size
        _Watchfolder.EnableRaisingEvents = True


    End Sub

#Region "INCLUDE: IDisposable implementation"
    Private _IsDisposed As Boolean

    Public ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _IsDisposed
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If (Not Me._IsDisposed) Then
            If disposing Then
                _Watchfolder.Dispose()
                _Watchfolder = Nothing
            End If
        End If
        Me._IsDisposed = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposableEx.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
#End Region

    Private _ProgressPercentage As Integer

    ''' <summary>
    ''' Counting runs before the percentage because count mode reads _CurFilesCount, which
    ''' SetState_FilesCount updates. Swapping the calls would report the previous count.
    ''' </summary>
    Private Sub _Watchfolder_Changed(sender As Object, e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Changed
        Dim isNewFile As Boolean = SetState_FilesCount(e)
        Dim isProgressChanged As Boolean = SetState_ProgressPercentage()

        If (isNewFile) Then
            RaiseEvent _FileChanged(Me, e)
        End If

        If (isProgressChanged) Then
            RaiseEvent _ProgressChanged(Me, New System.ComponentModel.ProgressChangedEventArgs(_ProgressPercentage, Nothing))
        End If
    End Sub

    Private Sub _Watchfolder_Created(sender As Object, e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Created

    End Sub

    Private Sub _Watchfolder_Deleted(sender As Object, e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Deleted

    End Sub

    Private Sub _Watchfolder_Disposed(sender As Object, e As System.EventArgs) Handles _Watchfolder.Disposed

    End Sub

    Private Sub _Watchfolder_Error(sender As Object, e As System.IO.ErrorEventArgs) Handles _Watchfolder.Error

    End Sub

    Private Sub _Watchfolder_Renamed(sender As Object, e As System.IO.RenamedEventArgs) Handles _Watchfolder.Renamed

    End Sub

    ''' <summary>
    ''' Returns True only when a new percentage of at most 100 has been stored. When both limits are
    ''' -1, nothing is computed and the result is False.
    ''' </summary>
    Friend Function SetState_ProgressPercentage() As Boolean
        Dim percentage As Integer
        If (_MaxFolderSize > -1) Then
            ' A limit of 0 yields 0 percent instead of dividing by zero.
            If (_MaxFolderSize = Nothing) Then
                percentage = 0
            Else
                Dim watcher As System.IO.FileSystemWatcher = _Watchfolder
                ' After Dispose the watcher is Nothing, so no size is read and no progress is
                ' reported.
                If watcher Is Nothing Then Return False
                ' The percentage is the size DirectoryEx.GetDirSize returns for the watched path,
                ' divided by the limit and rounded to Integer.
                percentage = ((DirectoryEx.GetDirSize(watcher.Path, 0) / _MaxFolderSize) * 100)
            End If

        ElseIf (_MaxFilesCount > -1) Then
            If (_MaxFilesCount = Nothing) Then
                percentage = 0
            Else
                ' The result is rounded on conversion to Integer: 3 files against a limit of 8
                ' gives 37.5, stored as 38.
                percentage = ((_CurFilesCount / _MaxFilesCount) * 100)
            End If

        Else
            Return False
        End If

        ' Values above 100 are not stored, so ProgressPercentage keeps its last value of 100 or
        ' less and no further event follows once the limit is exceeded.
        If (percentage > 100) Then
            Return False
        End If

        ' The field starts at 0, so a first result of 0 raises nothing.
        If (percentage = _ProgressPercentage) Then
            Return False
        Else
            _ProgressPercentage = percentage
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True whenever the number of top-level files differs from the last count, whether
    ''' files were added or removed.
    ''' </summary>
    Public Function SetState_FilesCount(ByVal e As System.IO.FileSystemEventArgs) As Boolean
        Dim count As Integer = Nothing

        'Stelle fest ob Watchfolder überhaupt in Betrieb ist!
        If (_Watchfolder Is Nothing) Then
            ' A disposed watcher or a removed folder returns False without touching the stored
            ' count.
            Return False

        ElseIf (Not Directory.Exists(_Watchfolder.Path)) Then
            Return False

        Else
            'Ermittle die Anzahl der Dateien im Watchfolder
            Dim files() As String = Directory.GetFiles(_Watchfolder.Path)
            count = files.Length
            files = Nothing
            'Prüfe die aktuellen gegen die alten Dateianzahl 
            'Hat sich Anzahl geändert dann aktualisieren und melden
            If (_CurFilesCount = count) Then
                Return False
            Else
                _CurFilesCount = count
                Return True
            End If
        End If
    End Function

    Public ReadOnly Property MaxFolderSize As Long
        Get
            Return _MaxFolderSize
        End Get
    End Property

    Public ReadOnly Property MaxFilesCount As Integer
        Get
            Return _MaxFilesCount
        End Get
    End Property

    Public ReadOnly Property CurFilesCount As Integer
        Get
            Return _CurFilesCount
        End Get
    End Property

    Public ReadOnly Property ProgressPercentage As Integer
        Get
            Return _ProgressPercentage
        End Get
    End Property

End Class
End Namespace
