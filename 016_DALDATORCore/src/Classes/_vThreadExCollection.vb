' Groups IThreadEx workers so they can be started, cancelled and watched as one. Adding an item
' subscribes the collection to that worker's completion and end-of-DoWork events, and removing or
' clearing unsubscribes it. RunWorkerAsync starts every item. CancelSync asks every item to
' cancel, then blocks on an AutoResetEvent that the end-of-DoWork handler sets once each busy
' worker has reported. When the last worker completes, the collection raises its own
' RunWorkerCompleted, and a Clear(True) or Dispose requested while workers were busy is carried
' out from there; IsBusy, CancellationPending, IsALive and State are worked out from the items on
' every read.
Imports System.ComponentModel
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerDisplay("{ToString}")>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class _vThreadExCollection
        Inherits DALDATORCollectionClass
        Implements IThreadExCollection

        Public Sub New(ByVal vBaseClass As IBaseClass)
            MyBase.New()
            ' SetBaseClass must run before the log line, because WriteLine casts BaseClass and
            ' calls into it, which would fail on Nothing when threading output is enabled.
            SetBaseClass(vBaseClass)
            WriteLine(Me.ToString & " Created")
        End Sub

        ''' <summary>
        ''' Stores the item and subscribes to its events; the item must be a ThreadEx, since the
        ''' subscription casts it to that class.
        ''' </summary>
        Public Overridable Overloads Sub Add(ByVal vItem As IThreadEx) Implements IThreadExCollection.Add
            MyBase.Add(vItem)
            [AddHandler](vItem)

            WriteLine(vItem.ToString & " Added ")
        End Sub

        ''' <summary>
        ''' Unsubscribing after removal means the collection no longer reacts to this worker's
        ''' completion or end of DoWork.
        ''' </summary>
        Public Overridable Overloads Sub Remove(ByVal vItem As INTERFACEs.IThreadEx) Implements IThreadExCollection.Remove
            MyBase.Remove(vItem)
            [RemoveHandler](vItem)

            WriteLine(vItem.ToString & " Removed ")
        End Sub

        ''' <summary>
        ''' Each item is subscribed after the base has stored the range; because AddHandler
        ''' unsubscribes first, an item already present is not subscribed twice.
        ''' </summary>
        Public Overridable Overloads Sub AddRange(ByVal collection As IEnumerable(Of IThreadEx)) Implements IThreadExCollection.AddRange
            MyBase.AddRange(collection)
            For Each vThreadEx As IThreadEx In collection
                [AddHandler](vThreadEx)
            Next
        End Sub

        Public Overridable Overloads Sub SetRange(ByVal collection As IEnumerable(Of IThreadEx)) Implements IThreadExCollection.SetRange
            MyBase.SetRange(collection)
            For Each vThreadEx As IThreadEx In collection
                [AddHandler](vThreadEx)
            Next
        End Sub

        Public Overridable Overloads Function Contains(ByVal vItem As IThreadEx) As Boolean Implements IThreadExCollection.Contains
            Return MyBase.Contains(vItem)
        End Function

        ''' <summary>
        ''' While workers are busy the clear is deferred: the flag is set and CancelSync waits for
        ''' the workers. OnRunWorkerCompleted then calls Clear(True) again, which takes the Else
        ''' branch once nothing is busy and resets the flag.
        ''' </summary>
        Public Overrides Sub Clear(ByVal disposing As Boolean)
            If IsBusy Then
                _vIsClearing = True

                CancelSync()
            Else
                _vIsClearing = False

                MyBase.Clear(disposing)
            End If
        End Sub

        ''' <summary>
        ''' Unsubscribes from every item before the base empties the list, so workers still running
        ''' no longer call back into this collection; nothing is logged when it is already empty.
        ''' </summary>
        Public Overrides Sub Clear()
            If Me.Count > 0 Then
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    [RemoveHandler](vThreadEx)
                Next
                MyBase.Clear()
                WriteLine(Me.ToString & " Clear")
            End If
        End Sub

        ''' <summary>
        ''' Removing first keeps subscription idempotent: adding the same worker twice still leaves
        ''' one handler per event, so its end of DoWork is not counted twice.
        ''' </summary>
        Private Sub [AddHandler](ByVal vThreadEx As IThreadEx)
            [RemoveHandler](vThreadEx)

            AddHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
            AddHandler CType(vThreadEx, ThreadEx)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
        End Sub

        Private Sub [RemoveHandler](ByVal vThreadEx As IThreadEx)
            RemoveHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
            RemoveHandler CType(vThreadEx, ThreadEx)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
        End Sub

        ''' <summary>
        ''' Builds a new array on every read, so callers may keep or change it without affecting the
        ''' collection.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property Items As IThreadEx() Implements IThreadExCollection.Items
            Get
                Dim vItems As New List(Of IThreadEx)
                For Each vItem As Object In MyBase.Items
                    vItems.Add(vItem)
                Next

                Return vItems.ToArray
            End Get
        End Property

        Default Public Overridable Shadows ReadOnly Property Item(ByVal vIndex As Integer) As IThreadEx Implements IThreadExCollection.Item
            Get
                Return MyBase.Item(vIndex)
            End Get
        End Property

        ''' <summary>
        ''' While workers are busy, only the disposing flag is set and the workers are cancelled;
        ''' OnRunWorkerCompleted later sees IsDisposing and finishes with DoDispose. Otherwise
        ''' disposal happens at once.
        ''' </summary>
        Public Overrides Sub Dispose()
            If IsDisposed Then
                Return
            Else
                _vIsDisposing = True
            End If

            If IsBusy Then
                CancelSync()
            Else
                DoDispose()
            End If
        End Sub

        ''' <summary>
        ''' The log line comes before BaseClass is cleared because WriteLine needs it. After
        ''' Clear(True) the wait handle is closed and dropped, so CancelSync cannot wait on it any
        ''' more.
        ''' </summary>
        Private Sub DoDispose()
            If IsDisposed Then
                Return
            Else
                Clear(True)
            End If

            WriteLine(Me.ToString & " Deleted")

            _vBaseClass = Nothing
            _vDoWorkEndAutoReset.Close()
            _vDoWorkEndAutoReset = Nothing

            MyBase.Dispose()
        End Sub

        Public Overrides Function ToString() As String
            ' Replaces the type name inside the base text with Name followed by "; State=" and the
            ' current State.
            Return MyBase.ToString.Replace(Me.GetType.Name, Me.Name & "; State=" & Me.State.ToString)
        End Function

#Region "Eventhandler"

        ''' <summary>
        ''' Names of workers that have reported the end of DoWork in the current round; emptied when
        ''' the round is complete so the next round starts fresh.
        ''' </summary>
        Private al As List(Of String)

        ''' <summary>
        ''' Starts unsignalled; one Set releases one WaitOne and the event resets itself, so each
        ''' completed round releases one CancelSync wait.
        ''' </summary>
        Private _vDoWorkEndAutoReset As New AutoResetEvent(False)
        ''' <summary>
        ''' Shared by the end-of-DoWork handler and RunWorkerAsync, so counting never overlaps the
        ''' starting of workers.
        ''' </summary>
        Private ReadOnly _vDoWorkEndLock As New Object
        ''' <summary>
        ''' Collects the names of workers whose DoWork has ended. Once every busy item has reported,
        ''' it releases the single waiter in CancelSync; an item that is not running, e.g. one never
        ''' started, reports nothing and counts as ended. Workers are counted by Name, so each one
        ''' needs a distinct name.
        ''' </summary>
        Private Sub ThreadEx__EDoWorkEndAutoReset(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            SyncLock _vDoWorkEndLock
                If al Is Nothing Then
                    al = New List(Of String)
                End If

                If Not al.Contains(CType(sender, IThreadEx).Name) Then
                    al.Add(CType(sender, IThreadEx).Name)
                End If

                ' Example: A and C busy, B never started. A reports, so al holds A, but C is busy
                ' and absent, so nothing is set. C reports, al holds A and C, B counts as not
                ' busy, the test passes and the waiter is released.
                If Me.Items.All(Function(vItem) Not vItem.IsBusy OrElse al.Contains(vItem.Name)) Then
                    al.Clear()

                    _vDoWorkEndAutoReset.Set()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Runs once per finished worker, but the collection-level event is raised only when no
        ''' item is still busy; its error comes from BaseClass and its cancelled flag from the
        ''' items' CancellationPending.
        ''' </summary>
        Private Sub ThreadEx__ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
            If Not IsBusy Then
                BaseClass.StopwatchID.Stop("CancelSync")

                OnRunWorkerCompleted(New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, Me.BaseClass.ErrorException, Me.CancellationPending))
            End If
        End Sub

#Region "IThreadExEvent"

        Public Event _EAbortRequested As INTERFACEs.IThreadExCollectionEvent._EAbortRequestedEventHandler Implements INTERFACEs.IThreadExCollectionEvent._EAbortRequested

        ''' <summary>
        ''' Raised by CancelSync before any item is asked to cancel, with Cancel already True.
        ''' </summary>
        Protected Overridable Sub OnAbortRequested(e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnAbortRequested
            WriteLine(System.Reflection.MethodBase.GetCurrentMethod.Name & " *** " & Me.Name & " ************* ")

            RaiseEvent _EAbortRequested(Me, e)
        End Sub


        Public Event _ERunWorkerCompleted As INTERFACEs.IThreadExCollectionEvent._ERunWorkerCompletedEventHandler Implements INTERFACEs.IThreadExCollectionEvent._ERunWorkerCompleted

        ''' <summary>
        ''' Logs the time of the CancelSync stopwatch, then finishes a deferred clear before
        ''' subscribers are told. A deferred disposal runs only after them, since DoDispose clears
        ''' BaseClass.
        ''' </summary>
        Protected Overridable Sub OnRunWorkerCompleted(e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnRunWorkerCompleted
            With BaseClass.StopwatchID

                WriteLine(System.Reflection.MethodBase.GetCurrentMethod.Name & " *** " & Me.Name & " ************* ")
                WriteLine("     <" & .LockID & "=" & .ElapsedMilliseconds & "ms>")

            End With

            If _vIsClearing Then
                Clear(True)
            End If

            RaiseEvent _ERunWorkerCompleted(Me, e)

            If IsDisposing Then
                DoDispose()
            End If
        End Sub


#End Region


#End Region

#Region "IBaseClass"

        ''' <summary>
        ''' Blocks the caller until all busy workers have signalled the end of their work. It does
        ''' nothing when no worker is busy or a cancellation is already pending, so calling it again
        ''' cannot start a second wait.
        ''' </summary>
        Public Overridable Sub CancelSync() Implements INTERFACEs.IThreadExCollectionFunction.CancelSync
            ' The stopwatch is restarted under the key CancelSync and stopped in
            ' ThreadEx__ERunWorkerCompleted, so the time logged runs from the cancel request to
            ' the last completion.
            If IsBusy AndAlso Not CancellationPending Then
                BaseClass.StopwatchID.Reset("CancelSync")
                BaseClass.StopwatchID.Start("CancelSync")

                OnAbortRequested(New System.ComponentModel.CancelEventArgs(True))

                For Each vItem As IThreadEx In Me
                    vItem.CancelAsync()
                Next

                'Warten bis alle Threads abgebrochen sind
                If IsBusy Then
                    ' Blocks the calling thread until ThreadEx__EDoWorkEndAutoReset finds that
                    ' every busy worker has reported.
                    _vDoWorkEndAutoReset.WaitOne()
                Else
                    ' All workers ended during the CancelAsync loop, so a signal the handler may
                    ' already have set is discarded and cannot release a later wait early.
                    _vDoWorkEndAutoReset.Reset()
                End If
            End If
        End Sub
        Private Sub DoCancel(ByVal vAsync As Boolean)

        End Sub

        Public Overridable Sub RunWorkerAsync() Implements INTERFACEs.IThreadExCollectionFunction.RunWorkerAsync
            ' Under the count's lock, so a worker that ends at once is not taken for the last one
            ' while the others are still being started.
            SyncLock _vDoWorkEndLock
                ' A signal left over from an earlier run must not release a later CancelSync.
                _vDoWorkEndAutoReset.Reset()
                For Each vItem As IThreadEx In Me
                    vItem.RunWorkerAsync(True)
                Next
            End SyncLock
        End Sub

        Private Sub SetThreadExCollection(ByVal value As INTERFACEs.IThreadExCollection) Implements INTERFACEs.IThreadExCollection.SetThreadExCollection
        End Sub

        ''' <summary>
        ''' Only stored here; logging, the stopwatch and the error passed with RunWorkerCompleted
        ''' all read it through BaseClass.
        ''' </summary>
        Private Sub SetBaseClass(ByVal value As IBaseClass) Implements INTERFACEs.IThreadExCollection.SetBaseClass
            _vBaseClass = value
        End Sub

#End Region

        ''' <summary>
        ''' Output appears only when Debug.Enabled_Threading is on. BaseClass must then be a
        ''' DALDATORBaseClass.
        ''' </summary>
        Private Sub WriteLine(ByVal value As String)
            If Debug.Enabled_Threading Then
                CType(BaseClass, DALDATORBaseClass).WriteLine(value)
            End If
        End Sub

#Region "IThreadExCollection"

        ''' <summary>
        ''' The collection serves as its own ThreadExCollection.
        ''' </summary>
        Public Overridable ReadOnly Property ThreadExCollection As IThreadExCollection Implements INTERFACEs.IThreadExCollection.ThreadExCollection
            Get
                Return Me
            End Get
        End Property


        Private _vBaseClass As IBaseClass
        Private _vIsClearing As Boolean
        Private _vIsDisposing As Boolean
        Private _vID As Integer

        Public ReadOnly Property BaseClass As INTERFACEs.IBaseClass Implements INTERFACEs.IThreadExCollection.BaseClass
            Get
                Return Me._vBaseClass
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base member so that the interface reports the base's disposed state.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IThreadExCollection.IsDisposed
            Get
                Return MyBase.IsDisposed
            End Get
        End Property


        Public ReadOnly Property IsDisposing As Boolean Implements IThreadExCollection.IsDisposing
            Get
                Return Me._vIsDisposing
            End Get
        End Property

        ''' <summary>
        ''' True as soon as any item has a cancellation pending; an empty collection gives False.
        ''' </summary>
        Public Overridable ReadOnly Property CancellationPending As Boolean Implements INTERFACEs.IThreadExCollectionProperty.CancellationPending
            Get
                For Each vThread As Object In Me
                    If CType(vThread, IThreadEx).CancellationPending Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property


        ''' <summary>
        ''' True while any item is busy; CancelSync, Clear and Dispose use it to choose between
        ''' acting at once and deferring.
        ''' </summary>
        Public Overridable ReadOnly Property IsBusy As Boolean Implements INTERFACEs.IThreadExCollectionProperty.IsBusy
            Get
                For Each vThread As Object In Me
                    If CType(vThread, IThreadEx).IsBusy Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property

        ''' <summary>
        ''' True if any item is alive; False when empty.
        ''' </summary>
        Public Overridable ReadOnly Property IsALive As Boolean Implements INTERFACEs.IThreadExCollectionProperty.IsALive
            Get
                For Each vThread As Object In Me
                    If CType(vThread, IThreadEx).IsAlive Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property ID As String Implements INTERFACEs.IThreadExCollectionProperty.ID
            Get
                Return _vID
            End Get
        End Property

        ''' <summary>
        ''' Type name followed by the ID value, used in the log lines and in ToString.
        ''' </summary>
        Public Overridable ReadOnly Property Name As String Implements INTERFACEs.IThreadExCollectionProperty.Name
            Get
                Return Me.GetType.Name & _vID
            End Get
        End Property

        ''' <summary>
        ''' Reports the State of the first busy item in list order; with none busy, an empty
        ''' collection is Unstarted and a non-empty one Stopped. Example: items [idle, busy and
        ''' Running] give Running.
        ''' </summary>
        Public Overridable ReadOnly Property State As System.Threading.ThreadState Implements INTERFACEs.IThreadExCollectionProperty.State
            Get
                'State via busy ermitteln
                For Each vThread As Object In Me
                    With CType(vThread, IThreadEx)
                        If .IsBusy Then
                            Return .State
                        End If
                    End With
                Next

                If Count = 0 Then
                    Return System.Threading.ThreadState.Unstarted
                Else
                    Return System.Threading.ThreadState.Stopped
                End If
            End Get
        End Property

#End Region

    End Class
End Namespace
