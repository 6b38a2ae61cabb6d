' Groups ThreadEx workers so they can be started, cancelled and awaited as one unit, and reports a
' single completion when the last one finishes. Each member's work-end reports are counted by name
' under _vDoWorkEndLock and release the AutoResetEvent that CancelSync waits on. Member completion
' reports become the collection's own _ERunWorkerCompleted once no member is busy. Clear and
' Dispose called while workers are busy only set _vIsClearing or _vIsDisposing and start a cancel,
' and OnRunWorkerCompleted later finishes that clear or dispose. The IBaseClass given to the
' constructor supplies the stopwatch, the error and the trace output.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Threading

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.BaseClassEx
Imports DALDATOR.Core.BaseClass

Namespace Classes
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
     <TypeConverter(GetType(ExpandableObjectConverter))> _
     Public Class DALDATORThreadExCollection
        Inherits DALDATORBaseCollectionClass
        Implements IThreadExCollection

#Region " IThreadExCollection "

#Region " ThreadEx "

#Region " Events "

#Region " ThreadEx "

        ''' <summary>
        ''' Each worker reports the end of its work here. Members are counted by Name, so two
        ''' members with the same Name count once. The wait in CancelSync is released only when
        ''' every busy member has reported; a member that is not running, e.g. one never started,
        ''' reports nothing and counts as ended.
        ''' </summary>
        Private Sub ThreadEx__EDoWorkEndAutoReset(ByVal sender As Object, ByVal e As DoWorkEventArgs)

            SyncLock Me._vDoWorkEndLock

                If Me._vDoWorkEndNames Is Nothing Then
                    Me._vDoWorkEndNames = New List(Of String)
                End If

                ' The sender is cast to IThreadEx for its Name, and a name already listed is not
                ' added again.
                If Not Me._vDoWorkEndNames.Contains(CType(sender, IThreadEx).Name) Then
                    Me._vDoWorkEndNames.Add(CType(sender, IThreadEx).Name)
                End If

                ' The list is cleared before Set so the next cancel round counts from zero. For
                ' example, with 3 running members the third distinct name sets the event.
                If Me.Items.All(Function(vThreadEx) Not vThreadEx.IsBusy OrElse Me._vDoWorkEndNames.Contains(vThreadEx.Name)) Then
                    Me._vDoWorkEndNames.Clear()
                    Me._vDoWorkEndAutoReset.Set()
                End If

            End SyncLock

        End Sub

        ''' <summary>
        ''' Every member's completion arrives here, but only a completion that finds no member busy
        ''' does anything. It stops the CancelSync stopwatch and raises the collection's completion
        ''' with BaseClass.ErrorException as the error, CancellationPending as the cancelled flag
        ''' and no result.
        ''' </summary>
        Private Sub ThreadEx__ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

            If Not Me.IsBusy Then
                Me.BaseClass.StopwatchID.Stop("CancelSync")
                Me.OnRunWorkerCompleted(New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, Me.BaseClass.ErrorException, Me.CancellationPending))
            End If

        End Sub

#End Region

#End Region

#Region " Private "

        Private Sub AddHandler_ThreadEx(ByVal vThreadEx As IThreadEx)

            ' Removing first means a worker added again through Add, AddRange or SetRange ends
            ' with one subscription per handler, not two.
            RemoveHandler_ThreadEx(vThreadEx)

            AddHandler vThreadEx._ERunWorkerCompleted, AddressOf Me.ThreadEx__ERunWorkerCompleted
            ' The cast requires every member to be a DALDATORThreadEx. Any other IThreadEx throws
            ' InvalidCastException here.
            AddHandler CType(vThreadEx, ThreadEx)._EDoWorkEndAutoReset, AddressOf Me.ThreadEx__EDoWorkEndAutoReset

        End Sub

        Private Sub RemoveHandler_ThreadEx(ByVal vThreadEx As IThreadEx)

            RemoveHandler vThreadEx._ERunWorkerCompleted, AddressOf Me.ThreadEx__ERunWorkerCompleted
            ' Uses the same ThreadEx cast as AddHandler_ThreadEx, so a member of another type
            ' throws here too.
            RemoveHandler CType(vThreadEx, ThreadEx)._EDoWorkEndAutoReset, AddressOf Me.ThreadEx__EDoWorkEndAutoReset

        End Sub

#End Region

#Region " Public "

#Region " Write "

        ''' <summary>
        ''' Blocks the caller until every busy worker has reported the end of its work. It returns at
        ''' once when nothing is busy or a cancel is already pending, so a second call does not wait
        ''' again.
        ''' </summary>
        Public Overridable Sub CancelSync() Implements INTERFACEs.IThreadExCollection.CancelSync

            If Not Me.IsBusy OrElse Me.CancellationPending Then Exit Sub

            ' The stopwatch keyed CancelSync is restarted here and stopped in
            ' ThreadEx__ERunWorkerCompleted; OnRunWorkerCompleted traces its elapsed time.
            Me.BaseClass.StopwatchID.Reset("CancelSync")
            Me.BaseClass.StopwatchID.Start("CancelSync")

            ' Listeners receive the abort request, with Cancel set to True, before any worker is
            ' asked to cancel.
            Me.OnAbortRequested(New System.ComponentModel.CancelEventArgs(True))

            For Each vThreadEx As IThreadEx In Me
                ' Every member is asked to cancel, including those that are not busy.
                vThreadEx.CancelAsync()
            Next

            ' Workers can finish between the guard and this check. If all have finished, their
            ' reports may already have set the event, so Reset clears it; a leftover signal would
            ' release a later wait at once. Otherwise WaitOne blocks until the report of the last
            ' busy worker calls Set.
            If Me.IsBusy Then
                Me._vDoWorkEndAutoReset.WaitOne()
            Else
                Me._vDoWorkEndAutoReset.Reset()
            End If

        End Sub

        Private Sub DoCancel(ByVal vAsync As Boolean)
        End Sub

#End Region

#End Region

#End Region

#Region " IThreadExCollectionEvent "

#Region " Declaration "

        Public Event _EAbortRequested As INTERFACEs.IThreadExCollectionEvent._EAbortRequestedEventHandler Implements INTERFACEs.IThreadExCollectionEvent._EAbortRequested

        Public Event _ERunWorkerCompleted As INTERFACEs.IThreadExCollectionEvent._ERunWorkerCompletedEventHandler Implements INTERFACEs.IThreadExCollectionEvent._ERunWorkerCompleted

#End Region

#Region " On "

        Protected Overridable Sub OnAbortRequested(ByVal e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnAbortRequested

            Me.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().Name & " *** " & Me.Name & " ************* ")

            RaiseEvent _EAbortRequested(Me, e)

        End Sub

        ''' <summary>
        ''' Order matters here. The elapsed time is traced, any Clear deferred by Clear(disposing)
        ''' is completed, and listeners are told. Only after that does a deferred Dispose release
        ''' BaseClass and the wait event.
        ''' </summary>
        Protected Overridable Sub OnRunWorkerCompleted(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnRunWorkerCompleted

            With Me.BaseClass.StopwatchID
                Me.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().Name & " *** " & Me.Name & " ************* ")
                Me.WriteLine("     <" & .LockID & "=" & .ElapsedMilliseconds & "ms>")
            End With

            If Me._vIsClearing Then
                ' Passes True whatever disposing value the deferred call received. Nothing is busy
                ' now, so this call resets _vIsClearing and clears the base.
                Me.Clear(True)
            End If

            RaiseEvent _ERunWorkerCompleted(Me, e)

            If Me.IsDisposing Then
                Me.DoDispose()
            End If

        End Sub

#End Region

#End Region

#Region " Set "

        Private Sub SetThreadExCollection(ByVal value As INTERFACEs.IThreadExCollection) Implements INTERFACEs.IThreadExCollection.SetThreadExCollection

        End Sub

        Private Sub SetBaseClass(ByVal value As IBaseClass) Implements INTERFACEs.IThreadExCollection.SetBaseClass

            Me._vBaseClass = value

        End Sub

#End Region

#End Region

#Region " Properties "

        Public Overridable ReadOnly Property ThreadExCollection() As INTERFACEs.IThreadExCollection Implements IThreadExCollection.ThreadExCollection

            Get
                Return Me
            End Get

        End Property

#End Region

#Region " IBaseClass "

#Region " Write "

        Public Overridable Sub RunWorkerAsync() Implements INTERFACEs.IThreadExCollection.RunWorkerAsync

            ' Under the count's lock, so a worker that ends at once is not taken for the last one
            ' while the others are still being started.
            SyncLock Me._vDoWorkEndLock
                ' A signal left over from an earlier run must not release a later CancelSync.
                Me._vDoWorkEndAutoReset.Reset()
                For Each vThreadEx As IThreadEx In Me
                    vThreadEx.RunWorkerAsync(True)
                Next
            End SyncLock

        End Sub

        Private Sub WriteLine(ByVal value As String)

            ' Traces only when Debug.Enabled_Threading is set, and the cast requires BaseClass to
            ' be a DALDATORBaseClass.
            If Debug.Enabled_Threading Then
                CType(Me.BaseClass, DALDATORBaseClass).WriteLine(value)
            End If

        End Sub

#End Region

#End Region

#Region " Properties "

#Region " IThreadExCollection "

        Public ReadOnly Property BaseClass() As IBaseClass Implements INTERFACEs.IThreadExCollection.BaseClass

            Get
                Return Me._vBaseClass
            End Get

        End Property

#Region " Read "

        Public Overridable Overloads ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IThreadExCollection.IsDisposed

            Get
                Return MyBase.IsDisposed
            End Get

        End Property

        ReadOnly Property IsDisposing() As Boolean Implements INTERFACEs.IThreadExCollection.IsDisposing

            Get
                Return Me._vIsDisposing
            End Get

        End Property

        ''' <summary>
        ''' True as soon as any member has a cancel pending; False for an empty collection.
        ''' </summary>
        Public Overridable ReadOnly Property CancellationPending() As Boolean Implements IThreadExCollection.CancellationPending

            Get
                For Each vItem As IThreadEx In Me
                    If vItem.CancellationPending Then
                        Return True
                    End If
                Next
                Return False
            End Get

        End Property

        ''' <summary>
        ''' True while any member is busy. An empty collection is never busy, so CancelSync,
        ''' Clear(disposing) and Dispose take their idle paths for it.
        ''' </summary>
        Public Overridable ReadOnly Property IsBusy() As Boolean Implements IThreadExCollection.IsBusy

            Get

                For Each vItem As IThreadEx In Me
                    If vItem.IsBusy Then
                        Return True
                    End If
                Next
                Return False

            End Get

        End Property

        ''' <summary>
        ''' Applies the same any-member rule as IsBusy, using each worker's IsAlive.
        ''' </summary>
        Public Overridable ReadOnly Property IsALive() As Boolean Implements IThreadExCollection.IsALive

            Get

                For Each vItem As IThreadEx In Me
                    If vItem.IsAlive Then
                        Return True
                    End If
                Next
                Return False

            End Get

        End Property

        Public Overridable ReadOnly Property ID() As String Implements INTERFACEs.IThreadExCollection.ID

            Get
                Return Me._vID
            End Get

        End Property

        ''' <summary>
        ''' Joins the runtime type name and _vID; ToString uses this to replace the type name in the
        ''' base text.
        ''' </summary>
        Public Overridable ReadOnly Property Name() As String Implements INTERFACEs.IThreadExCollection.Name

            Get
                Return [GetType].Name & Me._vID
            End Get

        End Property

        ''' <summary>
        ''' Reports the state of the first busy member in enumeration order. An empty collection
        ''' reports Unstarted, and members that are all idle report Stopped.
        ''' </summary>
        Public Overridable ReadOnly Property State() As System.Threading.ThreadState Implements IThreadExCollection.State

            Get

                For Each vItem As IThreadEx In Me
                    If vItem.IsBusy Then
                        Return vItem.State
                    End If
                Next

                If Count = 0 Then
                    Return System.Threading.ThreadState.Unstarted
                End If

                Return System.Threading.ThreadState.Stopped

            End Get

        End Property

#End Region

#End Region

#End Region

#Region " Constructors "

        Public Sub New(ByVal vBaseClass As IBaseClass)

            ' BaseClass is set first because WriteLine reads it, and the trace line's ToString
            ' builds Name and State.
            Me.SetBaseClass(vBaseClass)

            Me.WriteLine(Me.ToString & " Created")

        End Sub

#End Region

#Region " Methods "

#Region " IThreadExCollection "

#Region " Write "

#Region " Add Remove Public "

        Public Overridable Sub Add(ByVal vItem As IThreadEx) Implements IThreadExCollection.Add

            ' The base add comes before the subscription, so the worker is already a member when
            ' its first report arrives.
            MyBase.Add(vItem)

            AddHandler_ThreadEx(vItem)

            WriteLine(vItem.ToString & " Added ")

        End Sub

        Public Overridable Sub Remove(ByVal vItem As IThreadEx) Implements IThreadExCollection.Remove

            MyBase.Remove(vItem)

            RemoveHandler_ThreadEx(vItem)

            WriteLine(vItem.ToString & " Removed ")

        End Sub

        ''' <summary>
        ''' The sequence is enumerated twice, once by the base and once here, so a lazily built
        ''' sequence must yield the same workers both times.
        ''' </summary>
        Public Overridable Shadows Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of IThreadEx)) Implements INTERFACEs.IThreadExCollection.AddRange

            MyBase.AddRange(collection)

            For Each vThreadEx As IThreadEx In collection
                AddHandler_ThreadEx(vThreadEx)
            Next

        End Sub

        ''' <summary>
        ''' Subscribes the workers of the new sequence, enumerating it a second time after the base
        ''' has taken it.
        ''' </summary>
        Public Overridable Shadows Sub SetRange(ByVal collection As System.Collections.Generic.IEnumerable(Of IThreadEx)) Implements INTERFACEs.IThreadExCollection.SetRange

            MyBase.SetRange(collection)

            For Each vThreadEx As IThreadEx In collection
                AddHandler_ThreadEx(vThreadEx)
            Next

        End Sub

#End Region

#End Region

#Region " Read "

        Public Overridable Function Contains(ByVal vItem As INTERFACEs.IThreadEx) As Boolean Implements INTERFACEs.IThreadExCollection.Contains

            Return MyBase.Contains(vItem)

        End Function

#Region " Dispose Clear Public "

        ''' <summary>
        ''' While workers run, clearing is deferred: the flag is set and a cancel started, and
        ''' OnRunWorkerCompleted calls Clear(True) once the last worker completes. When idle, the
        ''' flag is reset and the base clears at once.
        ''' </summary>
        Public Overrides Sub Clear(ByVal disposing As Boolean)

            If Me.IsBusy Then
                Me._vIsClearing = True
                Me.CancelSync()
            Else
                Me._vIsClearing = False
                MyBase.Clear(disposing)
            End If

        End Sub

#End Region

#Region " Clear Public "

        Public Overrides Sub Clear()

            ' An empty collection returns before any trace line is written.
            If Me.Count <= 0 Then Exit Sub

            ' Handlers are detached before the base empties the collection, since afterwards the
            ' old members can no longer be enumerated from it.
            For Each vThreadEx As IThreadEx In Me
                RemoveHandler_ThreadEx(vThreadEx)
            Next
            MyBase.Clear()
            WriteLine(Me.ToString & " Clear")

        End Sub

#End Region

#End Region

#End Region

#Region " Dispose "

        Public Overrides Sub Dispose()

            If Me.IsDisposed Then Exit Sub

            ' The flag makes OnRunWorkerCompleted call DoDispose after a busy collection's cancel
            ' completes; an idle collection is disposed at once.
            Me._vIsDisposing = True

            If Me.IsBusy Then
                Me.CancelSync()
            Else
                Me.DoDispose()
            End If

        End Sub

        Private Sub DoDispose()

            If Me.IsDisposed Then Exit Sub

            ' Clears before releasing anything, and traces before BaseClass is set to Nothing,
            ' because WriteLine reads BaseClass.
            Me.Clear(True)

            Me.WriteLine(Me.ToString & " Deleted")

            Me._vBaseClass = Nothing
            Me._vDoWorkEndAutoReset.Close()
            Me._vDoWorkEndAutoReset = Nothing

            MyBase.Dispose()

        End Sub

#End Region

        Public Overrides Function ToString() As String

            ' Swaps the type name in the base text for Name, followed by "; State=" and the
            ' current State, for example "; State=Stopped" when no member is busy.
            Return MyBase.ToString.Replace(Me.GetType.Name, Me.Name & "; State=" & Me.State.ToString)

        End Function

#Region " Private "

        Private _vBaseClass As IBaseClass
        ''' <summary>
        ''' Starts unsignalled; one Set releases one WaitOne in CancelSync and then resets itself.
        ''' </summary>
        Private _vDoWorkEndAutoReset As AutoResetEvent = New AutoResetEvent(False)
        ''' <summary>
        ''' Created on the first work-end report and emptied each time the event is set.
        ''' </summary>
        Private _vDoWorkEndNames As List(Of String)
        ''' <summary>
        ''' Guards the name list and stops RunWorkerAsync's start loop and the work-end count from
        ''' interleaving.
        ''' </summary>
        Private ReadOnly _vDoWorkEndLock As New Object
        Private _vIsClearing As Boolean
        Private _vIsDisposing As Boolean

#End Region

#Region " Properties "

#Region " IThreadExCollection "

        Public Overridable ReadOnly Property Items() As IThreadEx() Implements INTERFACEs.IThreadExCollection.Items

            Get

                ' Builds a fresh array on each read, so the caller may change it without affecting
                ' the collection.
                Dim vList As New List(Of IThreadEx)
                Dim vItem As IThreadEx
                For Each vObject As Object In MyBase.Items
                    ' Option Strict Off lets this assignment convert implicitly, and an element
                    ' that is not an IThreadEx throws InvalidCastException at run time.
                    vItem = vObject
                    vList.Add(vItem)
                Next
                Return vList.ToArray

            End Get

        End Property

        Default Public Overridable ReadOnly Property Item(ByVal vIndex As Integer) As IThreadEx Implements INTERFACEs.IThreadExCollection.Item

            Get
                Return CType(MyBase.Item(vIndex), IThreadEx)
            End Get

        End Property

#End Region

#End Region

#End Region

    End Class

End Namespace
