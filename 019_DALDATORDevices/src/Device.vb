' Represents one device with its own SensorCollection and routes the events of the device and its
' sensors to the DeviceCollection it belongs to. The constructors attach the sensors to the device
' while the shared _legalset flag is open. Assigning DeviceCollection unhooks every handler from
' the old collection and hooks the same set onto the new one, for the device and for each sensor.
' The SensorAdded and SensorRemoved handlers keep sensors that are added later in step with this.
' DoEvents processes the device's queue and then each sensor's. Disposal stops the
' DoEventsGenerator thread, clears the sensors, and disposes the generator last.
Imports System.ComponentModel

''' <summary>
''' Ein Pyrometer (Gerät) an einem Port, mit seinen Sensoren. In einer DeviceCollection leitet es
''' seine Ereignisse und die seiner Sensoren an die Warteschlange der Collection weiter.
''' </summary>
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class Device : Inherits Py

#Region "Shared"
  ''' <summary>
  ''' Opened only by the collections around the assignments of DeviceCollection and
  ''' SensorCollection.Device, see Exceptions.CheckIllegalAccess.
  ''' </summary>
  Friend Shared _legalset As Boolean
  Friend Shared __keepportopened As Boolean

  ''' <summary>
  ''' Raised at the end of the Settings constructor, which every other constructor calls.
  ''' </summary>
  Public Shared Event DeviceCreated As DeviceCreatedEventHandler
  Public Delegate Sub DeviceCreatedEventHandler(sender As Object, e As DeviceCreatedEventArgs)
  Public Shared Event FileSaveBeforeLoadingRequired As DeviceCollection.FileSaveBeforeLoadingRequiredEventHandler
  Public Shared Event FileLoadBegin As DeviceCollection.FileLoadBeginEventHandler
  Public Shared Event FileLoadProgressed As DeviceCollection.FileLoadProgressedEventHandler
  Public Shared Event FileLoadCompleted As DeviceCollection.FileLoadCompletedEventHandler
  Public Shared Event FileStreamLoadBegin As DeviceCollection.FileStreamLoadBeginEventHandler
  Public Shared Event FileStreamLoading As DeviceCollection.FileStreamLoadingEventHandler
  Public Shared Event FileSaveBegin As DeviceCollection.FileSaveBeginEventHandler
  Public Shared Event FileSaveCompleted As DeviceCollection.FileSaveCompletedEventHandler
  Public Shared Event FileStreamSaveBegin As DeviceCollection.FileStreamSaveBeginEventHandler
  Public Shared Event FileStreamSaving As DeviceCollection.FileStreamSavingEventHandler

  ''' <summary>
  ''' A single device is loaded with a configuration file of a collection.
  ''' </summary>
  Public Shared ReadOnly Property LoadFileName As String
    Get
      ' A device reports the shared LoadFileName of DeviceCollection.
      Return DeviceCollection.LoadFileName
    End Get
  End Property

  ''' <summary>
  ''' Searches the ports through the driver; everything found is reported through the callbacks.
  ''' </summary>
  Public Shared Sub Discover(devmax As Integer, discport As String, porttype As API.Port.Port.PORT_TYPE, brefreshSensorCount As Integer, b7BITS As Boolean, discAdr As String, discbaud As Integer,
                             onportopened As API.Port.Port.OnPortOpenedDelegate, onportclosing As API.Port.Port.OnPortClosingDelegate, onportclosed As API.Port.Port.OnPortClosedDelegate,
                             ondiscbegin As API.Discover.DiscoverModule.OnDiscoverBeginDelegate, ondiscprogressed As API.Discover.DiscoverModule.OnDiscoverProgressedDelegate,
                             ondiscfound As API.Discover.DiscoverModule.OnDiscoverFoundDelegate, ondisccompleted As API.Discover.DiscoverModule.OnDiscoverCompletedDelegate)
    ' devcnt starts at 0 and is passed to the driver call. Its value is not read afterwards.
    Dim devcnt As Integer = 0
    ' CInt(discAdr) throws for non-numeric text before the driver is called, and b7BITS becomes 1
    ' or 0. The driver receives the discover callbacks before the port callbacks, an order that
    ' differs from this method's parameters.
    Dim errmsg As String = API.Discover.DiscoverModule.Discover(devcnt, devmax, discport, porttype, CInt(discAdr), discbaud, brefreshSensorCount, If(b7BITS, 1, 0), ondiscbegin, ondiscprogressed, ondiscfound, ondisccompleted, onportopened, onportclosing, onportclosed)
    ' Any non-empty text from the driver counts as failure and is thrown as a plain Exception with
    ' that text.
    If Not String.IsNullOrEmpty(errmsg) Then Throw New Exception(errmsg)
  End Sub
#End Region

  Private _devicecollection As DeviceCollection
  ''' <summary>
  ''' Instance field initialisers run after MyBase.New returns, so this field is Nothing while the
  ''' base constructor runs.
  ''' </summary>
  Private _sensors As New SensorCollection
  ''' <summary>
  ''' WithEvents lets the Handles clause on _doeventsgenerator_DoEventRaised attach automatically.
  ''' </summary>
  Protected Friend WithEvents _doeventsgenerator As DoEventsGenerator

#Region "ctr"
  ''' <summary>
  ''' Packs the arguments into a Settings object. With defaults, the address is "00", the baud is
  ''' 19200 and tout is 1000.
  ''' </summary>
  Public Sub New(port As String, Optional devadr As String = "00", Optional baud As Integer = 19200, Optional tout As Integer = 1000, Optional senadr As String = "")
    Me.New(New Settings(port, devadr, baud, tout, senadr))
  End Sub
  ''' <summary>
  ''' CopyFromHeader runs after the inner constructor has already raised DeviceCreated, so
  ''' DeviceCreated handlers see the device without the header data.
  ''' </summary>
  Public Sub New(settings As Settings, header As API.Discover.DiscoverModule.header)
    Me.New(settings)
    CopyFromHeader(header)
  End Sub
  Public Sub New(settings As Settings)
    MyBase.New(settings)
    _doeventsgenerator = New DoEventsGenerator(Me)
    ' The flag lets the assignment below pass the access check. The Finally block closes it again
    ' even if the assignment throws.
    _legalset = True
    Try
      _sensors.Device = Me
    Finally
      _legalset = False
    End Try
    ' Raised only after the sensors belong to this device.
    RaiseEvent DeviceCreated(Me, New DeviceCreatedEventArgs(Me))
  End Sub
#End Region

#Region "Sensors"
  Public Event SensorAdded(sender As Object, e As SensorAddedEventArgs)
  Public Event SensorRemoved(sender As Object, e As SensorRemovedEventArgs)

  Public ReadOnly Property Sensors As SensorCollection
    <DebuggerNonUserCode()> Get
      Return _sensors
    End Get
  End Property

  Protected Friend Overridable Sub Sensors_SensorAdded(sender As Object, e As SensorAddedEventArgs)
    ' With no collection, BindEvents returns at once. Such a sensor is bound later, when BindAll
    ' runs on assignment of a collection.
    BindEvents(e.Sensor, DeviceCollection, True)
    RaiseEvent SensorAdded(Me, e)
  End Sub
  Protected Friend Overridable Sub Sensors_SensorRemoved(sender As Object, e As SensorRemovedEventArgs)
    ' Unhooks the removed sensor from the current collection before the event goes out.
    BindEvents(e.Sensor, DeviceCollection, False)
    RaiseEvent SensorRemoved(Me, e)
  End Sub
#End Region

#Region "DeviceCollection"
  ''' <summary>
  ''' Set by the collection only. The events of the device and its sensors then go to it.
  ''' </summary>
  Public Overrides Property DeviceCollection As DeviceCollection
    <DebuggerNonUserCode()> Get
      Return _devicecollection
    End Get
    Set(value As DeviceCollection)
      ' Guarded by _legalset, which the collections open around this assignment.
      Exceptions.Exceptions.CheckIllegalAccess(_legalset)
      ' Assigning the same collection again returns here, so its handlers are not added twice.
      If _devicecollection Is value Then Exit Property
      ' The old collection is unhooked before the field changes and the new one is hooked after.
      ' Moving a device from collection A to B therefore leaves no handler on A.
      BindAll(_devicecollection, False)
      _devicecollection = value
      BindAll(_devicecollection, True)
    End Set
  End Property

  Private Sub BindAll(devs As DeviceCollection, bind As Boolean)
    ' Covers a device leaving a collection (new value Nothing) and a device joining its first one
    ' (old value Nothing).
    If devs Is Nothing Then Exit Sub
    BindEvents(Me, devs, bind)
    If bind Then
      ' These two handlers let the collection follow sensors that are added to or removed from
      ' this device later.
      AddHandler SensorAdded, AddressOf devs.Device_SensorAdded
      AddHandler SensorRemoved, AddressOf devs.Device_SensorRemoved
    Else
      RemoveHandler SensorAdded, AddressOf devs.Device_SensorAdded
      RemoveHandler SensorRemoved, AddressOf devs.Device_SensorRemoved
    End If
    ' Only sensors present at this moment are bound here; later ones go through
    ' Sensors_SensorAdded.
    For Each sen In Sensors
      BindEvents(sen, devs, bind)
    Next
  End Sub

  ''' <summary>
  ''' Joins (or parts) the events of a device or sensor and the Device_ handlers of the collection.
  ''' </summary>
  Friend Shared Sub BindEvents(py As Py, devs As DeviceCollection, bind As Boolean)
    If py Is Nothing OrElse devs Is Nothing Then Exit Sub
    If bind Then
      AddHandler py.DiscoverFound, AddressOf devs.Device_DiscoverFound
      AddHandler py.PresentingData, AddressOf devs.Device_PresentingData
      AddHandler py.ParameterValueChanged, AddressOf devs.Device_ParameterValueChanged
      AddHandler py.LoadProgressed, AddressOf devs.Device_LoadProgressed
      AddHandler py.LoadCompleted, AddressOf devs.Device_LoadCompleted
      AddHandler py.ReadParameterCompleted, AddressOf devs.Device_ReadParameterCompleted
      AddHandler py.SelectedParameterNumberChanged, AddressOf devs.Device_SelectedParameterNumberChanged
      AddHandler py.SelectedParameterNumberChanging, AddressOf devs.Device_SelectedParameterNumberChanging
      AddHandler py.ConnectingProgressed, AddressOf devs.Device_ConnectingProgressed
      AddHandler py.Connected, AddressOf devs.Device_Connected
      AddHandler py.MaskedChanged, AddressOf devs.Device_MaskedChanged
      AddHandler py.ReloadRequired, AddressOf devs.Device_ReloadRequired
      AddHandler py.PyrSaveLoad, AddressOf devs.Device_PyrSaveLoad
      ' Sensors and devices report disposal to different collection handlers.
      If py.IsSensor Then
        AddHandler py.Disposing, AddressOf devs.Device_SensorDisposing
        AddHandler py.Disposed, AddressOf devs.Device_SensorDisposed
      Else
        AddHandler py.Disposing, AddressOf devs.Device_Disposing
        AddHandler py.Disposed, AddressOf devs.Device_Disposed
      End If
    Else
      RemoveHandler py.DiscoverFound, AddressOf devs.Device_DiscoverFound
      RemoveHandler py.PresentingData, AddressOf devs.Device_PresentingData
      RemoveHandler py.ParameterValueChanged, AddressOf devs.Device_ParameterValueChanged
      RemoveHandler py.LoadProgressed, AddressOf devs.Device_LoadProgressed
      RemoveHandler py.LoadCompleted, AddressOf devs.Device_LoadCompleted
      RemoveHandler py.ReadParameterCompleted, AddressOf devs.Device_ReadParameterCompleted
      RemoveHandler py.SelectedParameterNumberChanged, AddressOf devs.Device_SelectedParameterNumberChanged
      RemoveHandler py.SelectedParameterNumberChanging, AddressOf devs.Device_SelectedParameterNumberChanging
      RemoveHandler py.ConnectingProgressed, AddressOf devs.Device_ConnectingProgressed
      RemoveHandler py.Connected, AddressOf devs.Device_Connected
      RemoveHandler py.MaskedChanged, AddressOf devs.Device_MaskedChanged
      RemoveHandler py.ReloadRequired, AddressOf devs.Device_ReloadRequired
      RemoveHandler py.PyrSaveLoad, AddressOf devs.Device_PyrSaveLoad
      If py.IsSensor Then
        RemoveHandler py.Disposing, AddressOf devs.Device_SensorDisposing
        RemoveHandler py.Disposed, AddressOf devs.Device_SensorDisposed
      Else
        RemoveHandler py.Disposing, AddressOf devs.Device_Disposing
        RemoveHandler py.Disposed, AddressOf devs.Device_Disposed
      End If
    End If
  End Sub
#End Region

#Region "File"
  Private _savefilename As String
  Public ReadOnly Property SaveFileName As String
    <DebuggerNonUserCode()> Get
      Return _savefilename
    End Get
  End Property
  ''' <summary>
  ''' Saves a device that belongs to no collection as the configuration of a collection holding
  ''' only it; the device stays alone afterwards.
  ''' </summary>
  Public Sub SaveToFile(file As String)
    ' A device in a collection saves the whole collection's file. SaveFileName is not updated on
    ' this path.
    If DeviceCollection IsNot Nothing Then
      DeviceCollection.SaveToFile(file, FileSaveReason.SaveToFile)
      Exit Sub
    End If
    ' A temporary collection holding only this device produces the same file format as a full one.
    Dim devs As New DeviceCollection(False)
    Try
      devs.Add(Me, False)
      devs.SaveToFile(file, FileSaveReason.SaveToFile)
      ' Only the temporary collection's file name is stored, and only when SaveToFile returned
      ' without throwing.
      _savefilename = devs.SaveFileName
    Finally
      ' Runs even when saving fails. The device leaves the temporary collection, and the
      ' collection is taken out of DeviceCollectionList, so the device is alone afterwards.
      devs.Remove(Me)
      DeviceCollection.DeviceCollectionList.Remove(devs)
    End Try
  End Sub
#End Region

#Region "Numbers"
  ''' <summary>
  ''' 1-based position in the collection; a single device is number 1.
  ''' </summary>
  Public Overrides ReadOnly Property DeviceNumber As UInteger
    <DebuggerNonUserCode()> Get
      If DeviceCollection Is Nothing Then Return 1
      ' IndexOf is 0-based, so the third device (index 2) is number 3. A device that is not in the
      ' list gives -1 + 1 = 0.
      Return CUInt(DeviceCollection.IndexOf(Me) + 1)
    End Get
  End Property
  Public Overrides ReadOnly Property SensorNumber As UInteger
    <DebuggerNonUserCode()> Get
      ' A device always reports sensor number 0.
      Return 0
    End Get
  End Property
#End Region

#Region "Running states of the collection"
  Public Overrides ReadOnly Property SaveToFileRunning As Boolean
    <DebuggerNonUserCode()> Get
      ' A device without a collection reports no save running.
      Return DeviceCollection IsNot Nothing AndAlso DeviceCollection.SaveToFileRunning
    End Get
  End Property
  Public Overrides ReadOnly Property LoadFromStreamRunning As Boolean
    <DebuggerNonUserCode()> Get
      Return DeviceCollection IsNot Nothing AndAlso DeviceCollection.LoadFromStreamRunning
    End Get
  End Property
  Public Overrides ReadOnly Property SaveToStreamRunning As Boolean
    <DebuggerNonUserCode()> Get
      Return DeviceCollection IsNot Nothing AndAlso DeviceCollection.SaveToStreamRunning
    End Get
  End Property
#End Region

#Region "Events"
  ''' <summary>
  ''' A find of the driver at this device goes to the collection, which adds devices and sensors.
  ''' </summary>
  Protected Overrides Sub OnDiscoverFound(ByRef e As API.Discover.DiscoverModule.DiscoverFoundEventArgs)
    ' Wraps the driver's arguments with this device as the source and sends them through
    ' RaiseDiscoverFound.
    RaiseDiscoverFound(New DiscoverFoundEventArgs(Me, e))
  End Sub

  ''' <summary>
  ''' A function run reports Nothing when it went through; only real exceptions are passed on.
  ''' </summary>
  Protected Friend Overrides Sub OnException(ex As ExceptionEventArgs)
    ' A Nothing exception marks a successful run and is dropped.
    If ex.Exception Is Nothing Then Exit Sub
    If DeviceCollection IsNot Nothing Then
      ' The collection handles the error when there is one. Otherwise it goes to the shared Py
      ' handler with this device as the sender.
      DeviceCollection.OnException(ex)
    Else
      Py.HandleUnhandledException(Me, ex)
    End If
  End Sub
#End Region

#Region "DoEvents"
  Public Event DoEventsRaised As DeviceCollection.DoEventsRaisedEventHandler
  Private Sub _doeventsgenerator_DoEventRaised(sender As Object, e As SourceObjectEventArgs) Handles _doeventsgenerator.DoEventRaised
    ' Forwards the generator's event with the device as sender.
    RaiseEvent DoEventsRaised(Me, e)
  End Sub
  ''' <summary>
  ''' The queues of the sensors are worked off with the device's.
  ''' </summary>
  Protected Friend Overrides Sub DoEvents()
    ' The device's own queue comes first, then each sensor's, in collection order.
    MyBase.DoEvents()
    ' The collection's own copy, taken under its lock: List's ToArray beside a disposal's Remove
    ' on another thread held Nothing in place of a sensor.
    For Each sen In Sensors
      sen.DoEvents()
    Next
  End Sub
#End Region

#Region "Dispose"
  Public Overrides Function DisposeAsync() As Boolean
    ' Disposal on this path is delegated to the generator, and its result is returned unchanged.
    Return _doeventsgenerator.DisposeAsync()
  End Function
  Protected Overrides Sub OnDisposingStarted()
    ' The generator thread is stopped before the sensors are cleared. The generator object itself
    ' is disposed only later, in OnDisposePost.
    _doeventsgenerator.StopDoEventThread()
    Sensors.Clear(True)
  End Sub
  Protected Overrides Sub OnDisposePost()
    _doeventsgenerator.Dispose()
  End Sub
#End Region

End Class
