' Holds a collection of devices. It runs device discovery over the ports, either on the calling
' thread or queued to the thread pool, and turns low-level port and device notifications into
' queued events. DiscoverAsync marks a discovery as pending under a lock and hands its packed
' arguments to a pool thread, which unpacks them and calls Discover. Discover empties the
' collection, optionally reopens the ports, passes its own port and discover callbacks to the
' shared Device.Discover routine, and returns the collected devices as an array. Cancel and skip
' requests are flags that the connecting-progress handler reads to mark its event args as
' cancelled. Every device handler except the discover-found one forwards to QueueEvent under a
' matching event name.
Option Explicit On
Option Infer On
Imports DALDATOR.API.Port
Imports DALDATOR.API.Discovery
Imports System.Threading
Imports DALDATOR.Devices.SensorCollection
Imports DALDATOR.Devices.DeviceCollection
Imports DALDATOR.Devices.Address.Address
Imports DALDATOR.API.Device
Imports DALDATOR.Devices.Enums

Imports System.ComponentModel
Imports DALDATOR.MyLogger
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports DALDATOR.Pyc
Imports DALDATOR.Devices.Interfaces
Imports DALDATOR.Devices.Classes
Imports System.Diagnostics

<DebuggerDisplay("{ToString}")>
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))>
Partial Public Class DeviceCollection
    Inherits PyCollection(Of Device)
    Implements ISerializable
    Implements DoEventsGenerator.IDoEventsGenerator
    Implements DoEventsGenerator.IDoEventsGeneratorObject
    Implements Interfaces.IErrorHandler

#Region " Variables "

    Public Shared DeviceCollectionList As New List(Of DeviceCollection)
    Public Shared MyDevices As New DeviceCollection

    Private _autoselectparameter As Boolean
    Private _autoselectsourceobject As Boolean
    ''' <summary>
    ''' Cancel and skip requests are stored here by CancelDiscover and SkipDiscover.
    ''' Device_ConnectingProgressed polls them to cancel the current connecting step.
    ''' </summary>
    Private _canceldiscoverpending As Boolean
    Private _skipdiscoverpending As Boolean
    ''' <summary>
    ''' Running and pending together block a second discovery. Pending covers the time between
    ''' queueing the work item and the pool thread entering Discover, while running covers the
    ''' discovery itself.
    ''' </summary>
    Private _discoverrunning As Boolean
    Private _discoverpending As Boolean

    Public Shared InstanceCounter As Integer = 0
    Private _eventmode As Enums.EventMode
    Private _eventmoderevious As Enums.EventMode


    Private _portopenedcount As Integer
    Private _portfoundcount As Integer
    Private _selectparameters_eprog As SelectParametersProgressed

    Friend _pyrrunning As Boolean
    Private _lastusedpyrfile As String
    Friend _pyrdialogfilterindex As Integer
    ''' <summary>
    ''' These load and deserialize flags are Shared, so they are common to every instance. The save
    ''' and stream flags below are kept per instance.
    ''' </summary>
    Private Shared _loadfromfilerunning As Boolean
    Private Shared _deserializefromstreamrunning As Boolean
    Private Shared _cancelloadfilestream As Boolean
    Private _savetofilerunning As Boolean
    Private _loadfromstreamrunning As Boolean
    Private _savetostreamrunning As Boolean
    Friend Shared __keepportopened As Boolean
    Public Const StandardCfgFile As String = "STANDARD.CFG"
    Private Shared _loadfilename As String
    Private _savefilename As String
    Private _ediscprog As DiscoverProgressedEventArgs
    Private _sensortemplate As Sensor
    Private _devicetemplate As Device
    Private _devicesettingstemplate As Settings
    Private _sensorsettingstemplate As Settings
    Private _parameterdatatemplate As ParameterData
    Private _selecteddevicenumber As UInteger
    Private _onselecteddevicenumberchangedrequired As Boolean
    Private _disableeventfromproperty As Boolean
    Private _selectedsensornumber As UInteger
    Private _onselectedsensornumberchangedrequired As Boolean
    Private _selectedsourceobject_busy As Boolean
    Private _selectedparametername As String
    Private _tag As Object
    Private _site As Object
    Private _name As String
    ''' <summary>
    ''' ThreadStatic gives each thread its own copy of this flag, so a value set on one thread is
    ''' not seen on another.
    ''' </summary>
    <ThreadStatic()> Private Shared _baddasync As Boolean

#End Region


#Region " Properties "

    ''' <summary>
    ''' Takes a lock on the instance so two callers cannot both pass the running/pending check and
    ''' queue two discoveries. The method returns as soon as the work item is queued; results arrive
    ''' through events and through the collection itself.
    ''' </summary>
    Public Overridable Sub DiscoverAsync(Optional keepportsopened As Boolean = False, Optional ByVal autoselectsourceobject As Boolean = False, Optional ByVal autoselectparameter As Boolean = False, Optional bconnect As Boolean = True, Optional ByVal devmax As Integer = API.Cons.Cons.DISC_DEVMAX, Optional discport As String = "", Optional porttype As API.Port.Port.PORT_TYPE = Nothing, Optional brefreshSensorCount As Integer = 1, Optional b7BITS As Boolean = False, Optional discAdr As String = API.Cons.Cons.DISC_ADR_BROADCAST_STR, Optional discbaud As Integer = API.Cons.Cons.DISC_BAUD_ALL)
        SyncLock Me

            ' DiscoverRunning alone is not enough here, because after queueing it stays False
            ' until the pool thread reaches Discover. The pending flag closes that gap.
            If DiscoverRunning OrElse _discoverpending Then
                Throw New Exceptions.Exceptions.IllegalCrossDiscoverCallsException
            End If

            DllApiDebugger.WriteLine(DllApiDebugger.Filter.DiscoverModule, "{0}: DiscoverPending ...", ToString)
            _discoverpending = True
            ' The argument array order is a contract with DiscoverAsyncMethod, which reads it by
            ' index (0 = keepportsopened … 10 = discbaud). Any reordering or added parameter must
            ' be changed in both places.
            ThreadPool.QueueUserWorkItem(AddressOf DiscoverAsyncMethod, New Object() {keepportsopened, autoselectsourceobject, autoselectparameter, bconnect, devmax, discport, porttype, brefreshSensorCount, b7BITS, discAdr, discbaud})

        End SyncLock

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. Exceptions are routed to HandleException, because an unhandled
    ''' exception on a pool thread would end the process instead of reaching the caller.
    ''' </summary>
    Private Sub DiscoverAsyncMethod(ByVal args As Object)
        Try

            ' Pool threads are reused and a thread name can be set only once, so the name is
            ' assigned only when the thread has none yet.
            If Threading.Thread.CurrentThread.Name Is Nothing Then Threading.Thread.CurrentThread.Name = "thread_devices_DiscoverAsync"
            Me.Discover(CBool(args(0)), CBool(args(1)), CBool(args(2)), CBool(args(3)), CInt(args(4)), CStr(args(5)), CType(args(6), Integer), CType(args(7), Integer), CBool(args(8)), CStr(args(9)), CInt(args(10)))
        Catch ex As Exception
            Me.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Discovers the devices and their sensors by addresses and relative numbers, depending on the connected port name and type.
    ''' </summary>
    ''' <param name="keepportsopened">True to keep all open until this method expires.</param>
    ''' <param name="autoselectsourceobject">True to select the first found source object.</param>
    ''' <param name="autoselectparameter">True to select the parameter names map of the source up to the selected parameter.</param>
    Public Overridable Function Discover(Optional ByVal keepportsopened As Boolean = False, Optional ByVal autoselectsourceobject As Boolean = False, Optional ByVal autoselectparameter As Boolean = False, Optional ByVal bconnect As Boolean = True,
                                         Optional ByVal devmax As Integer = API.Cons.Cons.DISC_DEVMAX, Optional ByVal discport As String = "", Optional ByVal porttype As API.Port.Port.PORT_TYPE = Nothing, Optional brefreshSensorCount As Integer = 1,
                                         Optional b7BITS As Boolean = False, Optional ByVal discAdr As String = API.Cons.Cons.DISC_ADR_BROADCAST_STR, Optional discbaud As Integer = API.Cons.Cons.DISC_BAUD_ALL) As Device()

        ' The current ConnectOnDiscoverFound setting is saved so that bconnect applies only to
        ' this discovery run. It is restored after Device.Discover returns.
        Dim bconnectondiscoverfound As Boolean = ConnectOnDiscoverFound
        ConnectOnDiscoverFound = bconnect

        ' Checked again because Discover can be called directly as well as through DiscoverAsync,
        ' and the direct path takes no lock.
        If DiscoverRunning Then
            Throw New Exceptions.Exceptions.IllegalCrossDiscoverCallsException
        End If

        ' Running is set before pending is cleared, so an observer checking both flags always sees
        ' at least one of them True during the hand-over.
        _discoverrunning = True
        _discoverpending = False

        ' The selection is cleared before Clear(True) empties the collection, so it does not point
        ' into devices that are about to be removed.
        Me.SelectedSourceObject = Nothing

        DllApiDebugger.WriteLine(DllApiDebugger.Filter.DiscoverModule, "{0}: Me.Clear(True) PRE ...", ToString)
        Me.Clear(True)
        DllApiDebugger.WriteLine(DllApiDebugger.Filter.DiscoverModule, "{0}: Me.Clear(True) POST ...", ToString)

        ' When ports are to stay open, they are first closed and then reopened for the given
        ' discport and porttype, so discovery starts from freshly opened ports limited to that
        ' selection.
        If keepportsopened Then
            Me.ClosePorts()
            Me.OpenPorts(discport, porttype)
        End If

        ' The auto-select options are not passed to Device.Discover. They are kept in instance
        ' fields, where other members of this class read them.
        Me._autoselectparameter = autoselectparameter
        Me._autoselectsourceobject = autoselectsourceobject

        ' Device.Discover drives the scan, taking the device limit, port, address and baud
        ' filters. It reports back through the seven delegates: port opened, closing and closed,
        ' then discover begin, progressed, found and completed.
        DALDATOR.Devices.Device.Discover(devmax, discport, porttype, brefreshSensorCount, b7BITS, discAdr, discbaud, AddressOf OnPortOpened, AddressOf OnPortClosing, AddressOf OnPortClosed, AddressOf OnDiscoverBegin, AddressOf OnDiscoverProgressed, AddressOf OnDiscoverFound, AddressOf OnDiscoverCompleted)

        keepportsopened = keepportsopened
        ConnectOnDiscoverFound = bconnectondiscoverfound

        ' The array holds the devices present in the collection once Device.Discover has returned.
        Return ToArray()

    End Function

    ''' <summary>
    ''' The flag is set to the current running state. Calling this while idle therefore sets it to
    ''' False instead of leaving a request for the next discovery.
    ''' </summary>
    Public Overridable Sub CancelDiscover()
        _canceldiscoverpending = DiscoverRunning
    End Sub

    Public Overridable ReadOnly Property CancelDiscoverPending As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _canceldiscoverpending
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as CancelDiscover: the skip request is recorded only while a discovery is
    ''' running, otherwise the flag becomes False.
    ''' </summary>
    Public Overridable Sub SkipDiscover()
        _skipdiscoverpending = DiscoverRunning
    End Sub

    Public Overridable ReadOnly Property SkipDiscoverPending As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _skipdiscoverpending
        End Get
    End Property

    Public ReadOnly Property FirstDevice As Device
        <DebuggerNonUserCode()> _
        Get
            Return FirstItem
        End Get
    End Property

    Public ReadOnly Property LastDevice As Device
        <DebuggerNonUserCode()> _
        Get
            Return LastItem
        End Get
    End Property

    ''' <summary>
    ''' Default property, so devices(i) is passed directly to the base collection's Item.
    ''' </summary>
    Default Public Overloads ReadOnly Property Device(ByVal i As Integer) As Device
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.Item(i)
        End Get
    End Property

    Public Overridable ReadOnly Property DiscoverRunning As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _discoverrunning
        End Get
    End Property

    Public Overridable ReadOnly Property DiscoverPending As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _discoverpending
        End Get
    End Property

#End Region

#Region " Event Handlers "

#Region " Device "

    ''' <summary>
    ''' Each device handler turns a device notification into a queued event tagged with an
    ''' EventName, instead of raising the collection's event directly.
    ''' </summary>
    Protected Friend Overridable Sub Device_SensorAdded(ByVal sender As Object, ByVal e As SensorAddedEventArgs)
        QueueEvent(EventName.SensorAdded, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorRemoved(ByVal sender As Object, ByVal e As SensorRemovedEventArgs)
        QueueEvent(EventName.SensorRemoved, e)
    End Sub

    ''' <summary>
    ''' Found notifications from a device take the same path as the found callback given to
    ''' Device.Discover, passing on the inner args e.e.
    ''' </summary>
    Protected Friend Overridable Sub Device_DiscoverFound(ByVal sender As Object, ByVal e As DiscoverFoundEventArgs)
        OnDiscoverFound(e.e)
    End Sub

#Region " Device_ "

    Protected Friend Overridable Sub Device_PresentingData(ByVal sender As Object, ByVal e As PresentingDataEventArgs)
        QueueEvent(EventName.PresentingData, e)
    End Sub

    Protected Friend Overridable Sub Device_ParameterValueChanged(ByVal sender As Object, ByVal e As ParameterValueChangedEventArgs)
        QueueEvent(EventName.ParameterValueChanged, e)
    End Sub

    Protected Friend Overridable Sub Device_LoadProgressed(ByVal sender As Object, ByVal e As LoadProgressedEventArgs)
        QueueEvent(EventName.LoadProgressed, e)
    End Sub

    Protected Friend Overridable Sub Device_SelectedParameterNumberChanged(ByVal sender As Object, ByVal e As SelectedParameterNumberChangedEventArgs)
        QueueEvent(EventName.SelectedParameterNumberChanged, e)
    End Sub

    Protected Friend Overridable Sub Device_SelectedParameterNumberChanging(ByVal sender As Object, ByVal e As SelectedParameterNumberChangingEventArgs)
        QueueEvent(EventName.SelectedParameterNumberChanging, e)
    End Sub

    Protected Friend Overridable Sub Device_LoadCompleted(ByVal sender As Object, ByVal e As LoadCompletedEventArgs)
        QueueEvent(EventName.LoadCompleted, e)
    End Sub

    Protected Friend Overridable Sub Device_ReadParameterCompleted(ByVal sender As Object, ByVal e As ReadParameterCompletedEventArgs)
        QueueEvent(EventName.ReadParameterCompleted, e)
    End Sub

    Protected Friend Overridable Sub Device_DeviceConnectFailed(ByVal sender As Object, ByVal e As DeviceConnectFailedEventArgs)
        QueueEvent(EventName.DeviceConnectFailed, e)
    End Sub

#End Region

#Region " Connect "

    Protected Friend Overridable Sub Device_DeviceConnectingProgressed(ByVal sender As Object, ByVal e As DeviceConnectingProgressedEventArgs)
        QueueEvent(EventName.DeviceConnectingProgressed, e)
    End Sub

    Protected Friend Overridable Sub Device_ConnectingProgressed(ByVal sender As Object, ByVal e As ConnectingProgressedEventArgs)
        ' Cancel is set before the event is queued, so listeners already see it as cancelled.
        ' Either a cancel or a skip request stops the current connecting step.
        If CancelDiscoverPending OrElse SkipDiscoverPending Then e.Cancel = True
        QueueEvent(EventName.ConnectingProgressed, e)
    End Sub

    Protected Friend Overridable Sub Device_DeviceConnected(ByVal sender As Object, ByVal e As DeviceConnectedEventArgs)
        QueueEvent(EventName.DeviceConnected, e)
    End Sub

    Protected Friend Overridable Sub Device_DeviceDisconnected(ByVal sender As Object, ByVal e As DeviceDisconnectedEventArgs)
        QueueEvent(EventName.DeviceDisconnected, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorConnectFailed(ByVal sender As Object, ByVal e As SensorConnectFailedEventArgs)
        QueueEvent(EventName.SensorConnectFailed, e)
    End Sub

    Protected Friend Overridable Sub Device_ConnectingProgressedEventArgs(ByVal sender As Object, ByVal e As ConnectingProgressedEventArgs)
        QueueEvent(EventName.SensorConnected, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorConnectingProgressed(ByVal sender As Object, ByVal e As SensorConnectingProgressedEventArgs)
        QueueEvent(EventName.SensorConnectingProgressed, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorConnected(ByVal sender As Object, ByVal e As SensorConnectedEventArgs)
        QueueEvent(EventName.SensorConnected, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorDisconnected(ByVal sender As Object, ByVal e As SensorDisconnectedEventArgs)
        QueueEvent(EventName.SensorDisconnected, e)
    End Sub

#End Region

    Protected Friend Overridable Sub Device_MaskedChanged(ByVal sender As Object, ByVal e As MaskedChangedEventArgs)
        QueueEvent(EventName.MaskedChanged, e)
    End Sub

    ''' <summary>
    ''' Device and sensor disposal use the same args types. Only the EventName (DeviceDisposing vs
    ''' SensorDisposing) tells them apart in the queue.
    ''' </summary>
    Protected Friend Overridable Sub Device_Disposing(ByVal sender As Object, ByVal e As DisposingEventArgs)
        QueueEvent(EventName.DeviceDisposing, e)
    End Sub

    Protected Friend Overridable Sub Device_Disposed(ByVal sender As Object, ByVal e As DisposedEventArgs)
        QueueEvent(EventName.DeviceDisposed, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorDisposing(ByVal sender As Object, ByVal e As DisposingEventArgs)
        QueueEvent(EventName.SensorDisposing, e)
    End Sub

    Protected Friend Overridable Sub Device_SensorDisposed(ByVal sender As Object, ByVal e As DisposedEventArgs)
        QueueEvent(EventName.SensorDisposed, e)
    End Sub

    Protected Friend Overridable Sub Device_PortBlocked(ByVal sender As Object, ByVal e As PortDataEventArgs)
        QueueEvent(EventName.PortBlocked, e)
    End Sub

    Protected Friend Overridable Sub Device_PortReleased(ByVal sender As Object, ByVal e As PortDataEventArgs)
        QueueEvent(EventName.PortReleased, e)
    End Sub

    Protected Friend Overridable Sub Device_Connected(ByVal sender As Object, ByVal e As ConnectedEventArgs)
        QueueEvent(EventName.Connected, e)
    End Sub

    Protected Friend Overridable Sub Device_ReloadRequired(ByVal sender As Object, ByVal e As ReloadRequiredEventArgs)
        QueueEvent(EventName.ReloadRequired, e)
    End Sub

    Protected Friend Overridable Sub Device_PyrSaveLoad(ByVal sender As Object, ByVal e As PyrSaveLoadEventArgs)
        QueueEvent(EventName.PyrSaveLoad, e)
    End Sub

#End Region

#Region " DiscoverHelper "

    Public Event PortOpened As PortOpenedEventHandler

    ''' <summary>
    ''' Wraps the port layer's args in the collection's own PortOpenedEventArgs and queues them.
    ''' RaisePortOpened is the member that actually raises the public event.
    ''' </summary>
    Protected Overridable Sub OnPortOpened(ByRef e As API.Port.Port.PortOpenedEventArgs)
        QueueEvent(EventName.PortOpened, New PortOpenedEventArgs(e))
    End Sub

    Protected Overridable Sub RaisePortOpened(ByRef e As PortOpenedEventArgs)
        RaiseEvent PortOpened(Me, e)
    End Sub

    Public Event PortClosing As PortClosingEventHandler

    ''' <summary>
    ''' Wraps the port layer's args, queues them, and then copies CancelClosingThisPort back into
    ''' the ByRef port args. The port layer sees whatever value eargs holds when QueueEvent returns.
    ''' </summary>
    Protected Overridable Sub OnPortClosing(ByRef e As API.Port.Port.PortClosingEventArgs)
        Dim eargs As New PortClosingEventArgs(e)
        QueueEvent(EventName.PortClosing, eargs)
        ' CBool converts the wrapper's value to the Boolean expected by the port layer's field.
        e.CancelClosingThisPort = CBool(eargs.CancelClosingThisPort)
    End Sub

    Protected Overridable Sub RaisePortClosing(ByVal e As PortClosingEventArgs)
        RaiseEvent PortClosing(Me, e)
    End Sub

    Public Event PortClosed As PortClosedEventHandler

    ''' <summary>
    ''' Follows the same wrap-and-queue path as OnPortOpened. No value flows back to the port layer
    ''' after a port has closed.
    ''' </summary>
    Protected Overridable Sub OnPortClosed(ByRef e As API.Port.Port.PortClosedEventArgs)
        QueueEvent(EventName.PortClosed, New PortClosedEventArgs(e))
    End Sub

    Protected Overridable Sub RaisePortClosed(ByVal e As PortClosedEventArgs)
        RaiseEvent PortClosed(Me, e)
    End Sub

#End Region

#End Region

End Class
