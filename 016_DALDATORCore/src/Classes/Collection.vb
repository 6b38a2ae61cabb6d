' Provides a list of objects with overridable add, remove, clear and dispose operations, and a
' subclass that runs a group of threads together. ObjectCollection decides membership through its
' two-argument Equals, so Contains and Remove use that test, and Clear(True) disposes items before
' dropping them. ThreadExCollection subscribes to each thread's end-of-work and completion events
' as items come in, and drops those subscriptions as items leave. CancelSync asks every thread to
' cancel and blocks on an AutoResetEvent that the end-of-work handler sets once all busy threads
' have reported. The completion handler then raises one collection-level completion, and it
' finishes any Clear or Dispose that was requested while threads were busy.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes


#Region "ObjectCollection"


<Serializable(), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class ObjectCollection : Inherits System.Collections.Generic.List(Of Object)
    Implements DALDATOR.Core.INTERFACEs.ICollectionEx

    ''' <summary>
    ''' Shared by all instances and subclasses: the parameterless constructor increments it and
    ''' takes the new value as the ID, and Dispose(True) decrements it. IDs can therefore repeat:
    ''' create A (ID 1) and B (ID 2), dispose B (counter back to 1), and the next instance gets ID 2
    ''' again.
    ''' </summary>
    Private Shared _vIDCounter As Integer
    Protected _vID As Integer
    Private _vIsDisposed As Boolean

    Private Sub CollectionEx_SetCollectionEx(value As INTERFACEs.ICollectionEx) Implements INTERFACEs.ICollectionEx.SetCollectionEx

    End Sub

    Public Shared Shadows Function XmlDeserialize(ByVal vXmlPath As String, vType As Type) As Object
        Return DALDATOR.Core.Classes.Basics.XmlDeserialize(vXmlPath, vType)
    End Function

    Public Sub New()
        _vIDCounter = _vIDCounter + 1
        _vID = _vIDCounter
    End Sub

    ''' <summary>
    ''' Does not touch the shared counter, so an instance made this way keeps ID 0.
    ''' </summary>
    Public Sub New(ByVal Collection As System.Collections.Generic.ICollection(Of Object))
        MyBase.New(Collection)
    End Sub

    ''' <summary>
    ''' Replaces the whole content through Clear and then AddRange, both overridable, so subclass
    ''' versions of those run here.
    ''' </summary>
    Public Overridable Shadows Sub SetRange(collection As IEnumerable(Of Object)) Implements ICollectionEx.SetRange
        Call Clear()
        Call AddRange(collection)
    End Sub

    Public Overridable Overloads Sub Add(vItem As Object) Implements ICollectionEx.Add
        MyBase.Add(vItem)
    End Sub

    Public Overridable Overloads Sub Clear() Implements ICollectionEx.Clear
        MyBase.Clear()
    End Sub

    Public Overridable Overloads Function Equals(vObject1 As Object, vObject2 As Object) As Boolean Implements ICollectionEx.Equals
        Return DALDATORBaseClass.Equals(vObject1, vObject2)
    End Function

    Public Overridable Overloads Function ToArray() As Object() Implements ICollectionEx.ToArray
        Return MyBase.ToArray
    End Function

    ''' <summary>
    ''' Adds items one at a time through the overridable Add(Object), so an override of Add sees
    ''' every item. A Nothing collection throws when the loop starts.
    ''' </summary>
    Public Overridable Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of Object)) Implements ICollectionEx.AddRange
        For Each vItem As Object In collection
            Me.Add(vItem)
        Next
    End Sub

    ''' <summary>
    ''' Removes every item that Equals reports as equal, not just the first, by copying the others
    ''' into a new list and replacing the content through SetRange. Example: items A, B, A with
    ''' Remove(A) leave B. The content is rebuilt even when nothing matches.
    ''' </summary>
    Public Overridable Overloads Sub Remove(vItem As Object) Implements ICollectionEx.Remove
        Dim vList As New List(Of Object)
        For Each vObj As Object In Me
            If Not Me.Equals(vItem, vObj) Then
                vList.Add(vObj)
            End If
        Next
        SetRange(vList)
    End Sub

    ''' <summary>
    ''' Disposes and removes items until the list is empty. Remove rebuilds the list underneath the
    ''' running For Each, so after each change of Count the loop restarts from the new first item.
    ''' Contains guards against an item that disposing already took out. The final Clear drops
    ''' anything left over. Items that are not IDisposable are removed without being disposed.
    ''' </summary>
    Public Overridable Overloads Sub Clear(disposing As Boolean) Implements ICollectionEx.Clear
        Dim vLoop As Boolean = True
        Do While vLoop
            vLoop = False
            For Each vObject As Object In Me
                Dim vCount As Integer = Me.Count
                If TypeOf vObject Is IDisposable Then
                    vObject.Dispose()
                End If
                If Contains(vObject) Then
                    Remove(vObject)
                End If
                ' Checked before the enumerator moves on, because continuing an enumeration after
                ' the list changed would throw. Contains and Remove use the same Equals test, so a
                ' removal always changes Count and triggers the restart.
                If vCount <> Count Then
                    vLoop = True
                    Exit For
                End If
            Next
        Loop
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Linear scan with the two-argument Equals. An empty list returns False without scanning.
    ''' </summary>
    Public Overridable Overloads Function Contains(vObject As Object) As Boolean Implements ICollectionEx.Contains
        If Count > 0 Then
            For Each vItem As Object In Me
                If Equals(vItem, vObject) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Cleanup runs once and only when called with True. The disposed flag is set in either case,
    ''' so a later call with True does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not IsDisposed Then
            If disposing Then
                Clear(True)
                _vIDCounter = _vIDCounter - 1
            End If
        End If
        _vIsDisposed = True
    End Sub

    Public Overridable Overloads Sub Dispose() Implements ICollectionEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Overrides Function ToString() As String
        ' Example: a live list of three gives {ObjectCollection, Count=3}, and after disposal it
        ' gives {ObjectCollection <Is Disposed>, Count=0}. Subclasses show their own type name.
        Return "{" & String.Format("{0}{1}, Count={2}", Me.GetType.Name, IIf(IsDisposed, " <Is Disposed>", ""), Count) & "}"
    End Function

    Public Overridable ReadOnly Property CollectionEx As ICollectionEx Implements ICollectionEx.CollectionEx
        Get
            Return Me
        End Get
    End Property

#Region "ICollectionEx"

    Public Overridable ReadOnly Property IsDisposed As Boolean Implements ICollectionEx.IsDisposed
        Get
            Return _vIsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a fresh array copy, so changes to that array do not reach the list. The
    ''' setter replaces the whole content via SetRange.
    ''' </summary>
    Public Overridable Overloads Property Items As Object() Implements ICollectionExProperty.Items
        Get
            Return ToArray()
        End Get
        Set(ByVal value As Object())
            Call SetRange(value)
        End Set
    End Property

    ''' <summary>
    ''' Each access copies the whole list through Items before indexing, so the cost grows with
    ''' Count. An index outside 0 to Count-1 throws.
    ''' </summary>
    Public Overridable Overloads ReadOnly Property Item(vIndex As Integer) As Object Implements ICollectionEx.Item
        Get
            Return Me.Items(vIndex)
        End Get
    End Property

    Public Overridable Overloads ReadOnly Property Count As Integer Implements ICollectionExProperty.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Overridable ReadOnly Property IsEmpty As Boolean Implements ICollectionEx.IsEmpty
        Get
            Return Me.Items.Count = 0
        End Get
    End Property

#End Region

End Class

#End Region

#Region "ThreadExCollection"

<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class ThreadExCollection : Inherits ObjectCollection
    Implements DALDATOR.Core.INTERFACEs.IThreadExCollection

    ''' <summary>
    ''' BaseClass is set first because WriteLine, when enabled, writes through it. ToString here
    ''' reports State Unstarted, since the list is still empty.
    ''' </summary>
    Public Sub New(vBaseClass As DALDATOR.Core.INTERFACEs.IBaseClass)
        Call SetBaseClass(vBaseClass)
        Call WriteLine(ToString & " Created")
    End Sub

    ''' <summary>
    ''' The item goes through the base Add(Object) and is then subscribed. Items must be the
    ''' concrete ThreadEx class, because [AddHandler] casts to it for the end-of-work event.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal vItem As DALDATOR.Core.INTERFACEs.IThreadEx) Implements DALDATOR.Core.INTERFACEs.IThreadExCollection.Add
        MyBase.Add(vItem)
        Call [AddHandler](vItem)
        Call WriteLine(vItem.ToString & " Added ")
    End Sub

    Public Overridable Overloads Sub Remove(ByVal vItem As DALDATOR.Core.INTERFACEs.IThreadEx) Implements DALDATOR.Core.INTERFACEs.IThreadExCollection.Remove
        MyBase.Remove(vItem)
        Call [RemoveHandler](vItem)
        Call WriteLine(vItem.ToString & " Removed ")
    End Sub

    ''' <summary>
    ''' The base AddRange adds items through Add(Object), which subscribes nothing, so handlers are
    ''' attached in a second pass. The collection is therefore enumerated twice.
    ''' </summary>
    Public Overridable Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of DALDATOR.Core.INTERFACEs.IThreadEx)) Implements DALDATOR.Core.INTERFACEs.IThreadExCollection.AddRange
        MyBase.AddRange(collection)
        For Each vThreadEx As DALDATOR.Core.INTERFACEs.IThreadEx In collection
            Call [AddHandler](vThreadEx)
        Next
    End Sub

    ''' <summary>
    ''' The base SetRange first calls the overridden Clear, which unsubscribes the old items, and
    ''' then adds the new ones. This loop subscribes the new items.
    ''' </summary>
    Public Overridable Overloads Sub SetRange(collection As IEnumerable(Of IThreadEx)) Implements IThreadExCollection.SetRange
        MyBase.SetRange(collection)
        For Each vThreadEx As IThreadEx In collection
            Call [AddHandler](vThreadEx)
        Next
    End Sub

    Public Overridable Overloads Function Contains(vItem As IThreadEx) As Boolean Implements IThreadExCollection.Contains
        Return MyBase.Contains(vItem)
    End Function


    ''' <summary>
    ''' While threads run, the clear is deferred: the flag is set and CancelSync blocks until the
    ''' threads end. OnRunWorkerCompleted then performs Clear(True) once the last thread completes.
    ''' When no thread is busy, items are disposed and removed at once.
    ''' </summary>
    Public Overrides Sub Clear(disposing As Boolean) Implements ICollectionEx.Clear
        If IsBusy Then
            _vIsClearing = True
            CancelSync()
        Else
            _vIsClearing = False
            MyBase.Clear(disposing)
        End If
    End Sub

    ''' <summary>
    ''' Unsubscribes every item before emptying the list, so removed threads no longer call back
    ''' into this collection. On an empty list nothing happens and nothing is logged.
    ''' </summary>
    Public Overrides Sub Clear() Implements IThreadExCollection.Clear
        If Count > 0 Then
            For Each vThreadEx As DALDATOR.Core.INTERFACEs.IThreadEx In Me
                Call [RemoveHandler](vThreadEx)
            Next
            MyBase.Clear()
            Call WriteLine(ToString & " Clear")
        End If
    End Sub

    Private Overloads Sub [AddHandler](ByVal vThreadEx As DALDATOR.Core.INTERFACEs.IThreadEx)
        ' Removing first keeps exactly one subscription per thread, so an item that is added
        ' twice, or re-added by SetRange, still triggers each handler once per event.
        Call [RemoveHandler](vThreadEx)
        AddHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
        AddHandler DirectCast(vThreadEx, DALDATOR.Core.Classes.ThreadEx)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
    End Sub

    Private Overloads Sub [RemoveHandler](ByVal vThreadEx As DALDATOR.Core.INTERFACEs.IThreadEx)
        RemoveHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
        RemoveHandler DirectCast(vThreadEx, DALDATOR.Core.Classes.ThreadEx)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
    End Sub

    ''' <summary>
    ''' Copies the base array into an IThreadEx array. An item that is not an IThreadEx makes the
    ''' conversion throw.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property Items As DALDATOR.Core.INTERFACEs.IThreadEx() Implements INTERFACEs.IThreadExCollection.Items
        Get
            Dim vList As New List(Of DALDATOR.Core.INTERFACEs.IThreadEx)
            For Each vObject As Object In MyBase.Items
                vList.Add(vObject)
            Next
            Return vList.ToArray
        End Get
    End Property

    Default Public Overridable Shadows ReadOnly Property Item(vIndex As Integer) As DALDATOR.Core.INTERFACEs.IThreadEx Implements INTERFACEs.IThreadExCollection.Item
        Get
            Return DirectCast(MyBase.Item(vIndex), DALDATOR.Core.INTERFACEs.IThreadEx)
        End Get
    End Property

#Region "IDisposable Support"
    Private _vBaseClass As DALDATOR.Core.INTERFACEs.IBaseClass
    Private _vIsClearing As Boolean
    Private _vIsDisposing As Boolean

    ''' <summary>
    ''' Uses the same deferral as Clear: while threads are busy it marks the collection as disposing
    ''' and cancels, and DoDispose runs later from OnRunWorkerCompleted. When nothing is busy it
    ''' disposes at once. A call on a disposed instance does nothing.
    ''' </summary>
    Public Overrides Sub Dispose() Implements INTERFACEs.ICollectionEx.Dispose
        If Not IsDisposed Then
            _vIsDisposing = True
            If IsBusy Then
                CancelSync()
            Else
                DoDispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Items are disposed while BaseClass is still set, and the log line is
    ''' written before BaseClass is dropped. The base Dispose comes last; by then the list is empty,
    ''' so its own Clear(True) does nothing and logs nothing.
    ''' </summary>
    Private Sub DoDispose()
        If Not IsDisposed Then
            Clear(True)
            Call WriteLine(Me.ToString & " Deleted")
            _vBaseClass = Nothing
            _vDoWorkEndAutoReset.Close()
            _vDoWorkEndAutoReset = Nothing
            MyBase.Dispose()
        End If
    End Sub

#End Region

    Public Overrides Function ToString() As String
        ' Example: a collection with ID 3 whose first busy thread is Running gives
        ' {ThreadExCollection3; State=Running, Count=2}.
        Return MyBase.ToString.Replace(Me.GetType.Name, Name & "; State=" & State.ToString)
    End Function

    ''' <summary>
    ''' Starts unsignaled. After Set it stays signaled until one WaitOne consumes it, so
    ''' RunWorkerAsync resets it: a Set with no waiter must not release a later CancelSync.
    ''' </summary>
    Dim _vDoWorkEndAutoReset As New System.Threading.AutoResetEvent(False)
    Dim _vFinishedThreadNames As List(Of String)
    ''' <summary>
    ''' Counts distinct names of threads whose work has ended; once every busy thread has ended,
    ''' the event releases CancelSync. Example: with three running threads, the third distinct name
    ''' sets it; a thread that is not running, e.g. one never started, reports nothing and counts
    ''' as ended. Names must be unique within the collection, because a repeated name is counted
    ''' only once.
    ''' </summary>
    Private Sub ThreadEx__EDoWorkEndAutoReset(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        ' Threads end at about the same time on their own threads, so the list is used under a lock.
        SyncLock _vDoWorkEndAutoReset
            If _vFinishedThreadNames Is Nothing Then
                _vFinishedThreadNames = New List(Of String)
            End If
            If Not _vFinishedThreadNames.Contains(CType(sender, IThreadEx).Name) Then
                _vFinishedThreadNames.Add(CType(sender, IThreadEx).Name)
            End If

            If Items.All(Function(vThreadEx) Not vThreadEx.IsBusy OrElse _vFinishedThreadNames.Contains(vThreadEx.Name)) Then
                ' Emptied for the next run, so names recorded in this run do not count toward it.
                _vFinishedThreadNames.Clear()
                _vDoWorkEndAutoReset.Set()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Raised once per finished thread, but only a completion that leaves no thread busy acts. It
    ''' stops the CancelSync stopwatch and raises the collection's own completion with no result and
    ''' the base class's error. Cancelled is True when any thread still has a cancellation pending.
    ''' </summary>
    Private Sub ThreadEx__ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If Not IsBusy Then
            BaseClass.StopwatchID.Stop("CancelSync")
            OnRunWorkerCompleted(New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, BaseClass.ErrorException, CancellationPending))
        End If
    End Sub

#Region "_EAbortRequested"

    Public Event _EAbortRequested(sender As Object, e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExCollectionEvent._EAbortRequested

    Protected Overridable Overloads Sub OnAbortRequested(e As System.ComponentModel.CancelEventArgs)
        WriteLine(System.Reflection.MethodInfo.GetCurrentMethod().Name & " *** " & Name & " ************* ")
        RaiseEvent _EAbortRequested(Me, e)
    End Sub

    Private Sub IThreadExCollectionEvent_OnAbortRequested(e As System.ComponentModel.CancelEventArgs) Implements IThreadExCollectionEvent.OnAbortRequested
        OnAbortRequested(e)
    End Sub

#End Region

#Region "_ERunWorkerCompleted"

    Public Event _ERunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExCollectionEvent._ERunWorkerCompleted

    ''' <summary>
    ''' Logs the elapsed time of the BaseClass stopwatch. A clear deferred while threads were busy
    ''' is finished before subscribers are told of completion. A deferred dispose runs only after
    ''' they have been told, so handlers still see a live collection.
    ''' </summary>
    Protected Overridable Overloads Sub OnRunWorkerCompleted(e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim vStopwatchID As DALDATOR.Core.INTERFACEs.IStopwatchID = BaseClass.StopwatchID
        WriteLine(System.Reflection.MethodInfo.GetCurrentMethod().Name & " *** " & Name & " ************* ")
        WriteLine("     <" & vStopwatchID.LockID & "=" & vStopwatchID.ElapsedMilliseconds & "ms>")
        vStopwatchID = Nothing
        If _vIsClearing Then
            Call Clear(True)
        End If
        RaiseEvent _ERunWorkerCompleted(Me, e)
        If IsDisposing Then
            DoDispose()
        End If
    End Sub

    Private Sub IThreadExCollectionEvent_OnRunWorkerCompleted(e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements IThreadExCollectionEvent.OnRunWorkerCompleted
        OnRunWorkerCompleted(e)
    End Sub

#End Region

#Region "IThreadExCollection"

    Private Sub ThreadExCollection_SetThreadExCollection(value As IThreadExCollection) Implements IThreadExCollection.SetThreadExCollection

    End Sub

    Private Sub SetBaseClass(value As INTERFACEs.IBaseClass) Implements IThreadExCollection.SetBaseClass
        _vBaseClass = value
    End Sub

    ''' <summary>
    ''' Does nothing when no thread is busy or a cancellation is already pending. A second call
    ''' therefore neither restarts the stopwatch nor waits again.
    ''' </summary>
    Public Overridable Overloads Sub CancelSync() Implements IThreadExCollection.CancelSync
        If IsBusy AndAlso Not CancellationPending Then
            BaseClass.StopwatchID.Reset("CancelSync")
            BaseClass.StopwatchID.Start("CancelSync")
            ' Subscribers hear of the abort before any thread is asked to cancel.
            OnAbortRequested(New System.ComponentModel.CancelEventArgs(True))
            For Each vThreadEx As DALDATOR.Core.INTERFACEs.IThreadEx In Me
                ' Every item is asked to cancel, including items that are not running.
                vThreadEx.CancelAsync()
            Next
            ' Blocks with no timeout until every running thread has reported the end of its work;
            ' if all threads have already stopped, the wait is skipped.
            If IsBusy Then
                _vDoWorkEndAutoReset.WaitOne()
            End If
        End If

    End Sub

    Private Overloads Sub DoCancel(vAsync As Boolean)

    End Sub

    Public Overridable Overloads Sub RunWorkerAsync() Implements IThreadExCollection.RunWorkerAsync
        ' Under the count's lock, so a thread that ends at once is not taken for the last one while
        ' the others are still being started.
        SyncLock _vDoWorkEndAutoReset
            _vDoWorkEndAutoReset.Reset()
            For Each vThreadEx As IThreadEx In Me
                ' Items must also implement IThreadExFunction, or the cast throws.
                CType(vThreadEx, IThreadExFunction).RunWorkerAsync(True)
            Next
        End SyncLock
    End Sub

    Private Overloads Sub WriteLine(ByVal value As String)
        ' When this output is enabled, BaseClass must be a DALDATORBaseClass, or CType throws.
        If Debug.Enabled_Threading Then
            CType(BaseClass, DALDATORBaseClass).WriteLine(value)
        End If
    End Sub

    Public Overridable ReadOnly Property ThreadExCollection As IThreadExCollection Implements IThreadExCollection.ThreadExCollection
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property BaseClass As IBaseClass Implements IThreadExCollection.BaseClass
        Get
            Return _vBaseClass
        End Get
    End Property

    Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements IThreadExCollection.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    Public ReadOnly Property IsDisposing As Boolean Implements IThreadExCollection.IsDisposing
        Get
            Return _vIsDisposing
        End Get
    End Property

    Public Overridable ReadOnly Property CancellationPending As Boolean Implements IThreadExCollection.CancellationPending
        Get
            For Each vThreadEx As IThreadEx In Me
                If vThreadEx.CancellationPending Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any item is busy, and False for an empty list. CancellationPending and
    ''' IsALive follow the same any-item rule.
    ''' </summary>
    Public Overridable ReadOnly Property IsBusy As Boolean Implements IThreadExCollection.IsBusy
        Get
            For Each vThreadEx As IThreadEx In Me
                If vThreadEx.IsBusy Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsALive As Boolean Implements IThreadExCollection.IsALive
        Get
            For Each vThreadEx As IThreadEx In Me
                If vThreadEx.IsAlive Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The integer ID returned as text; for example, 3 gives "3".
    ''' </summary>
    Public Overridable Overloads ReadOnly Property ID As String Implements IThreadExCollection.ID
        Get
            Return _vID
        End Get
    End Property

    ''' <summary>
    ''' Example: when the shared counter gave this instance ID 3, the name is ThreadExCollection3.
    ''' </summary>
    Public Overridable ReadOnly Property Name As String Implements INTERFACEs.IThreadExCollection.Name
        Get
            Return Me.GetType.Name & _vID
        End Get
    End Property

    ''' <summary>
    ''' Reports the state of the first busy thread in list order. Otherwise it returns Unstarted for
    ''' an empty list, and Stopped for a non-empty one even if its threads were never started.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property State As System.Threading.ThreadState Implements IThreadExCollection.State
        Get
            For Each vThreadEx As IThreadEx In Me
                If vThreadEx.IsBusy Then
                    Return vThreadEx.State
                End If
            Next
            If Count = 0 Then
                Return System.Threading.ThreadState.Unstarted
            End If
            Return System.Threading.ThreadState.Stopped
        End Get
    End Property

#End Region

End Class

#End Region

End Namespace
