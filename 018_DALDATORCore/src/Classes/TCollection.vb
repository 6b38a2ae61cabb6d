' Keeps a list of IT items that forwards each added item's find-solution events as
' collection-level events, and pairs the list with a notifications object built by the subclass.
' Subclasses supply the notifications object, context menu, cache snapshot and refresh work. The
' constructor creates the menu and the notifications object, so those overrides run before the
' subclass constructor body. Refresh, called directly or through the AsyncProgress delegate, runs
' refreshMethod and then raises _Refreshed. setStateCache compares the list with its last snapshot
' and raises _StatusChanged only when they differ or a rebuild was forced. Loops that call into
' items walk Copy snapshots, and Dispose tears down progress, templates, items, menu,
' notifications and caches in that order.
#Region " Imports "

Imports DALDATOR.Core.INTERFACEs
Imports System.ComponentModel

#End Region

Namespace Classes

    ''' <summary>
    ''' Basis DeviceManager-Collection
    '''   >> implements DeviceManager-Template-List
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <remarks></remarks>
    <DebuggerDisplay("{ToString}")> _
    Partial Public MustInherit Class TCollection(Of T As INTERFACEs.IT)
        Inherits List(Of T)
        Implements INTERFACEs.ITCollection(Of T)

#Region " Notifaction-Object "

#Region " refresh "

        ''' <summary>
        ''' refresh target-list-properties
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub RefreshProperties() Implements INTERFACEs.ITCollection.RefreshProperties
            ' With no notifications object nothing is refreshed, and the items are skipped too, so
            ' after Dispose this call does nothing.
            If Not NotificationsObject Is Nothing Then

                NotificationsObject.RefreshProperties()

                ' The loop walks a snapshot from Copy, so an item refresh that adds or removes
                ' entries cannot break the enumeration; each element is converted to Classes.T,
                ' which throws if an item is not of that type.
                Dim l As List(Of IT) = Me.Copy
                For Each c As Classes.T In l
                    c.RefreshProperties()
                Next
            End If
        End Sub

        Private Sub ctrNotification()
            ' Runs only from the constructor, so the subclass's CreateNotificationsObject executes
            ' before the subclass constructor body and before its field initializers.
            _notificationsObject = Me.CreateNotificationsObject

        End Sub

        Private Sub disposeNotification()
            ' Once this is Nothing, RefreshProperties, RefreshNotificationsObject, ToString and
            ' IsBusy all treat the notifications object as absent.
            ObjectEx.Dispose(_notificationsObject)
            _notificationsObject = Nothing
        End Sub

        ''' <summary>
        ''' refresh my notifications
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Function RefreshNotificationsObject() As Boolean Implements INTERFACEs.ITCollection.RefreshNotificationsObject
            If Me.NotificationsObject Is Nothing Then Return False
            Dim bLast As Boolean = refreshNotifies__fromMe()
            ' Or, not OrElse, is used so the item pass still runs when the collection's own
            ' refresh already reported True.
            bLast = bLast Or refreshNotifies__fromMyItems()
            Return bLast

        End Function

        Protected Function refreshNotifies__fromMe() As Boolean
            Return NotificationsObject.RefreshNotifies
        End Function

        Protected Function refreshNotifies__fromMyItems() As Boolean
            Dim bLast As Boolean = False
            ' The notifications object is cast once because addNotifies__fromT is only reachable
            ' on Classes.T; a different type throws InvalidCastException here.
            Dim oC As Classes.T = DirectCast(NotificationsObject, Classes.T)
            Dim l As List(Of IT) = Me.Copy
            For Each oItem As IT In l
                ' Both calls run for every item, and the result is True if any single call
                ' returned True; items returning False, True, False give True.
                bLast = bLast Or DirectCast(oItem, Classes.T).RefreshNotifies
                bLast = bLast Or oC.addNotifies__fromT(oItem)
            Next
            Return bLast
        End Function

#End Region

        ''' <summary>
        ''' Detaches the forwarding handlers before removing; RemoveHandler on a handler that was
        ''' never attached is a no-op, and the base Remove returns False when the item is absent.
        ''' </summary>
        Public Overloads Function Remove(item As T) As Boolean
            If Not item Is Nothing Then
                RemoveHandler item._FindSolutionBegin, AddressOf OnFindSolutionBegin
                RemoveHandler item._FindSolutionEnd, AddressOf OnFindSolutionEnd
            End If

            Return MyBase.Remove(item)
        End Function
        ''' <summary>
        ''' This hides List.Add instead of overriding it, so only calls made on a TCollection
        ''' reference attach the handlers; Add through a List(Of T) reference, AddRange or Insert
        ''' goes straight to the base list.
        ''' </summary>
        Public Overloads Sub Add(item As T)
            If Not item Is Nothing Then
                AddHandler item._FindSolutionBegin, AddressOf OnFindSolutionBegin
                AddHandler item._FindSolutionEnd, AddressOf OnFindSolutionEnd
            End If

            MyBase.Add(item)

        End Sub

        ''' <summary>
        ''' Re-raises the item's event with the collection as sender and the same arguments, so
        ''' subscribers see the collection rather than the individual item.
        ''' </summary>
        Protected Friend Overridable Sub OnFindSolutionBegin(sender As Object, e As EventArgs.TFindSolutionEventArgs)
            RaiseEvent _FindSolutionBegin(Me, e)
        End Sub
        Public Event _FindSolutionBegin(sender As Object, e As EventArgs.TFindSolutionEventArgs) Implements ITCollection(Of T)._FindSolutionBegin
        Protected Friend Overridable Sub OnFindSolutionEnd(sender As Object, e As EventArgs.TFindSolutionEventArgs)
            RaiseEvent _FindSolutionEnd(Me, e)
        End Sub
        Public Event _FindSolutionEnd(sender As Object, e As EventArgs.TFindSolutionEventArgs) Implements ITCollection(Of T)._FindSolutionEnd


        Public ReadOnly Property NotificationsObject As INTERFACEs.IT Implements INTERFACEs.ITCollection.NotificationsObject
            Get
                Return _notificationsObject
            End Get
        End Property

        ''' <summary>
        ''' notifyObjekt
        ''' </summary>
        ''' <remarks></remarks>
        Private _notificationsObject As INTERFACEs.IT

        ''' <summary>
        ''' returns statusinfo, if notifyobject not added return Nothing
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            Dim sLast As String = Nothing
            ' Without a notifications object sLast stays Nothing, which String.Format renders as
            ' empty, so three items give "Count=3 :: ", and with one error and two infos "Count=3
            ' :: (1)Err, (0)Warning, (2)Info".
            If Not NotificationsObject Is Nothing Then sLast = String.Format("({0})Err, ({1})Warning, ({2})Info", NotificationsObject.Errors.Count, NotificationsObject.Warnings.Count, NotificationsObject.Infos.Count)
            Return String.Format("Count={0} :: {1}", Me.Count, sLast)
        End Function

        Public Shared Widening Operator CType(obj As TCollection(Of T)) As T
            ' Converting the collection to T yields its notifications object, which lets a
            ' collection stand in wherever its summary item is expected.
            Return DirectCast(obj.NotificationsObject, T)
        End Operator

        Public Shared Widening Operator CType(obj As TCollection(Of T)) As Classes.T
            ' A Nothing collection converts to Nothing instead of throwing.
            If obj Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(obj.NotificationsObject, Classes.T)
            End If
        End Operator

#End Region

#Region " new "

        ''' <summary>
        ''' Base-constructor order matters: Monitored's setter, createToolContextMenu and
        ''' CreateNotificationsObject are all overridable and run here, before any subclass
        ''' initialization.
        ''' </summary>
        Public Sub New(deviceManager As INTERFACEs.IDeviceManager)
            Me.DeviceManager = deviceManager

            Me.Monitored = True

            Me._contextMenu = createToolContextMenu()
            ctrNotification()
        End Sub


#Region "IDisposable Support"
        Private _isDisposed As Boolean
        ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.ITCollection.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' The guard makes repeated Dispose calls no-ops; teardown order is progress,
            ' templates, items, device manager, monitoring, menu, notifications, caches.
            If Not Me._isDisposed Then
                If disposing Then
                    If disposing Then

                        ObjectEx.Dispose(_asyncProgress)

                        If Not Templates Is Nothing Then
                            ' releaseItems disposes and removes every template before the list
                            ' itself is dropped, so Templates is Nothing afterwards.
                            releaseItems(Templates)
                            Templates.Clear()

                            Templates = Nothing
                        End If

                        ' Clear(True) disposes every item and removes it through the hiding
                        ' Remove, which also detaches the forwarding handlers.
                        Me.Clear(True)

                        Me.DeviceManager = Nothing
                        ' Goes through the overridable setter, so a subclass override observes the
                        ' switch to False.
                        Me.Monitored = False

                        If Not _contextMenu Is Nothing Then
                            ' Disposing a ToolStripItem takes it out of its owner's Items
                            ' collection, which would break the For Each; each pass therefore
                            ' disposes only the first item and jumps back, and the While ends once
                            ' a pass finds no items.
                            While True
                                For Each oMenuItem As ToolStripItem In Me.ContextMenu.Items
                                    oMenuItem.Dispose()
                                    GoTo NEXTMENUITEM
                                Next

                                Exit While
NEXTMENUITEM:
                            End While

                            ObjectEx.Dispose(_contextMenu)
                            _contextMenu = Nothing
                        End If

                        disposeNotification()

                        ObjectEx.Dispose(Me._caches)
                        _caches = Nothing
                    End If
                End If

            End If
            Me._isDisposed = True
        End Sub
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' dispose managed state (EventArg-class and managed objects).
            Dispose(True)

            System.GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

#Region " fnct "


        ''' <summary>
        ''' copy list into new list
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function Copy() As List(Of INTERFACEs.IT) Implements INTERFACEs.ITCollection.Copy
            ' On any exception during enumeration the partial copy is discarded and an empty list
            ' is returned, so loops over the result simply do nothing.
            Dim l As New List(Of INTERFACEs.IT)

            Try
                For Each d As INTERFACEs.IT In Me
                    l.Add(d)
                Next
            Catch ex As Exception
                l.Clear()
            End Try

            Return l
        End Function

        Protected _forceItemsRefreshByNextDeviceManagerRefresh As Boolean
        Dim _forceCacheNewCreation As Boolean
        Public Overridable Sub ForceItemsRefreshByNextDeviceManagerRefresh() Implements INTERFACEs.ITCollection.ForceItemsRefreshByNextDeviceManagerRefresh
            _forceItemsRefreshByNextDeviceManagerRefresh = True
            ' The cache flag is consumed by setStateCache, which rebuilds the snapshot on its next
            ' call even when the list still matches it.
            _forceCacheNewCreation = True
        End Sub
        ''' <summary>
        ''' The progress object receives a delegate that calls Refresh, and is exposed through
        ''' Progress.
        ''' </summary>
        Private WithEvents _asyncProgress As New AsyncProgress(Sub() Refresh())

        Public Function Refresh() As Boolean Implements INTERFACEs.ITCollection.Refresh
            Try
                _isBusy__refreshing = True
                Return refreshMethod()
            Finally
                ' The Finally raises _Refreshed even when refreshMethod throws; the busy flag is
                ' cleared only after the event, so handlers still read IsBusy as True.
                Me.OnRefreshed(System.EventArgs.Empty)
                _isBusy__refreshing = False
            End Try
        End Function

        Friend Sub setStateCache()
            ' Equals compares the list with the snapshot; on the first call _caches is Nothing,
            ' which is not an IList, so Equals is False and a snapshot is always built.
            If _forceCacheNewCreation OrElse Not Me.Equals(_caches) Then
                _forceCacheNewCreation = False

                ' The previous snapshot is disposed before being replaced when it implements
                ' IDisposable.
                If Not _caches Is Nothing AndAlso TypeOf _caches Is IDisposable Then DirectCast(_caches, IDisposable).Dispose()
                _caches = createCaches()
                Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.guiUpdate, "GUI muss upgedatet werden   >>" & ToString)
                ' _StatusChanged fires only on a rebuild, i.e. when the content changed or a
                ' rebuild was forced.
                Me.OnStatusChanged(System.EventArgs.Empty)
            End If
        End Sub

        Private _isBusy__refreshing As Boolean
        Public ReadOnly Property IsBusy As Boolean Implements INTERFACEs.ITCollection.IsBusy
            Get
                ' Busy while refreshing, while the notifications object is busy, or while any item
                ' is busy; the first match returns.
                If _isBusy__refreshing Then Return True
                ' NotificationsObject is skipped when it is Nothing. Dispose sets it to Nothing.
                If Not NotificationsObject Is Nothing AndAlso NotificationsObject.IsBusy Then Return True

                For Each oItem As T In Me
                    If oItem.IsBusy Then Return True
                Next

                Return False
            End Get
        End Property

        ''' <summary>
        ''' clear the list, optionally releasing the contained items
        ''' </summary>
        ''' <param name="dispose"></param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Clear(ByVal dispose As Boolean) Implements INTERFACEs.ITCollection.Clear

            ' Clear(False) empties the list without disposing items or going through the hiding
            ' Remove.
            If dispose Then
                releaseItems(Me)
            End If

            MyBase.Clear()
        End Sub
        ''' <summary>
        ''' release List-Items
        ''' </summary>
        ''' <param name="list"></param>
        ''' <remarks></remarks>
        Protected Sub releaseItems(list As List(Of T))
            If Not list Is Nothing Then

                ' Removing an item changes the list and would invalidate the For Each, so after
                ' each successful removal the loop restarts; it ends when a full pass removes
                ' nothing.
                While True

                    For Each o As T In list

                        '-release of item
                        If TypeOf o Is IDisposable Then DirectCast(o, IDisposable).Dispose()
                        ' The cast picks the hiding Remove for TCollection lists so handlers are
                        ' detached; a plain list such as Templates uses List.Remove.
                        If TypeOf list Is TCollection(Of T) Then
                            If DirectCast(list, TCollection(Of T)).Remove(o) Then GoTo NEXTLIST
                        Else
                            If list.Remove(o) Then GoTo NEXTLIST
                        End If

                    Next

                    Exit While
NEXTLIST:

                End While

            End If
        End Sub

        ''' <summary>
        ''' Any IList, including the cache snapshot, is compared by content through ListEqual; other
        ''' objects fall back to reference equality.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is IList Then
                Return Common.DeviceManager.Functions.DeviceManger.ListEqual(DirectCast(obj, IList), Me)
            End If

            Return MyBase.Equals(obj)
        End Function


#End Region

#Region " event "

        Public Event _Refreshed(sender As Object, e As System.EventArgs) Implements ITCollection(Of T)._Refreshed
        ''' <summary>
        ''' Called from Refresh's Finally block after every refresh attempt.
        ''' </summary>
        Protected Overridable Sub OnRefreshed(e As System.EventArgs)
            RaiseEvent _Refreshed(Me, e)
        End Sub
        Public Event _MonitoredContentChanged(sender As Object, e As EventArgs.MonitorContentChangedEventArgs) Implements ITCollection(Of T)._MonitoredContentChanged
        Protected Overridable Sub OnMonitoredContentChanged(e As EventArgs.MonitorContentChangedEventArgs)
            RaiseEvent _MonitoredContentChanged(Me, e)
        End Sub
        Public Event _StatusChanged(sender As Object, e As System.EventArgs) Implements ITCollection(Of T)._StatusChanged
        ''' <summary>
        ''' Raised by setStateCache after a snapshot rebuild.
        ''' </summary>
        Protected Friend Overridable Sub OnStatusChanged(e As System.EventArgs)
            RaiseEvent _StatusChanged(Me, e)
        End Sub

#End Region

#Region " properties "

        ''' <summary>
        ''' Called once, from the constructor.
        ''' </summary>
        Protected MustOverride Function CreateNotificationsObject() As INTERFACEs.IT Implements INTERFACEs.ITCollection.CreateNotificationsObject
        ''' <summary>
        ''' Called from the constructor before CreateNotificationsObject; Dispose disposes every
        ''' menu item and then the menu.
        ''' </summary>
        Protected MustOverride Function createToolContextMenu() As ToolContextMenuBase
        ''' <summary>
        ''' A snapshot of the items (TCacheCollection), compared with the list by setStateCache.
        ''' </summary>
        Protected MustOverride Function createCaches() As IList
        ''' <summary>
        ''' Runs inside Refresh while the busy flag is set; its return value becomes Refresh's
        ''' result.
        ''' </summary>
        Protected MustOverride Function refreshMethod() As Boolean
        ''' <summary>
        ''' Nothing until the first setStateCache call, and again after Dispose.
        ''' </summary>
        Private _caches As IList

        Public MustOverride ReadOnly Property Installed As Boolean Implements INTERFACEs.ITCollection.Installed

        Protected _monitored As Boolean
        ''' <summary>
        ''' Whether the collection watches its source; the collections start their watchers here.
        ''' </summary>
        Public Overridable Property Monitored As Boolean Implements INTERFACEs.ITCollection.Monitored
            Get
                Return _monitored
            End Get
            Set(value As Boolean)
                _monitored = value
            End Set
        End Property

        ''' <summary>
        ''' Created with each instance; Dispose releases its items and sets it to Nothing.
        ''' </summary>
        Public Overridable Property Templates As New List(Of T) Implements INTERFACEs.ITCollection(Of T).Templates

        Public Overridable ReadOnly Property Progress As AsyncProgress Implements INTERFACEs.ITCollection.Progress
            Get
                Return _asyncProgress
            End Get
        End Property

        Private WithEvents _deviceManager As INTERFACEs.IDeviceManager
        ''' <summary>
        ''' Set by the constructor and reset to Nothing in Dispose.
        ''' </summary>
        Public Overridable Property DeviceManager As INTERFACEs.IDeviceManager Implements INTERFACEs.ITCollection.DeviceManager
            Get
                Return _deviceManager
            End Get
            Set(value As INTERFACEs.IDeviceManager)
                Me._deviceManager = value
            End Set
        End Property

        Private _contextMenu As ToolContextMenuBase
        ''' <summary>
        ''' Dispose tears down whatever menu is held here, including one assigned through this
        ''' setter.
        ''' </summary>
        Public Property ContextMenu As ToolContextMenuBase Implements INTERFACEs.ITCollection.ContextMenu
            Get
                Return _contextMenu
            End Get
            Set(value As ToolContextMenuBase)
                _contextMenu = value
            End Set
        End Property

#End Region

    End Class

End Namespace
