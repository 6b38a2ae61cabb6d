' Keeps a reference password read from the first line of a file and compares it with a password
' entered by the user, exposing whether a login or logout is needed. A FileSystemWatcher on the
' file's directory rereads the file on every change. Any change of the stored password clears the
' user's password, so the user must log in again. Each change of either password raises
' _EStatusChanged, and Dispose clears the user password and releases the watcher.
Imports DALDATOR.Core
Imports System.IO

Namespace Global.DALDATOR
Public Class DALDATORPasswordClass
    Implements IDisposable

#Region " Constructors "

    Public Sub New(ByVal vFilePath As String)
        _vFilePath = vFilePath
        _vDirectoryName = Path.GetDirectoryName(vFilePath)
        _vFileName = Path.GetFileName(vFilePath)

        _extention = Path.GetExtension(_vFileName)
        ' The watcher filter covers every file with the same extension, e.g. pw.txt gives *.txt.
        ' Changes to sibling files therefore also trigger a reread, which GetPassword absorbs by
        ' ignoring an unchanged value.
        _vFiler = "*" & _extention

        ' A file present at the start is read at once; the watcher reads it again on changes. A
        ' watcher setup error is swallowed and leaves changes untracked.
        GetPassword()
        Try

            _vFileSystemWatcher1 = New FileSystemWatcher
            _vFileSystemWatcher1.Path = Path.GetDirectoryName(Path.GetFullPath(_vFilePath))
            _vFileSystemWatcher1.Filter = _vFiler
            _vFileSystemWatcher1.IncludeSubdirectories = False

            _vFileSystemWatcher1.EnableRaisingEvents = True

        Catch ex As Exception

        End Try

    End Sub

#End Region ' Constructors

#Region " UserPassword "
    Public Sub SetUserPassword(ByVal vPassword As String)
        _vPasswordUser = vPassword

        RaiseEvent _EStatusChanged(Me, Me)
    End Sub
#End Region ' UserPassword

#Region " PI6000Password "

    Friend Sub GetPassword()
        Dim S1 As String = String.Empty
        ' A missing file or an empty file leaves an empty password, which makes Exists False; a
        ' read error keeps the current password.
        If Not File.Exists(_vFilePath) Then
            S1 = String.Empty

        Else
            Try
                Using R1 As New StreamReader(_vFilePath)
                    S1 = R1.ReadLine
                    R1.Close()

                    If S1 Is Nothing Then
                        S1 = String.Empty
                    End If

                End Using
            Catch ex As Exception
                Return
            End Try

        End If

        ' An unchanged password returns without clearing the user password or raising an event, so
        ' repeated watcher notifications do not log the user out. The first call always proceeds
        ' because the stored value starts as Nothing.
        If Not _vPasswordPI6000 Is Nothing AndAlso _vPasswordPI6000 = S1 Then Return

        _vPasswordPI6000 = S1

        ' A new or removed reference password invalidates whatever the user entered.
        Me._vPasswordUser = Nothing

        RaiseEvent _EStatusChanged(Me, Me)

    End Sub

    Friend Sub ClearPassword()

        _vPasswordUser = Nothing

        RaiseEvent _EStatusChanged(Me, Me)
    End Sub

    Public ReadOnly Property [Exists]() As Boolean
        Get
            Return Not String.IsNullOrEmpty(_vPasswordPI6000)

        End Get
    End Property

#End Region ' PI6000Password

#Region " Matched "

    Private ReadOnly Property Matched() As Boolean
        Get
            ' An empty reference never matches, so an empty user password cannot authorize. A user
            ' password of Nothing compares as an empty string and so fails against any stored
            ' text.
            If String.IsNullOrEmpty(_vPasswordPI6000) Then Return False
            Return _vPasswordPI6000 = _vPasswordUser
        End Get
    End Property

#End Region ' Matched

#Region " IsDisposed "

    Private _vIsDisposed As Boolean

    Public ReadOnly Property IsDisposed() As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _vIsDisposed
        End Get
    End Property

#End Region ' IsDisposed

#Region " UserLogInRequired "

    ''' <summary>
    ''' With no reference password, both the login and logout flags are False. Otherwise exactly one
    ''' of them is True, depending on whether the user password matches.
    ''' </summary>
    Public ReadOnly Property UserLogInRequired() As Boolean
        Get
            Return (Exists AndAlso Not Matched)
        End Get
    End Property


    Public ReadOnly Property UserLogOutRequired() As Boolean
        Get
            Return (Exists AndAlso Matched)
        End Get
    End Property


    Public ReadOnly Property UserAuthorizated() As Boolean
        Get
            Return UserLogOutRequired

        End Get

    End Property


#End Region ' UserLogIn

#Region " FileSystemWatcher1 "
    ''' <summary>
    ''' Track is changes in password-file
    ''' </summary>
    Private WithEvents _vFileSystemWatcher1 As FileSystemWatcher

    ''' <summary>
    ''' Parameter e is typed Object so one handler serves all five events with their different
    ''' argument types. The watcher has no SynchronizingObject, so these calls, and any
    ''' _EStatusChanged they raise, run on a thread-pool thread.
    ''' </summary>
    Private Sub _vFileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As Object) Handles _vFileSystemWatcher1.Changed, _vFileSystemWatcher1.Created, _vFileSystemWatcher1.Deleted, _vFileSystemWatcher1.Error, _vFileSystemWatcher1.Renamed

        GetPassword()

    End Sub

#End Region ' FileSystemWatcher1

#Region " IDisposable "

    ''' <summary>
    ''' Releases the system resources used by this object when disposing is true.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Do
            If _vIsDisposed Then Exit Do

            Do
                If Not disposing Then Exit Do

                ' Clearing first raises _EStatusChanged once more, so subscribers see the
                ' logged-out state before the watcher goes away.
                ClearPassword()

                _vFileSystemWatcher1.Dispose()
                _vFileSystemWatcher1 = Nothing

                Exit Do
            Loop

            Exit Do
        Loop

        ' The flag is set even when disposing is False, so a later Dispose(True) does nothing.
        _vIsDisposed = True

    End Sub

    ''' <summary>
    ''' Releases all system resources used by this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region ' IDisposable

#Region " MakeCopy "

    ''' <summary>
    ''' Raised with this instance as both sender and argument, after either password changes.
    ''' </summary>
    Public Event _EStatusChanged(ByVal sender As Object, ByVal e As DALDATORPasswordClass)

#End Region ' MakeCopy

#Region " Fields "
    Dim _vFileName As String
    Dim _vFilePath As String
    Dim _vDirectoryName As String
    Dim _extention As String
    Dim _vFiler As String
    Dim _vPasswordPI6000 As String
    Dim _vPasswordUser As String


#End Region ' Fields

End Class
End Namespace
