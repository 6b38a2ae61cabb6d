' Watches one directory for file size changes and turns them into two events: _FileChanged when
' the number of files in the folder changes, and _ProgressChanged when a progress percentage
' moves. The percentage is measured against either a maximum folder size or a maximum file count,
' chosen by the constructor, which sets the other limit to -1 to switch it off. Each Changed
' notification from the FileSystemWatcher refreshes the file count first and then the percentage.
' Dispose releases the watcher and sets it to Nothing.
Imports System.IO
Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel


Namespace Classes
    Public Class ProgressWatcher
        Implements IDisposableEx

        Friend WithEvents _Watchfolder As New FileSystemWatcher
        Friend _MaxFolderSize As Long
        Public Event _ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Public Event _FileChanged(ByVal sender As Object, ByVal e As FileSystemEventArgs)


        Friend _MaxFilesCount As Integer
        Friend _CurFilesCount As Integer

        ''' <summary>
        ''' An Integer argument picks this file-count mode and a Long argument picks the folder-size
        ''' overload, so the declared type of the value passed decides the mode.
        ''' </summary>
        Public Sub New(ByVal directory As String, ByVal maxFilesCount As Integer)
            CreateInstance(directory, -1, maxFilesCount)
        End Sub

        Public Sub New(ByVal directory As String, ByVal maxFolderSize As Long)
            CreateInstance(directory, maxFolderSize, -1)
        End Sub

        Friend Sub CreateInstance(ByVal directory As String, ByVal maxFolderSize As Long, ByVal maxFilesCount As Integer)
            _Watchfolder = New FileSystemWatcher
            Me._Watchfolder.Path = directory
            Me._MaxFolderSize = maxFolderSize
            Me._MaxFilesCount = maxFilesCount
            ' Only size changes are reported, so Changed fires while files grow or shrink; the
            ' Created, Deleted and Renamed handlers below do nothing.
            Me._Watchfolder.NotifyFilter = IO.NotifyFilters.Size
            Me._Watchfolder.EnableRaisingEvents = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return Me._IsDisposed
            End Get
        End Property

        Private _IsDisposed As Boolean
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._IsDisposed Then
                If disposing Then
                    ' After this, SetState_FilesCount and the folder-size branch of
                    ' SetState_ProgressPercentage find the watcher is Nothing and return False.
                    Me._Watchfolder.Dispose()
                    Me._Watchfolder = Nothing
                End If
            End If
            Me._IsDisposed = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposableEx.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub _Watchfolder_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Changed
            ' The count is refreshed before the percentage because in file-count mode the
            ' percentage is computed from _CurFilesCount; both states are updated before either
            ' event is raised.
            Dim bool_FilesCount As Boolean = Me.SetState_FilesCount(e)
            Dim bool_Progress As Boolean = Me.SetState_ProgressPercentage
            If bool_FilesCount Then RaiseEvent _FileChanged(Me, e)
            If bool_Progress Then RaiseEvent _ProgressChanged(Me, New ComponentModel.ProgressChangedEventArgs(Me._ProgressPercentage, Nothing))
        End Sub

        Private Sub _Watchfolder_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Created
        End Sub

        Private Sub _Watchfolder_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _Watchfolder.Deleted
        End Sub

        Private Sub _Watchfolder_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Watchfolder.Disposed
        End Sub

        Private Sub _Watchfolder_Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs) Handles _Watchfolder.Error
        End Sub

        Private Sub _Watchfolder_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles _Watchfolder.Renamed
        End Sub

        Friend Function SetState_ProgressPercentage() As Boolean
            Dim int_TEMP As Integer
            ' The folder-size limit is tested first, so it wins if both limits are above -1; with
            ' both at -1 there is nothing to measure and no event follows. A limit of 0 yields 0
            ' percent instead of dividing by zero.
            If Me._MaxFolderSize > -1 Then
                If Me._MaxFolderSize = 0 Then
                    int_TEMP = 0

                Else
                    '%=103/400*100     25% = 100 000/400000*100
                    Dim watcher As FileSystemWatcher = Me._Watchfolder
                    If watcher Is Nothing Then Return False
                    int_TEMP = CInt(DirectoryEx.GetDirSize(watcher.Path, 0) / Me._MaxFolderSize * 100)
                End If

            ElseIf Me._MaxFilesCount > -1 Then
                If Me._MaxFilesCount = 0 Then
                    int_TEMP = 0
                Else
                    ' The division is done in Double and CInt rounds to nearest with ties to even:
                    ' 3 files out of 8 gives 37.5, stored as 38.
                    int_TEMP = CInt(Me._CurFilesCount / Me._MaxFilesCount * 100)
                End If
            Else
                Return False
            End If

            ' A result above 100 is dropped and the last stored percentage is kept, so progress
            ' never reports past 100; an unchanged value also returns False, so the event fires
            ' only on a real change.
            If int_TEMP > 100 Then
                Return False

            ElseIf int_TEMP = _ProgressPercentage Then
                Return False

            Else
                Me._ProgressPercentage = int_TEMP

                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns True only when the folder exists and its file count changed, so _FileChanged is
        ''' raised for a new or removed file, not for every size change.
        ''' </summary>
        Public Function SetState_FilesCount(ByVal e As System.IO.FileSystemEventArgs) As Boolean
            Dim int_TEMP As Integer = 0
            If Me._Watchfolder Is Nothing Then
                Return False
            ElseIf Not System.IO.Directory.Exists(Me._Watchfolder.Path) Then
                Return False
            Else
                ' Only files directly in the folder are counted; subfolders and their files are
                ' not included.
                int_TEMP = System.IO.Directory.GetFiles(Me._Watchfolder.Path).Length

                If int_TEMP = Me._CurFilesCount Then Return False

                Me._CurFilesCount = int_TEMP

                Return True
            End If
        End Function


        Public ReadOnly Property MaxFolderSize As Long
            Get
                Return Me._MaxFolderSize
            End Get
        End Property

        Public ReadOnly Property MaxFilesCount As Integer
            Get
                Return Me._MaxFilesCount
            End Get
        End Property
        Public ReadOnly Property CurFilesCount As Integer
            Get
                Return Me._CurFilesCount
            End Get
        End Property

        Dim _ProgressPercentage As Integer
        Public ReadOnly Property ProgressPercentage As Integer
            Get
                Return Me._ProgressPercentage
            End Get
        End Property

    End Class

End Namespace
