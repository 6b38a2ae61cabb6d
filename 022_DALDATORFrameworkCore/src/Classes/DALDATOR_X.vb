' Two classes share this file. DALDATORRecordProtocolClass satisfies the record, protocol and list
' interfaces on top of CollectionBase. Its implementation properties return the instance itself,
' and its On methods raise the matching events. DALDATORPasswordClass keeps a stored password read
' from the first line of a file and a password entered by the user. It compares the two to decide
' whether a login or logout is required. A FileSystemWatcher on the file's folder rereads the file
' after changes, and every change of state is reported through _EStatusChanged.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' ExpandableObjectConverter lets a property grid show this object as an expandable node
    ''' listing its properties.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class DALDATORRecordProtocolClass
        Inherits CollectionBase
        Implements DALDATOR.Core.INTERFACEs.IRecordProtocol

        Private _vPath As String
        Private _vIsRunning As Boolean

        Private _vIsDisposed As Boolean

        Public Sub SetRecordProtocolImpl(vRecordProtocolImpl As DALDATOR.Core.INTERFACEs.IRecord) Implements IRecordProtocol.SetRecordProtocolImpl
        End Sub

        Public Sub Open() Implements IRecordFunction.Open

        End Sub

        Public Sub Save() Implements IRecordFunction.Save

        End Sub
        Public Sub SetExtension([extension] As String) Implements IRecordFunction.SetExtension

        End Sub

        Public Sub SetPath(vPath As String) Implements IRecordFunction.SetPath

        End Sub

        Public Sub [Start]() Implements IRecordFunction.Start

        End Sub

        Public Sub [Stop]() Implements IRecordFunction.Stop

        End Sub

        Public Sub SetRecordImpl(vRecordImpl As DALDATOR.Core.INTERFACEs.IRecord) Implements IRecord.SetRecordImpl
        End Sub

        Public Sub Add(item As Object) Implements ICollection(Of Object).Add

        End Sub

        Public Sub Clear() Implements ICollection(Of Object).Clear

        End Sub

        Public Function Contains(item As Object) As Boolean Implements ICollection(Of Object).Contains

        End Function
        Public Sub CopyTo(array() As Object, arrayIndex As Integer) Implements ICollection(Of Object).CopyTo

        End Sub
        Public Overloads Function Remove(item As Object) As Boolean Implements ICollection(Of Object).Remove

        End Function

        ''' <summary>
        ''' Shadows hides CollectionBase's non-generic enumerator for callers using this type.
        ''' Enumeration walks the inner list, cast item by item to Object.
        ''' </summary>
        Public Shadows Function GetEnumerator() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
            Return InnerList.Cast(Of Object)().GetEnumerator()
        End Function
        Public Function IndexOf(item As Object) As Integer Implements IList(Of Object).IndexOf
            Return -1
        End Function
        Public Sub Insert(index As Integer, item As Object) Implements IList(Of Object).Insert

        End Sub
        Public Sub RemoveAt(index As Integer) Implements IList(Of Object).RemoveAt

        End Sub

        ''' <summary>
        ''' The extension is derived from Path on each read, so "C:\rec\run.csv" gives ".csv", and a
        ''' Nothing path gives Nothing.
        ''' </summary>
        Public ReadOnly Property [Extension] As String Implements IRecordProperty.Extension

            Get
                Return IO.Path.GetExtension(Path)
            End Get

        End Property

        Public ReadOnly Property Path As String Implements IRecordProperty.Path

            Get
                Return _vPath
            End Get

        End Property

        ''' <summary>
        ''' Returning Me makes the instance its own protocol implementation. Browsable(False) keeps
        ''' this self-reference out of property grids, so the grid does not expand it again and
        ''' again.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property RecordProtocolImpl As DALDATOR.Core.INTERFACEs.IRecordProtocol Implements IRecordProtocol.RecordProtocolImpl
            Get
                Return Me
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public Overridable ReadOnly Property DALDATORRecordProtocolClass() As DALDATORRecordProtocolClass
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property IsRunning As Boolean Implements IRecordProperty.IsRunning

            Get
                Return _vIsRunning
            End Get

        End Property

        Public ReadOnly Property LastRecordItem As Object Implements IRecordProperty.LastRecordItem

            Get
                Return Nothing
            End Get

        End Property

        ''' <summary>
        ''' This returns Me, the same self-reference pattern as RecordProtocolImpl.
        ''' </summary>
        Public ReadOnly Property RecordImpl As IRecord Implements IRecord.RecordImpl

            Get
                Return Me
            End Get

        End Property

#Region "IRecordStorage"
        Default Public Property Item(index As Integer) As Object Implements IList(Of Object).Item
            Get
                Return Nothing
            End Get
            Set(value As Object)

            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection(Of Object).Count
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of Object).IsReadOnly
            Get
                Return True
            End Get

        End Property

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _vIsDisposed
            End Get
        End Property


#End Region

#Region "EVENTS"
        Public Event _ERecordBegin(sender As Object, e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent._ERecordBegin

        ''' <summary>
        ''' Me is always passed as sender, whoever calls this. RaiseEvent does nothing when no
        ''' handler is attached, and the same holds for the other two On methods.
        ''' </summary>
        Public Sub OnRecordBegin(e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent.OnRecordBegin
            RaiseEvent _ERecordBegin(Me, e)
        End Sub

        Public Event _ERecordEnd(sender As Object, e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent._ERecordEnd

        Public Sub OnRecordEnd(e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent.OnRecordEnd
            RaiseEvent _ERecordEnd(Me, e)
        End Sub

        Public Event _ERecordProgress(sender As Object, e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent._ERecordProgress

        Public Sub OnRecordProgress(e As DALDATOR.Core.EventArgs.RecordEventArgs) Implements IRecordEvent.OnRecordProgress
            RaiseEvent _ERecordProgress(Me, e)
        End Sub

#End Region
#Region "IDispose"
        ''' <summary>
        ''' The flag is set whether or not disposing is True, so repeated calls have no further
        ''' effect.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not _vIsDisposed Then
                If disposing Then

                End If

            End If

            _vIsDisposed = True

        End Sub
        Public Overridable Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)
            ' SuppressFinalize tells the runtime not to run a finalizer for this object after an
            ' explicit Dispose.
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class


    ''' <summary>
    ''' This class tracks a stored password from a file against a user-entered password. It exposes
    ''' login and logout state derived from the two and raises _EStatusChanged whenever either of
    ''' them changes.
    ''' </summary>
    Public Class DALDATORPasswordClass
        Implements IDisposable

        ''' <summary>
        ''' The instance is passed both as sender and as the event argument, so handlers read the
        ''' state straight from e.
        ''' </summary>
        Public Event _EStatusChanged(sender As Object, e As DALDATORPasswordClass)

        ''' <summary>
        ''' WithEvents is required for the Handles clause on _vFileSystemWatcher1_Changed to attach
        ''' to this watcher.
        ''' </summary>
        Private WithEvents _vFileSystemWatcher1 As IO.FileSystemWatcher

        Private _vFileName As String
        Private _vFilePath As String
        Private _vDirectoryName As String
        Private _extention As String
        Private _vFiler As String
        ''' <summary>
        ''' This holds the first line of the password file. It stays Nothing until GetPassword first
        ''' reads the file successfully or finds it missing.
        ''' </summary>
        Private _vPasswordPI6000 As String
        Private _vPasswordUser As String


        Private _vIsDisposed As Boolean

        ''' <summary>
        ''' The path is split into parts. For example, "C:\cfg\pw.dat" gives directory "C:\cfg",
        ''' name "pw.dat", extension ".dat" and filter "*.dat". The constructor does not read the
        ''' file, so Exists stays False until GetPassword runs.
        ''' </summary>
        Public Sub New(ByVal vFilePath As String)
            _vFilePath = vFilePath
            _vDirectoryName = IO.Path.GetDirectoryName(vFilePath)
            _vFileName = IO.Path.GetFileName(vFilePath)
            _extention = IO.Path.GetExtension(_vFileName)
            _vFiler = "*" & _extention

            ' The watcher uses the full path of the folder and filters by extension only, so a
            ' change to any sibling file with the same extension also triggers a reread. Any
            ' failure here, such as a missing folder, is caught, and the object is then built
            ' without watching.
            Try
                _vFileSystemWatcher1 = New IO.FileSystemWatcher
                _vFileSystemWatcher1.Path = IO.Path.GetDirectoryName(IO.Path.GetFullPath(_vFilePath))
                _vFileSystemWatcher1.Filter = _vFiler
                _vFileSystemWatcher1.IncludeSubdirectories = False
                _vFileSystemWatcher1.EnableRaisingEvents = True
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Storing the user's entry can turn UserLogInRequired into UserLogOutRequired once the
        ''' entry equals the stored password.
        ''' </summary>
        Public Sub SetUserPassword(ByVal vPassword As String)

            _vPasswordUser = vPassword
            RaiseEvent _EStatusChanged(Me, Me)

        End Sub

        ''' <summary>
        ''' A missing file counts as an empty stored password, and a file with no lines also counts
        ''' as empty. If the read throws, the method exits and the state is kept as it was. For
        ''' example, on the first call the stored field is Nothing, so even an empty result is
        ''' stored and raises the event.
        ''' </summary>
        Friend Sub GetPassword()

            Dim vPasswordPI6000 As String = String.Empty

            If IO.File.Exists(_vFilePath) = False Then
                vPasswordPI6000 = String.Empty
            Else
                Try
                    Using vStreamReader = New IO.StreamReader(_vFilePath)
                        vPasswordPI6000 = vStreamReader.ReadLine
                        vStreamReader.Close()
                        If vPasswordPI6000 Is Nothing Then vPasswordPI6000 = String.Empty
                    End Using
                Catch ex As Exception
                    Exit Sub
                End Try
            End If

            ' The method leaves without an event when the newly read value equals the one already
            ' stored, so repeated watcher events for unchanged content do not log the user out.
            If _vPasswordPI6000 IsNot Nothing AndAlso _vPasswordPI6000 = vPasswordPI6000 Then Exit Sub
            _vPasswordPI6000 = vPasswordPI6000
            ' A changed stored password discards the user's entry, forcing a fresh login against
            ' the new value.
            _vPasswordUser = Nothing
            RaiseEvent _EStatusChanged(Me, Me)

        End Sub

        Friend Sub ClearPassword()

            _vPasswordUser = Nothing
            RaiseEvent _EStatusChanged(Me, Me)

        End Sub


        Public ReadOnly Property Exists As Boolean
            Get
                ' Exists is True only for a non-empty stored password, so an empty first line
                ' means no password is set.
                Return String.IsNullOrEmpty(_vPasswordPI6000) = False
            End Get
        End Property

        Private ReadOnly Property Matched As Boolean
            Get
                ' An empty stored password never counts as matched, even when the user's entry is
                ' also empty.
                If String.IsNullOrEmpty(_vPasswordPI6000) Then Return False
                Return _vPasswordPI6000 = _vPasswordUser
            End Get
        End Property
        Public ReadOnly Property IsDisposed As Boolean
            <DebuggerNonUserCode>
            Get
                Return _vIsDisposed
            End Get
        End Property

        ''' <summary>
        ''' With no stored password, login and logout are both not required. If a stored password
        ''' exists and the entry does not match, login is required. If it matches, logout is
        ''' required.
        ''' </summary>
        Public ReadOnly Property UserLogInRequired As Boolean
            Get
                Return Exists = True AndAlso Matched = False
            End Get
        End Property
        Public ReadOnly Property UserLogOutRequired As Boolean


            Get
                Return Exists = True AndAlso Matched = True
            End Get
        End Property

        ''' <summary>
        ''' Authorization equals UserLogOutRequired, so when no password is stored this is False,
        ''' not True.
        ''' </summary>
        Public ReadOnly Property UserAuthorizated As Boolean
            Get
                Return UserLogOutRequired
            End Get
        End Property

        ''' <summary>
        ''' One handler serves five watcher events with different signatures, which is why e is
        ''' typed As Object. FileSystemWatcher raises its events on thread-pool threads unless
        ''' SynchronizingObject is set, so _EStatusChanged can arrive off the UI thread.
        ''' </summary>
        Private Sub _vFileSystemWatcher1_Changed(sender As Object, e As Object) Handles _vFileSystemWatcher1.Deleted, _vFileSystemWatcher1.Created, _vFileSystemWatcher1.Changed, _vFileSystemWatcher1.Error, _vFileSystemWatcher1.Renamed
            GetPassword()


        End Sub

#Region "IDispose"
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not _vIsDisposed Then
                If disposing Then
                    ' Clearing the user password raises _EStatusChanged once more before the
                    ' watcher is disposed, so subscribers see a final state.
                    ClearPassword()
                    _vFileSystemWatcher1.Dispose()
                    _vFileSystemWatcher1 = Nothing
                End If

            End If

            _vIsDisposed = True

        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
