' Declares the common contract of the device and driver-package collections. Each is a list that
' can be copied, cleared with or without disposing its items, refreshed and monitored. It reports
' status changes, refreshes, monitored content changes and the begin and end of solution searches
' through events. Each collection knows its device manager and can create a notifications object,
' and the generic form adds a list of template items of the element type.
Namespace INTERFACEs
    Public Interface ITCollection : Inherits IList, IDisposableEx

#Region "common"

        Function Copy() As List(Of IT)

#Region "Events"

        Delegate Sub _StatusChangedEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _FindSolutionBeginEventHandler(sender As Object, e As EventArgs.TFindSolutionEventArgs)
        Delegate Sub _FindSolutionEndEventHandler(sender As Object, e As EventArgs.TFindSolutionEventArgs)

        Event _StatusChanged As _StatusChangedEventHandler
        Event _FindSolutionBegin As _FindSolutionBeginEventHandler
        Event _FindSolutionEnd As _FindSolutionEndEventHandler

#End Region

        ''' <summary>
        ''' Overloads adds this beside IList.Clear(); the flag chooses whether the removed items are
        ''' also disposed.
        ''' </summary>
        Overloads Sub Clear(ByVal dispose As Boolean)

        Sub ForceItemsRefreshByNextDeviceManagerRefresh()

        Property ContextMenu As Classes.ToolContextMenuBase

#Region "Refresh"

#Region "Events"

        Delegate Sub _RefreshedEventHandler(sender As Object, e As System.EventArgs)
        Delegate Sub _MonitoredContentChangedEventHandler(sender As Object, e As EventArgs.MonitorContentChangedEventArgs)


        Event _Refreshed As _RefreshedEventHandler
        Event _MonitoredContentChanged As _MonitoredContentChangedEventHandler

#End Region
        Function Refresh() As Boolean

        Sub RefreshProperties()

        Function RefreshNotificationsObject() As Boolean

        ReadOnly Property IsBusy As Boolean

        ReadOnly Property Progress As Classes.AsyncProgress
#End Region


#Region "DeviceManager Support"

        Property DeviceManager As IDeviceManager

        Property Monitored As Boolean

        Function CreateNotificationsObject() As IT

        ReadOnly Property NotificationsObject As IT

        ReadOnly Property Installed As Boolean

#End Region

#End Region

    End Interface
    Public Interface ITCollection(Of T) : Inherits ITCollection

        Property Templates As List(Of T)

    End Interface
End Namespace
