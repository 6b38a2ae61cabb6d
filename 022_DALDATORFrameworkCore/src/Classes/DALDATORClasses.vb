' Keeps typed collections of objects and passes their members' events on as the collection's own.
' A switch-contact collection, kept out of the build by the #If False block, forwards its
' contacts' threshold, name and color changes as one edited event and finds the contact that
' applies to a value. ThreadExCollection starts, cancels, clears and disposes a group of worker
' threads as one unit. Each member thread is hooked to two events: its end-of-work report goes
' into a shared name list, and under _vDoWorkEndLock that list releases the wait in CancelSync.
' Its completion event raises the collection's own completion only once no member is busy any
' more. Clear and Dispose called while threads run only request cancellation and set _vIsClearing
' or _vIsDisposing, and OnRunWorkerCompleted finishes the clear or the disposal later.
Option Explicit On
Option Infer Off
Imports System.Threading

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Functions
Imports DALDATOR.Framework.Core.Enumerations
Imports DALDATOR.Framework.Core.CustomEventArgs
Imports DALDATOR.Framework.Core.Attributes
Imports System.Reflection

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
#If False Then ' DALDATORSwitchContactCollection is built from 016_DALDATORCore/src/Classes/DALDATORSwitchContactCollection.vb
    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class DALDATORSwitchContactCollection
        Inherits DALDATORBaseCollectionClass
        Implements INTERFACEs.ISwitchContactCollection

#Region "        EVENTs"

        ''' <summary>
        ''' The threshold, name and color handlers all forward to OnSwitchContactEditted, so a
        ''' listener gets one kind of event whichever field changed. The sender it receives is the
        ''' collection, not the contact.
        ''' </summary>
        Private Sub SwitchContact_ThresholdChanged(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Private Sub SwitchContact_NameChanged(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Private Sub SwitchContact_ColorChanged(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs)
            OnSwitchContactEditted(e)
        End Sub

        Public Event _ESwitchContactEditted(sender As Object, e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactCollectionEvent._ESwitchContactEditted
        Public Sub OnSwitchContactEditted(ByVal e As DALDATOR.Framework.Core.EventArgs.SwitchContactEventArgs) Implements INTERFACEs.ISwitchContactCollectionEvent.OnSwitchContactEditted
            RaiseEvent _ESwitchContactEditted(Me, e)
        End Sub

#End Region

#Region "        INTERNAL"

        Private Sub SetSwitchContactCollection(ByVal value As INTERFACEs.ISwitchContactCollection) Implements INTERFACEs.ISwitchContactCollection.SetSwitchContactCollection
        End Sub

        ''' <summary>
        ''' Handlers are attached after the base add. Adding the same contact twice attaches each
        ''' handler twice, so one change then raises the edited event twice.
        ''' </summary>
        Public Overridable Overloads Sub Add(ByVal vItem As INTERFACEs.ISwitchContact)

            MyBase.Add(vItem)

            AddHandler vItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            AddHandler vItem._ENameChanged, AddressOf SwitchContact_NameChanged
            AddHandler vItem._EColorChanged, AddressOf SwitchContact_ColorChanged

        End Sub

        ''' <summary>
        ''' Floor lookup: returns the contact with the largest threshold that does not exceed
        ''' vThreshold, or Nothing when the collection is empty or every threshold is above it.
        ''' Example: thresholds 0, 20, 10 and vThreshold 15 give the 10 contact, since 20 fails the
        ''' first test and 10 beats 0.
        ''' </summary>
        Public Function Find(ByVal vThreshold As Double) As INTERFACEs.ISwitchContact
            Dim vCurrentSwitchContact As INTERFACEs.ISwitchContact = Nothing

            Dim vFound As Boolean
            Dim vLastThr As Double

            For Each vSwitchContact As INTERFACEs.ISwitchContact In Me
                If vThreshold >= vSwitchContact.Threshold Then
                    If vFound Then
                        ' A candidate below the best so far is skipped. An equal threshold
                        ' replaces it, so among contacts with the same threshold the last one
                        ' enumerated wins.
                        If vSwitchContact.Threshold >= vLastThr Then
                            'continue
                        Else
                            Continue For
                        End If
                    End If

                    vCurrentSwitchContact = vSwitchContact
                    vLastThr = vSwitchContact.Threshold
                    vFound = True
                End If
            Next
            Return vCurrentSwitchContact
        End Function

        Public Overrides Sub Remove(ByVal vItem As Object)
            MyBase.Remove(vItem)

            RemoveHandler DirectCast(vItem, INTERFACEs.ISwitchContact)._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
            RemoveHandler DirectCast(vItem, INTERFACEs.ISwitchContact)._ENameChanged, AddressOf SwitchContact_NameChanged
            RemoveHandler DirectCast(vItem, INTERFACEs.ISwitchContact)._EColorChanged, AddressOf SwitchContact_ColorChanged
        End Sub

        Public Overridable Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.ISwitchContact))
            For Each vItem As INTERFACEs.ISwitchContact In collection
                Me.Add(vItem)
            Next
        End Sub

        ''' <summary>
        ''' Unhooks every current contact before the base replaces the contents, then hooks whatever
        ''' the base left in the collection. This way replaced contacts stop raising edits here, and
        ''' no kept contact ends up hooked twice.
        ''' </summary>
        Public Overridable Overloads Sub SetRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.ISwitchContact))
            For Each vOldItem As INTERFACEs.ISwitchContact In Me
                RemoveHandler vOldItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                RemoveHandler vOldItem._ENameChanged, AddressOf SwitchContact_NameChanged
                RemoveHandler vOldItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
            MyBase.SetRange(collection)
            For Each vNewItem As INTERFACEs.ISwitchContact In Me
                AddHandler vNewItem._EThresholdChanged, AddressOf SwitchContact_ThresholdChanged
                AddHandler vNewItem._ENameChanged, AddressOf SwitchContact_NameChanged
                AddHandler vNewItem._EColorChanged, AddressOf SwitchContact_ColorChanged
            Next
        End Sub

        Public Overridable Shadows Function Contains(ByVal vItem As INTERFACEs.ISwitchContact) As Boolean
            Return MyBase.Contains(vItem)
        End Function

        Public Overridable ReadOnly Property SwitchContactCollection() As DALDATORSwitchContactCollection
            Get
                Return Me
            End Get
        End Property

        Public Overridable Shadows ReadOnly Property IsDisposed() As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

#End Region

#Region "        STANDARD"

        ''' <summary>
        ''' Builds a new array on every read, so changing the array does not change the collection.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property Items() As INTERFACEs.ISwitchContact()
            Get
                Dim result As New List(Of INTERFACEs.ISwitchContact)
                For Each Item As Object In MyBase.Items
                    result.Add(DirectCast(Item, INTERFACEs.ISwitchContact))
                Next
                Return result.ToArray
            End Get
        End Property

        Public Overridable Default ReadOnly Property Item(ByVal vIndex As Integer) As INTERFACEs.ISwitchContact
            Get
                Return DirectCast(MyBase.Item(vIndex), INTERFACEs.ISwitchContact)
            End Get
        End Property

        Public Sub New()

        End Sub
        'This is a copy Constructor and not a costructor for Classes that inherith from this.
        Public Sub New(ByVal vCollection As System.Collections.Generic.ICollection(Of DALDATORSwitchContact))
            ' The contacts are copied into a List(Of Object) for the base. No change handlers are
            ' attached on this path, unlike Add, AddRange and SetRange.
            MyBase.New(New List(Of Object)(vCollection))
        End Sub

        Public Overrides Sub Dispose()
            If IsDisposed Then Exit Sub

            MyBase.Dispose()
        End Sub

        Public Overrides Function ToString() As String
            Dim vResult As String = MyBase.ToString()

            Return vResult
        End Function

#End Region

    End Class
#End If

    <System.Diagnostics.DebuggerDisplay("{ToString}")> _
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Partial Public Class ThreadExCollection
        Inherits ObjectCollectionBase
        Implements INTERFACEs.IThreadExCollection

#Region "        INTERNAL"

        ''' <summary>
        ''' Records each thread that reports the end of its work by Name. Once every busy thread has
        ''' reported, the list is emptied and the wait in CancelSync is released; a thread that is
        ''' not running, e.g. one never started, reports nothing and counts as ended.
        ''' Example: with running threads A, B and C, reports from A and C leave B, and B's report
        ''' sets the event. A thread that reports twice counts once, and two threads with the same
        ''' Name also count once.
        ''' </summary>
        Private Sub ThreadEx__EDoWorkEndAutoReset(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            ' Threads end at the same time on different threads, so the list is used under a lock.
            SyncLock _vDoWorkEndLock
                ' The list is created lazily on the first report and cleared, not dropped, when a
                ' round completes.
                If vLocalResetList Is Nothing Then vLocalResetList = New List(Of String)

                ' Reports are keyed by Name, not by the object.
                If Not vLocalResetList.Contains(DirectCast(sender, INTERFACEs.IThreadEx).Name) Then
                    vLocalResetList.Add(DirectCast(sender, INTERFACEs.IThreadEx).Name)
                End If

                ' Items builds a fresh array here, and IsBusy is read live. A member that stopped
                ' without reporting therefore no longer blocks the release.
                If Items.All(Function(vThreadEx) Not vThreadEx.IsBusy OrElse vLocalResetList.Contains(vThreadEx.Name)) Then
                    vLocalResetList.Clear()

                    'All running Thread(s) into the Inner-Collection were completed.

                    _vDoWorkEndAutoReset.Set()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' The same lock is taken by RunWorkerAsync, so starting the members and counting their end
        ''' reports never interleave.
        ''' </summary>
        Private ReadOnly _vDoWorkEndLock As New Object

        ''' <summary>
        ''' Every member's completion lands here. Only when no member is busy any more does it stop
        ''' the CancelSync stopwatch and raise the collection's completion. That event carries
        ''' BaseClass.ErrorException and, as Cancelled, whether any member still has cancellation
        ''' pending.
        ''' </summary>
        Private Sub ThreadEx__ERunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
            If IsBusy Then
                '<Busy>
            Else

                BaseClass.StopwatchID.Stop("CancelSync")

                OnRunWorkerCompleted(New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, BaseClass.ErrorException, CancellationPending))
            End If
        End Sub

#End Region

#Region "        EVENTs"

        ''' <summary>
        ''' CancelSync raises this before any member is asked to cancel, with e.Cancel already True.
        ''' </summary>
        Protected Overridable Sub OnAbortRequested(ByVal e As System.ComponentModel.CancelEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnAbortRequested
            WriteLine(System.Reflection.MethodInfo.GetCurrentMethod.Name & " *** " & Name & " ************* ")
            RaiseEvent _EAbortRequested(Me, e)
        End Sub

        ''' <summary>
        ''' Order matters: log the elapsed time, finish a pending clear, raise the event, then
        ''' dispose if pending. Listeners therefore run while BaseClass and the wait handle still
        ''' exist.
        ''' </summary>
        Protected Overridable Sub OnRunWorkerCompleted(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Implements INTERFACEs.IThreadExCollectionEvent.OnRunWorkerCompleted
            Dim vStopwatchID As INTERFACEs.IStopwatchID = BaseClass.StopwatchID

            WriteLine(System.Reflection.MethodInfo.GetCurrentMethod.Name & " *** " & Name & " ************* ")
            WriteLine("     <" & vStopwatchID.LockID & "=" & vStopwatchID.ElapsedMilliseconds & "ms>")

            vStopwatchID = Nothing

            ' No member is busy at this point, so Clear(True) takes the base path, which also
            ' resets _vIsClearing.
            If _vIsClearing Then Clear(True)

            RaiseEvent _ERunWorkerCompleted(Me, e)

            If IsDisposing Then DoDispose()
        End Sub

#End Region

#Region "        INTERNAL"

        Private Sub SetThreadExCollection(ByVal value As INTERFACEs.IThreadExCollection) Implements INTERFACEs.IThreadExCollection.SetThreadExCollection
        End Sub

        ''' <summary>
        ''' The stored reference serves WriteLine, the stopwatch and ErrorException; DoDispose sets
        ''' it to Nothing.
        ''' </summary>
        Private Sub SetBaseClass(ByVal value As INTERFACEs.IBaseClass) Implements INTERFACEs.IThreadExCollection.SetBaseClass
            _vBaseClass = value
        End Sub

        ''' <summary>
        ''' Blocks the caller until every busy thread has reported the end of its work. A second call
        ''' while cancellation is already pending returns at once without waiting.
        ''' </summary>
        Public Overridable Sub CancelSync()
            If IsBusy Then
                If CancellationPending Then
                    'the Function was already called.

                    Exit Sub
                Else
                    ' The stopwatch runs from the cancel request until the last completion stops
                    ' it in ThreadEx__ERunWorkerCompleted.
                    BaseClass.StopwatchID.Reset("CancelSync")
                    BaseClass.StopwatchID.Start("CancelSync")

                    OnAbortRequested(New System.ComponentModel.CancelEventArgs(True))

                    ' CancelAsync is sent to every member, busy or not.
                    For Each vThreadEx As INTERFACEs.IThreadEx In Me
                        vThreadEx.CancelAsync()
                    Next

                    ' Waits only if some thread is still busy. An AutoResetEvent that was set
                    ' before WaitOne stays signalled, so a thread that finishes after the loop
                    ' does not leave this wait hanging.
                    ' When every thread already stopped during the loop, the wait is skipped and
                    ' the signal is cleared so that the next CancelSync waits again.
                    If IsBusy Then
                        _vDoWorkEndAutoReset.WaitOne()
                    Else
                        _vDoWorkEndAutoReset.Reset()
                    End If
                End If
            Else
                '<NothingToCancel>
            End If
        End Sub

        Private Sub DoCancel(ByVal vAsync As Boolean)
        End Sub

        ''' <summary>
        ''' Starts every member. The collection's completion fires only after the last one ends,
        ''' through ThreadEx__ERunWorkerCompleted.
        ''' </summary>
        Public Overridable Sub RunWorkerAsync()
            ' Under the count's lock, so a thread that ends at once is not taken for the last one
            ' while the others are still being started.
            SyncLock _vDoWorkEndLock
                ' A signal left over from an earlier run must not release a later CancelSync.
                _vDoWorkEndAutoReset.Reset()
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    DirectCast(vThreadEx, INTERFACEs.IThreadExFunction).RunWorkerAsync(True)
                Next
            End SyncLock
        End Sub

        ''' <summary>
        ''' Logs only when threading debug output is on. BaseClass must then be a DALDATORBaseClass.
        ''' </summary>
        Private Sub WriteLine(ByVal value As String)
            If Debug.Enabled_Threading Then
                DirectCast(BaseClass, DALDATORBaseClass).WriteLine(value)
            End If
        End Sub

#End Region

#Region "        STANDARD"

        Public Overridable ReadOnly Property ThreadExCollection() As INTERFACEs.IThreadExCollection Implements INTERFACEs.IThreadExCollection.ThreadExCollection
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property BaseClass() As INTERFACEs.IBaseClass Implements INTERFACEs.IThreadExCollection.BaseClass
            Get
                Return _vBaseClass
            End Get
        End Property

        Public Overridable Overloads ReadOnly Property IsDisposed() As Boolean
            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        Public ReadOnly Property IsDisposing() As Boolean Implements INTERFACEs.IThreadExCollection.IsDisposing
            Get
                Return _vIsDisposing
            End Get
        End Property

        ''' <summary>
        ''' True as soon as any member has a cancellation pending; an empty collection gives False.
        ''' IsBusy and IsALive below use the same any-member rule.
        ''' </summary>
        Public Overridable ReadOnly Property CancellationPending() As Boolean Implements INTERFACEs.IThreadExCollection.CancellationPending
            Get
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    If vThreadEx.CancellationPending Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsBusy() As Boolean Implements INTERFACEs.IThreadExCollection.IsBusy
            Get
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    If vThreadEx.IsBusy Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsALive() As Boolean
            Get
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    If vThreadEx.IsAlive Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property ID() As String
            Get
                Return CStr(_vID)
            End Get
        End Property

        ''' <summary>
        ''' Type name followed by _vID. ToString and the log lines use it to tell collections apart.
        ''' </summary>
        Public Overridable ReadOnly Property Name() As String
            Get
                Return Me.GetType.Name & _vID
            End Get
        End Property

        ''' <summary>
        ''' Returns the state of the first busy member. Otherwise it returns Unstarted only for an
        ''' empty collection and Stopped whenever members exist, even if none was ever started.
        ''' </summary>
        Public Overridable ReadOnly Property State() As System.Threading.ThreadState
            Get
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    If vThreadEx.IsBusy Then
                        Return vThreadEx.State
                    End If
                Next

                If Count = 0 Then
                    Return System.Threading.ThreadState.Unstarted
                Else
                    Return System.Threading.ThreadState.Stopped
                End If
            End Get
        End Property

        ''' <summary>
        ''' SetBaseClass must come first: WriteLine casts BaseClass, and ToString reads State
        ''' through the members.
        ''' </summary>
        Public Sub New(ByVal vBaseClass As INTERFACEs.IBaseClass)
            SetBaseClass(vBaseClass)

            WriteLine(ToString() & " Created")
        End Sub

        ''' <summary>
        ''' [AddHandler] removes before it adds, so adding the same thread again leaves one
        ''' subscription to each event.
        ''' </summary>
        Public Overridable Overloads Sub Add(ByVal vItem As INTERFACEs.IThreadEx)
            MyBase.Add(vItem)

            [AddHandler](vItem)

            WriteLine(vItem.ToString() & " Added ")
        End Sub

        Public Overridable Overloads Sub Remove(ByVal vItem As INTERFACEs.IThreadEx)
            MyBase.Remove(vItem)

            [RemoveHandler](vItem)

            WriteLine(vItem.ToString() & " Removed ")
        End Sub

        ''' <summary>
        ''' The base add runs first, then each item of collection is hooked.
        ''' </summary>
        Public Overridable Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.IThreadEx))
            MyBase.AddRange(collection)

            For Each vThreadEx As INTERFACEs.IThreadEx In collection
                [AddHandler](vThreadEx)
            Next
        End Sub

        ''' <summary>
        ''' Hooks only the items passed in. Members present before the call are not unhooked here.
        ''' </summary>
        Public Overridable Overloads Sub SetRange(ByVal collection As System.Collections.Generic.IEnumerable(Of INTERFACEs.IThreadEx))
            MyBase.SetRange(collection)

            For Each vThreadEx As INTERFACEs.IThreadEx In collection
                [AddHandler](vThreadEx)
            Next
        End Sub

        Public Overridable Overloads Function Contains(ByVal vItem As INTERFACEs.IThreadEx) As Boolean
            Return MyBase.Contains(vItem)
        End Function

        ''' <summary>
        ''' When busy, this only marks the clear as pending and blocks in CancelSync. The actual
        ''' clear happens in OnRunWorkerCompleted, which calls back here once nothing is busy.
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
        ''' Handlers are detached before the base clear, so the dropped threads no longer report to
        ''' this collection. An empty collection does nothing and logs nothing.
        ''' </summary>
        Public Overrides Sub Clear()
            If Count > 0 Then
                For Each vThreadEx As INTERFACEs.IThreadEx In Me
                    [RemoveHandler](vThreadEx)
                Next

                MyBase.Clear()

                WriteLine(ToString() & " Clear")
            Else
                'nothing to do
            End If
        End Sub

        ''' <summary>
        ''' RemoveHandler on a handler that is not attached does nothing, so removing first keeps at
        ''' most one subscription per event. The DirectCast requires each member to be a
        ''' ThreadExEvents.
        ''' </summary>
        Private Overloads Sub [AddHandler](ByVal vThreadEx As INTERFACEs.IThreadEx)
            [RemoveHandler](vThreadEx)

            AddHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
            AddHandler DirectCast(vThreadEx, ThreadExEvents)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
        End Sub

        Private Overloads Sub [RemoveHandler](ByVal vThreadEx As INTERFACEs.IThreadEx)
            RemoveHandler vThreadEx._ERunWorkerCompleted, AddressOf ThreadEx__ERunWorkerCompleted
            RemoveHandler DirectCast(vThreadEx, ThreadExEvents)._EDoWorkEndAutoReset, AddressOf ThreadEx__EDoWorkEndAutoReset
        End Sub

        ''' <summary>
        ''' A fresh array on every read, so callers can enumerate it while members are added or
        ''' removed.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property Items() As INTERFACEs.IThreadEx()
            Get
                Dim result As New List(Of INTERFACEs.IThreadEx)
                For Each vItem As Object In MyBase.Items
                    result.Add(DirectCast(vItem, INTERFACEs.IThreadEx))
                Next
                Return result.ToArray
            End Get
        End Property

        Public Overridable Default ReadOnly Property Item(ByVal vIndex As Integer) As INTERFACEs.IThreadEx
            Get
                Return DirectCast(MyBase.Item(vIndex), INTERFACEs.IThreadEx)
            End Get
        End Property

        ''' <summary>
        ''' When busy, the disposal is only marked and the threads are cancelled.
        ''' OnRunWorkerCompleted sees IsDisposing and calls DoDispose once the last thread has
        ''' ended.
        ''' </summary>
        Public Overrides Sub Dispose()
            If IsDisposed Then Exit Sub

            _vIsDisposing = True

            If IsBusy Then
                CancelSync()
            Else
                DoDispose()
            End If
        End Sub

        ''' <summary>
        ''' The IsDisposed guard makes a second call a no-op. Clear and the log line run before
        ''' _vBaseClass is set to Nothing, because WriteLine needs BaseClass. The wait handle is
        ''' closed just before the base dispose.
        ''' </summary>
        Private Sub DoDispose()
            If IsDisposed Then Exit Sub

            Clear(True)

            WriteLine(ToString() & " Deleted")

            _vBaseClass = Nothing

            _vDoWorkEndAutoReset.Close()
            _vDoWorkEndAutoReset = Nothing

            MyBase.Dispose()
        End Sub

        Public Overrides Function ToString() As String
            Dim vResult As String = MyBase.ToString()

            ' Every occurrence of the type name in the base text becomes Name plus the state.
            ' Example: with _vID 7 and no busy members, ThreadExCollection becomes
            ' ThreadExCollection7; State=Stopped.
            vResult = vResult.Replace(Me.GetType.Name, Name & "; State=" & State.ToString)

            Return vResult
        End Function

#End Region

    End Class

End Namespace
