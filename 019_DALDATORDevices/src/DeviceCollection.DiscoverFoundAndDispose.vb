' Raises this collection's disposal, port, connection, reload, save/load and discovery events, and
' turns raw discovery results into Device and Sensor entries. A result enters OnDiscoverFound and
' is dropped while a file load, a load cancel or a discover cancel is active. Otherwise the device
' is found or created by port, address and baud rate, and control passes to OnSensorFound or
' OnDeviceFound. Those queue their events through QueueEvent instead of raising them at once. The
' Can* properties are derived from shared run and pending flags, and Disposing cancels discovery,
' stops the event generator, closes ports and unregisters the instance.
Imports DALDATOR.Devices.Logger
Imports DALDATOR.Pyro.Control
Imports DALDATOR.Devices.SessionData
Imports DALDATOR.Devices.Base
Imports DALDATOR.Devices.Enums
Imports DALDATOR.Pyro.Calibration
Imports DALDATOR.Pyro.Sensor
Imports DALDATOR.API
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports DALDATOR.API.Port

#Region "§ Discover events"
Partial Public Class DeviceCollection
    Inherits PyCollection(Of Device)
    Implements System.Runtime.Serialization.ISerializable
    Implements DoEventsGenerator.IDoEventsGenerator
    Implements DoEventsGenerator.IDoEventsGeneratorObject
    Implements Interfaces.IErrorHandler


#Region "§ destructuring events"

    Public Event SensorDisposing As SensorDisposingEventHandler
    ''' <summary>
    ''' Each event has an On* method that forwards to a Raise* method, so a subclass can override
    ''' either the reaction or the raising itself.
    ''' </summary>
    Protected Friend Overridable Sub OnSensorDisposing(ByVal e As DisposingEventArgs)
        RaiseSensorDisposing(e)
    End Sub
    Protected Friend Overridable Sub RaiseSensorDisposing(ByVal e As DisposingEventArgs)
        RaiseEvent SensorDisposing(Me, e)
    End Sub
    Public Event DeviceDisposing As DeviceDisposingEventHandler
    Protected Friend Overridable Sub OnDeviceDisposing(ByVal e As DisposingEventArgs)
        RaiseDeviceDisposing(e)
    End Sub
    Protected Friend Overridable Sub RaiseDeviceDisposing(ByVal e As DisposingEventArgs)
        RaiseEvent DeviceDisposing(Me, e)
    End Sub
    Public Event SensorDisposed As SensorDisposedEventHandler
    Protected Friend Overridable Sub OnSensorDisposed(ByVal e As DisposedEventArgs)
        RaiseSensorDisposed(e)
    End Sub
    Protected Friend Overridable Sub RaiseSensorDisposed(ByVal e As DisposedEventArgs)
        RaiseEvent SensorDisposed(Me, e)
    End Sub
    Public Event DeviceDisposed As DeviceDisposedEventHandler
    Protected Friend Overridable Sub OnDeviceDisposed(ByVal e As DisposedEventArgs)
        RaiseDeviceDisposed(e)
    End Sub
    Protected Friend Overridable Sub RaiseDeviceDisposed(ByVal e As DisposedEventArgs)
        RaiseEvent DeviceDisposed(Me, e)
    End Sub
#End Region

#Region "§ port blocking events"

    Public Event PortBlocked As PortBlockedEventHandler
    Protected Friend Overridable Sub RaisePortBlocked(ByVal e As PortDataEventArgs)
        RaiseEvent PortBlocked(Me, e)
    End Sub
    Public Event PortReleased As PortReleasedEventHandler
    Protected Friend Overridable Sub RaisePortReleased(ByVal e As PortDataEventArgs)
        RaiseEvent PortReleased(Me, e)
    End Sub
#End Region

#Region "§ ConnectingProgressed events"

    Public Event ConnectingProgressed As ConnectingProgressedEventHandler
    Protected Friend Overridable Sub OnConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseConnectingProgressed(e)
    End Sub
    Protected Friend Overridable Sub RaiseConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseEvent ConnectingProgressed(Me, e)
    End Sub
#End Region

#Region "§ ReloadRequired events"

    Public Event ReloadRequired As ReloadRequiredEventHandler
    ''' <summary>
    ''' The configuration's own event args are wrapped in the collection's ReloadRequiredEventArgs,
    ''' with this collection as the source, before raising.
    ''' </summary>
    Protected Overridable Sub OnReloadRequired(ByRef e As DALDATOR.API.Cfg.Cfg.ReloadRequiredEventArgs)
        RaiseReloadRequired(New ReloadRequiredEventArgs(Me, e))
    End Sub
    Protected Friend Overridable Sub RaiseReloadRequired(ByVal e As ReloadRequiredEventArgs)
        RaiseEvent ReloadRequired(Me, e)
    End Sub
#End Region

#Region "§ PyrSaveLoad events"

    Public Event PyrSaveLoad As PyrSaveLoadEventHandler
    ''' <summary>
    ''' As with ReloadRequired, the incoming args are wrapped with this collection as the source
    ''' before the event is raised.
    ''' </summary>
    Protected Overridable Sub OnPyrSaveLoad(ByRef e As DALDATOR.API.Pyr.Pyr.PyrSaveLoadEventArgs)
        RaisePyrSaveLoad(New PyrSaveLoadEventArgs(Me, e))
    End Sub
    Protected Friend Overridable Sub RaisePyrSaveLoad(ByVal e As PyrSaveLoadEventArgs)
        RaiseEvent PyrSaveLoad(Me, e)
    End Sub
#End Region

#Region "§ Sensor Connecting Progression"

    Public Event SensorConnectingProgressed As SensorConnectingProgressedEventHandler
    Protected Friend Overridable Sub OnSensorConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseSensorConnectingProgressed(e)
    End Sub
    Protected Friend Overridable Sub RaiseSensorConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseEvent SensorConnectingProgressed(Me, e)
    End Sub
#End Region

#Region "§ Device ConnectingProgression"

    Public Event DeviceConnectingProgressed As DeviceConnectingProgressedEventHandler
    Protected Friend Overridable Sub OnDeviceConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseDeviceConnectingProgressed(e)
    End Sub
    Protected Friend Overridable Sub RaiseDeviceConnectingProgressed(ByVal e As ConnectingProgressedEventArgs)
        RaiseEvent DeviceConnectingProgressed(Me, e)
    End Sub
#End Region

#Region "§ Discover found"

    Public Event DiscoverFound As DiscoverFoundEventHandler

    ''' <summary>
    ''' Discovery results are dropped while a file load is running (except the stored devices its
    ''' stream brings) or about to be cancelled, or while a cancel is pending.
    ''' </summary>
    Protected Overridable Sub OnDiscoverFound(ByRef e As DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs)
        ' Checks run in a fixed order and each one simply exits, so a rejected result creates no
        ' device and queues no event.
        If CancelLoadFromFilePending Then Exit Sub

        ' The stored devices of a configuration file come through here while it loads.
        If DeviceCollection.LoadFromFileRunning AndAlso Not Me.LoadFromStreamRunning Then Exit Sub

        If CancelDiscoverPending Then Exit Sub

        ' The device key is built with the sensor address empty, so a device is identified by
        ' port, address and baud rate alone.
        Dim sens_settings As Settings = Me.CreateSensorSettingsInstanceFromTemplate(New Settings(e.DeviceSettings.PortName, e.DeviceSettings.Address, e.DeviceSettings.Baudrate, 1000, ""))

        ' An existing device is reused so repeated results for the same port and address do not
        ' add duplicates; only a newly created one is marked _found.
        Dim dev As Device = FindBySettings(sens_settings)
        If dev Is Nothing Then
            dev = CreateDeviceInstanceFromTemplate(sens_settings, e.DeviceSettings.Header)
            dev._found = True
            ' Whether the new device connects on being added follows ConnectOnDiscoverFound.
            Me.Add(dev, ConnectOnDiscoverFound, False)
        End If


        ' A sensor result takes precedence over a device result; if neither flag is set, the
        ' device is still added but no event is queued.
        If e.SensorFound Then
            OnSensorFound(dev, e)
        ElseIf e.DeviceFound Then
            OnDeviceFound(dev, e)
        End If
    End Sub
    Protected Overridable Sub RaiseDiscoverFound(ByVal e As DiscoverFoundEventArgs)
        RaiseEvent DiscoverFound(Me, e)
    End Sub

    Public Event SensorFound As SensorFoundEventHandler
    Protected Overridable Sub OnSensorFound(dev As Device, e As DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs)
        ' This key extends the device key with the sensor address, so the lookup in dev.Sensors
        ' tells apart the sensors of one device.
        Dim sens_settings As Settings = Me.CreateSensorSettingsInstanceFromTemplate(New Settings(e.DeviceSettings.PortName, e.DeviceSettings.Address, e.DeviceSettings.Baudrate, 1000, e.SensorSettings.Address))

        Dim sens As Sensor = dev.Sensors.FindBySettings(sens_settings)
        If sens Is Nothing Then
            sens = Me.CreateSensorInstanceFromTemplate(sens_settings, e.SensorSettings.Header)
            sens._found = True
            dev.Sensors.Add(sens, ConnectOnDiscoverFound, False)
        End If

        ' SensorFound is queued before DiscoverFound. The DiscoverFound args carry the device, not
        ' the sensor, so handlers of that event see the parent device in both the sensor and
        ' device cases.
        Me.QueueEvent(Enums.EventName.SensorFound, New SensorFoundEventArgs(sens, e))
        Me.QueueEvent(Enums.EventName.DiscoverFound, New DiscoverFoundEventArgs(dev, e))
    End Sub
    Protected Overridable Sub RaiseSensorFound(ByVal e As SensorFoundEventArgs)
        RaiseEvent SensorFound(Me, e)
    End Sub
    Public Event DeviceFound As DeviceFoundEventHandler
    Protected Overridable Sub OnDeviceFound(ByVal dev As Device, ByVal e As DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs)
        ' Unlike a sensor result, nothing is created here; the device was already found or added
        ' by OnDiscoverFound.
        Me.QueueEvent(Enums.EventName.DeviceFound, New DeviceFoundEventArgs(dev, e))
        Me.QueueEvent(Enums.EventName.DiscoverFound, New DiscoverFoundEventArgs(dev, e))
    End Sub
    Protected Overridable Sub RaiseDeviceFound(ByVal e As DeviceFoundEventArgs)
        RaiseEvent DeviceFound(Me, e)
    End Sub
#End Region

#Region "§ Properties"
    ''' <summary>
    ''' The setter also copies the value to Py.bConnectAfterEachFound, while the getter reads only
    ''' the field. DefaultValue is designer metadata and does not set the field.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Overridable Property ConnectOnDiscoverFound() As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return _connectondiscoverfound
        End Get
        Set(ByVal value As Boolean)
            _connectondiscoverfound = value
            Py.bConnectAfterEachFound = value
        End Set
    End Property

#End Region

#Region "§ Static"
#End Region

#Region "§ Discover & Loading Flags"

    ''' <summary>
    ''' True only when discovery is accessible and no discover is running, pending or being
    ''' cancelled.
    ''' </summary>
    Public ReadOnly Property CanDiscover As Boolean
        <DebuggerNonUserCode()> _
        Get
            If Not Me.DiscoverAccessable Then Return False
            If Me.DiscoverRunning Then Return False
            If Me.DiscoverPending Then Return False
            If Me.CancelDiscoverPending Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' The result is True exactly when discovery is accessible and running; the pending state does
    ''' not change the outcome.
    ''' </summary>
    Public ReadOnly Property CanCancelDiscover As Boolean
        <DebuggerNonUserCode()> _
        Get
            If Not Me.DiscoverAccessable Then Return False
            If Not Me.DiscoverRunning Then Return False
            If Me.DiscoverPending Then Return True
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Skipping is allowed while a discover is pending or running, but not again once a skip is
    ''' already pending.
    ''' </summary>
    Public ReadOnly Property CanSkipDiscover As Boolean
        <DebuggerNonUserCode()> _
        Get
            If Not Me.DiscoverAccessable Then Return False
            If Me.SkipDiscoverPending Then Return False
            If Me.DiscoverPending Then Return True
            If Me.DiscoverRunning Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Any file load, including one in another collection, or a save or Pyr run makes discovery
    ''' inaccessible. That in turn makes all three Can* properties False.
    ''' </summary>
    Public ReadOnly Property DiscoverAccessable As Boolean
        <DebuggerNonUserCode()> _
        Get
            If DeviceCollection.LoadFromFileRunning Then Return False
            If Me.SaveToFileRunning Then Return False
            If Me.PyrRunning Then Return False
            Return True

        End Get
    End Property

#End Region

#Region "§ Destructing"

    ''' <summary>
    ''' Asynchronous disposal is handed entirely to the event generator.
    ''' </summary>
    Public Overrides Function DisposeAsync() As Boolean
        Return _doeventsgenerator.DisposeAsync()
    End Function

    Public Overrides Sub Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' A running discover is cancelled while the event generator still exists. Ports are closed
    ''' unless bKeepPortOpened is set. Finally the instance leaves the shared DeviceCollectionList
    ''' and the shared instance counter is decremented.
    ''' </summary>
    Protected Overrides Sub Disposing()
        If Me.DiscoverRunning Then Me.CancelDiscover()
        _doeventsgenerator.Dispose()
        If Not bKeepPortOpened Then Me.ClosePorts("", DALDATOR.API.Port.Port.PORT_TYPE.ALL)
        DeviceCollection.DeviceCollectionList.Remove(Me)
        DeviceCollection.InstanceCounter -= 1
    End Sub

#End Region


End Class
#End Region
