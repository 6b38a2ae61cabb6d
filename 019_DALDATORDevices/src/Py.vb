' Abstract base for a device or a sensor that reads, writes and presents named parameters over the
' port that Settings describes: port name, device address, baud rate and sensor address. These
' settings and this instance's callbacks go to the API.Parameter and API.Pyr modules on every
' call. Connect probes the available parameter headers for ItemOpto and keeps those that answer
' "true" in the supported-parameter array. A non-empty array is what IsConnected means, and
' Disconnect releases it. Parameter work runs directly or is queued into DoQueueList, and DoEvents
' drains the queue in batches with progress, cancellation and completion events. Instance events
' are raised by Raise... methods that wrap them in EventRaising and EventRaised. When a
' DeviceCollection is attached, discovery state, selection flags and the last used file come from
' the collection rather than the instance.
Imports System.Runtime.Serialization
Imports System.Threading
Imports DALDATOR.API.Discover.DiscoverModule
Imports DALDATOR.API.Pyr.Pyr
Imports DALDATOR.Devices.Classes

''' <summary>
''' Base class for communication with a pyrometer device or sensor
''' </summary>
<Serializable()> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Partial Public MustInherit Class Py
  Implements Interfaces.IDisposable, DoEventsGenerator.IDoEventsGenerator, Interfaces.IErrorHandler

#Region "Shared"
  ''' <summary>
  ''' access to list of Py instances
  ''' </summary>
  ''' <remarks>Class Py contains list of all instances of Py class as shared member.</remarks>
  Public Shared PyList As New List(Of Py)

  ''' <summary>
  ''' One comparer instance shared by all instances; SelectedParameters uses it to sort the selected
  ''' headers by ascending SelectedNumber.
  ''' </summary>
  Friend Shared _selectedparameternamescomparer As New SelectedParameterCollectionComparer

  Public Shared bConnectAfterEachFound As Boolean = False
#End Region

#Region "Events"

#Region "Device Parameter Read"

  Public Event SelectedParameterNumberChanged(sender As Object, e As SelectedParameterNumberChangedEventArgs)
  ''' <summary>
  ''' Overridable hook; derived classes that override it must call the base or the Raise method, or
  ''' the event and its EventRaising/EventRaised bracket are skipped.
  ''' </summary>
  Protected Friend Overridable Sub OnSelectedParameterNumberChanged(e As SelectedParameterNumberChangedEventArgs)
    RaiseSelectedParameterNumberChanged(e)
  End Sub
  ''' <summary>
  ''' Order matters: EventRaising first so RaisingEvent holds these args while handlers run, then
  ''' the event itself, then EventRaised, which stores the args as LastRaisedEvent. Every Raise
  ''' method below follows the same three steps.
  ''' </summary>
  Protected Friend Overridable Sub RaiseSelectedParameterNumberChanged(e As SelectedParameterNumberChangedEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.SelectedParameterNumberChanged, e))
    RaiseEvent SelectedParameterNumberChanged(Me, e)
    OnEventRaised(New RaiseEventArgs(Enums.EventName.SelectedParameterNumberChanged, e))
  End Sub
  Public Event SelectedParameterNumberChanging(sender As Object, e As SelectedParameterNumberChangingEventArgs)
  ''' <summary>
  ''' Returns the same args object after handlers ran, so a caller can read back whatever the
  ''' handlers set on it.
  ''' </summary>
  Protected Friend Overridable Function OnSelectedParameterNumberChanging(e As SelectedParameterNumberChangingEventArgs) As SelectedParameterNumberChangingEventArgs
    RaiseSelectedParameterNumberChanging(e)
    Return e
  End Function
  Protected Friend Overridable Sub RaiseSelectedParameterNumberChanging(e As SelectedParameterNumberChangingEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.SelectedParameterNumberChanging, e))
    RaiseEvent SelectedParameterNumberChanging(Me, e)
    OnEventRaised(New RaiseEventArgs(Enums.EventName.SelectedParameterNumberChanging, e))
  End Sub

#Region "LoadProgressed"
  Public Event LoadProgressed(sender As Object, e As LoadProgressedEventArgs)
  ''' <summary>
  ''' Returns the args so DoEvents can read Cancel after the handlers ran and stop the batch.
  ''' </summary>
  Protected Friend Overridable Function OnLoadProgressed(e As LoadProgressedEventArgs) As LoadProgressedEventArgs
    Return RaiseLoadProgressed(e)
  End Function
  Protected Friend Overridable Function RaiseLoadProgressed(e As LoadProgressedEventArgs) As LoadProgressedEventArgs
    ' _eloadprog holds the args only while the event is being raised and is cleared afterwards.
    ' LoadingMessage therefore shows a percentage only while a LoadProgressed raise is in progress
    ' and returns "" between raises.
    _eloadprog = e
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.LoadProgressed, e))
    RaiseEvent LoadProgressed(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.LoadProgressed, e))
    _eloadprog = Nothing
    Return e
  End Function
#End Region

#Region "LoadCompleted"
  Public Event LoadCompleted(sender As Object, e As LoadCompletedEventArgs)
  Protected Friend Overridable Sub OnLoadCompleted(e As LoadCompletedEventArgs)
    RaiseLoadCompleted(e)
  End Sub
  Protected Friend Overridable Sub RaiseLoadCompleted(e As LoadCompletedEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.LoadCompleted, e))
    RaiseEvent LoadCompleted(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.LoadCompleted, e))
  End Sub
#End Region

#Region "PresentingData"
  Public Event PresentingData(sender As Object, e As PresentingDataEventArgs)
  ''' <summary>
  ''' PresentParameter calls this at every exit, with or without presented data, so handlers see one
  ''' PresentingData per presentation attempt.
  ''' </summary>
  Protected Friend Overridable Sub OnPresentingData(e As PresentingDataEventArgs) 'Child classes overide this
    RaisePresentingData(e)
  End Sub
  Protected Friend Overridable Sub RaisePresentingData(e As PresentingDataEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.PresentingData, e))
    RaiseEvent PresentingData(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.PresentingData, e))
  End Sub
#End Region

#Region "ParamValueChanged"
  Public Event ParameterValueChanged(sender As Object, e As ParameterValueChangedEventArgs)
  ''' <summary>
  ''' Runs for writes (WriteParameterValue) and for streamed values during a load (OnPyrSaveLoad).
  ''' The port settings are kept in step with the device before anyone else is told. The parameter's
  ''' own data object is notified next, and the public event is raised last; without a header only
  ''' the event is raised.
  ''' </summary>
  Protected Friend Overridable Sub OnParameterValueChanged(e As ParameterValueChangedEventArgs) 'Child classes overide this
    If Not e.ParameterHeader Is Nothing Then
      Select Case e.ParameterName
        Case "devbaud"
          ' A change of "devbaud" makes later commands use the new rate, e.g. a read value "9600"
          ' sets Settings.Baudrate to 9600. The value must convert with CInt; a non-numeric string
          ' throws here before the event is raised.
          Me.Settings.Baudrate = CInt(e.ParameterReadValue)
        Case "devadr"
          ' A change of "devadr" makes later commands address the device under its new address.
          Me.Settings.DeviceAddress = e.ParameterReadValue
        Case Else
      End Select

      ' The parameter data object gets the change before outside handlers of ParameterValueChanged
      ' do.
      e.ParameterHeader.ToParameterData.Py_ParameterValueChanged(Me, e)
    End If
    RaiseParameterValueChanged(e)
  End Sub
  Protected Friend Overridable Sub RaiseParameterValueChanged(e As ParameterValueChangedEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.ParameterValueChanged, e))
    RaiseEvent ParameterValueChanged(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.ParameterValueChanged, e))
  End Sub
#End Region

#Region "RunFunctionCompleted"
  Public Event RunFunctionCompleted(sender As Object, e As RunFunctionCompletedEventArgs)
  Protected Friend Overridable Sub OnRunFunctionCompleted(e As RunFunctionCompletedEventArgs)
    RaiseRunFunctionCompleted(e)
  End Sub
  Protected Friend Overridable Sub RaiseRunFunctionCompleted(e As RunFunctionCompletedEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.RunFunctionComplete, e))
    RaiseEvent RunFunctionCompleted(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.RunFunctionComplete, e))
  End Sub
#End Region

#Region "ReadParameterCompleted"
  Public Event ReadParameterCompleted(sender As Object, e As ReadParameterCompletedEventArgs)
  Protected Friend Overridable Sub OnReadParameterCompleted(e As ReadParameterCompletedEventArgs)
    ' The header is renamed only when the parameter data object accepts the read (returns True)
    ' and the read came from this instance itself. The public event is raised in every case, even
    ' without a header.
    If Not e.ParameterHeader Is Nothing Then
      If e.ParameterHeader.ToParameterData.Py_ReadParameterCompleted(Me, e) = True Then
        If e.SourceObject Is Me Then

          Select Case e.ParameterName
            Case "name"
              ' A read of "name" renames the header, so HeaderName and ToString follow the value
              ' read from the device.
              Me.UpdateHeader(e.ParameterName, e.ParameterReadValue)
          End Select
        End If
      End If
    End If

    RaiseReadParameterCompleted(e)
  End Sub
  ''' <summary>
  ''' Only "name" and "label" are acted on. A new header is built from the old one plus the new
  ''' name, and only when the name differs from HeaderName. Because HeaderName returns an explicitly
  ''' set name first, the comparison is made against that name when one is set.
  ''' </summary>
  Private Sub UpdateHeader(paramname_name As String, paramvalue_name As String)
    If paramname_name = "name" OrElse paramname_name = "label" Then
      If Not Me.HeaderName = paramvalue_name Then
        Me.Header = New API.Discover.DiscoverModule.header(Me.Header, paramvalue_name)
      End If
    End If
  End Sub
  Protected Friend Overridable Sub RaiseReadParameterCompleted(e As ReadParameterCompletedEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.ReadParameterCompleted, e))
    RaiseEvent ReadParameterCompleted(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.ReadParameterCompleted, e))
  End Sub
#End Region

#End Region

#Region "Dispose"
  ''' <summary>
  ''' Occurs when instance of device or sensor is disposing, before cleaning resources
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Event Disposing(sender As Object, e As DisposingEventArgs)
  ''' <summary>
  ''' Raised by Dispose(True) as the first step, while the instance is still connected and its queue
  ''' still exists.
  ''' </summary>
  Protected Friend Overridable Sub OnDisposing(e As DisposingEventArgs) 'Child classes overide this
    RaiseDisposing(e)
  End Sub
  Protected Friend Overridable Sub RaiseDisposing(e As DisposingEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.Disposing, e))
    RaiseEvent Disposing(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.Disposing, e))
  End Sub
  ''' <summary>
  ''' Occurs after object is disposed
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Event Disposed(sender As Object, e As DisposedEventArgs)
  ''' <summary>
  ''' Raised by Dispose after Disconnect and after Header and Found are cleared, but before
  ''' OnDisposePost and removal from PyList.
  ''' </summary>
  Protected Friend Overridable Sub OnDisposingCompleted(e As DisposedEventArgs)
    RaiseDisposed(e)
  End Sub
  Protected Friend Overridable Sub RaiseDisposed(e As DisposedEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.Disposed, e))
    RaiseEvent Disposed(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.Disposed, e))
  End Sub
  Private _disposing As Boolean
  Private _disposed As Boolean
#End Region

#Region "DiscoverFound"
  ''' <summary>
  ''' Passed ByRef as the discovery callback to every API read, write and Pyr call this class makes,
  ''' so derived classes decide what a discovery result means for them.
  ''' </summary>
  Protected MustOverride Sub OnDiscoverFound(ByRef e As API.Discover.DiscoverModule.DiscoverFoundEventArgs)
  Public Event DiscoverFound(sender As Object, e As DiscoverFoundEventArgs)
  Protected Friend Overridable Function RaiseDiscoverFound(e As DiscoverFoundEventArgs) As DiscoverFoundEventArgs
    ' While a derived class reports LoadFromStreamRunning, discovery results are swallowed: the
    ' args come back unchanged and neither DiscoverFound nor EventRaising/EventRaised is raised.
    If Me.LoadFromStreamRunning = True Then
      Return e
    End If

    OnEventRaising(New RaiseEventArgs(Enums.EventName.DiscoverFound, e))
    RaiseEvent DiscoverFound(Me, e)
    OnEventRaised(New RaiseEventArgs(Enums.EventName.DiscoverFound, e))
    Return e
  End Function
#End Region

#Region "MaskedChanged"
  Public Event MaskedChanged(sender As Object, e As MaskedChangedEventArgs)
  Protected Overridable Sub OnMaskedChanged(e As MaskedChangedEventArgs) 'Child classes overide this
    RaiseMaskedChanged(e)
  End Sub
  Protected Overridable Sub RaiseMaskedChanged(e As MaskedChangedEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.MaskedChanged, e))
    RaiseEvent MaskedChanged(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.MaskedChanged, e))
  End Sub
#End Region

#Region "Connect"

  ''' <summary>
  ''' Occurs when Connect function finds supported parameters of the device or sensor.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Event Connected(sender As Object, e As ConnectedEventArgs)
  ''' <summary>
  ''' Raised by SupportedParameters_ctr only when probing left at least one supported parameter.
  ''' </summary>
  Protected Overridable Sub OnConnected(e As ConnectedEventArgs) 'Child classes overide this
    RaiseConnected(e)
  End Sub
  Protected Overridable Sub RaiseConnected(e As ConnectedEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.Connected, e))
    RaiseEvent Connected(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.Connected, e))
  End Sub

  ''' <summary>
  ''' Occurs when connecting to instance of Py fails.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e">
  ''' <para>contains information about failed command</para>
  ''' </param>
  Public Event ConnectFailed(sender As Object, e As ConnectFailedEventArgs)
  ''' <summary>
  ''' Hook for failed connections; derived classes that override it should still call
  ''' RaiseConnectFailed so EventRaising/EventRaised stay paired.
  ''' </summary>
  Protected Overridable Sub OnConnectFailed(e As ConnectFailedEventArgs) 'Child classes overide this
    RaiseConnectFailed(e)
  End Sub
  Protected Overridable Sub RaiseConnectFailed(e As ConnectFailedEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.ConnectFailed, e))
    RaiseEvent ConnectFailed(Me, e)
    OnEventRaised(New RaiseEventArgs(Enums.EventName.ConnectFailed, e))
  End Sub
  ''' <summary>
  ''' Occurs when supported parameters are released on disconnect.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Public Event Disconnected(sender As Object, e As DisconnectedEventArgs)
  ''' <summary>
  ''' Raised by SupportedParameters_dispose only when a supported-parameter array existed, so
  ''' disconnecting an unconnected instance raises nothing.
  ''' </summary>
  Protected Overridable Sub OnDisconnected(e As DisconnectedEventArgs) 'Child classes overide this
    RaiseDisconnected(e)
  End Sub
  Protected Overridable Sub RaiseDisconnected(e As DisconnectedEventArgs)
    OnEventRaising(New RaiseEventArgs(Enums.EventName.Disconnected, e))
    RaiseEvent Disconnected(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.Disconnected, e))
  End Sub

#Region "Connecting"
  Public Event ConnectingProgressed(sender As Object, e As ConnectingProgressedEventArgs)
  ''' <summary>
  ''' Returns the args so SupportedParameters_ctr can read Cancel and stop probing.
  ''' </summary>
  Protected Overridable Function OnConnectingProgressed(e As ConnectingProgressedEventArgs) As ConnectingProgressedEventArgs 'Child classes overide this
    RaiseConnectingProgressed(e)
    Return e
  End Function
  Protected Overridable Sub RaiseConnectingProgressed(e As ConnectingProgressedEventArgs)
    ' Like _eloadprog, the args are kept only during the raise; ConnectingMessage shows a
    ' percentage only while a ConnectingProgressed raise is running.
    _econnprog = e

    OnEventRaising(New RaiseEventArgs(Enums.EventName.ConnectingProgressed, e))
    RaiseEvent ConnectingProgressed(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.ConnectingProgressed, e))

    _econnprog = Nothing
  End Sub
#End Region

#Region "Reload Required"
  Public Event ReloadRequired(sender As Object, e As ReloadRequiredEventArgs)
  ''' <summary>
  ''' Called back by the write API. When no discovery is required and the device number matches this
  ''' device, the target is chosen by sensor number: 0 means the device itself, and n &gt; 0 means
  ''' Sensors(n - 1), e.g. senno 2 selects Sensors(1). A sensor number beyond the sensor count, or a
  ''' negative one (leaving sen Nothing), throws NotImplementedException.
  ''' </summary>
  Protected Overridable Sub OnReloadRequired(ByRef e As API.Cfg.Cfg.ReloadRequiredEventArgs)
    If e.discoverrequired = False AndAlso e.devno = Me.Device.DeviceNumber Then
      Dim sen As Py = Nothing

      Select Case e.senno
        Case 0
          sen = Me.Device
        Case Is > 0
          If e.senno > Me.Device.Sensors.Count Then
            Throw New NotImplementedException
          End If
          sen = Me.Device.Sensors(e.senno - 1)
      End Select

      If sen Is Nothing Then
        Throw New NotImplementedException
      End If

      ' The named parameter is looked up on the chosen device or sensor. If its data object does
      ' not need a presentation, it is presented again; otherwise only its value is read again,
      ' with the target's Masked mode.
      Dim pd As ParameterData = sen.FindSupportedParameterByShortName(e.reloadrequiredparamname)
      If Not pd.ToParameterData.PresentParameterRequired Then
        pd.SourceObject.PresentParameter(pd.ShortName)
      Else
        pd.SourceObject.ReadParameterProperty(pd.ShortName, API.Parameter.Parameter.ParameterProperty.ItemValu, sen.Masked)
      End If
    End If

    ' ReloadRequired is raised for every callback, wrapping the API args, even when the device
    ' number did not match or a discovery was required.
    RaiseReloadRequired(New ReloadRequiredEventArgs(Me, e))
  End Sub
  ''' <summary>
  ''' A sensor returns its owning device and a device returns itself. Any other subclass throws
  ''' NotImplementedException, so AnyConnecting and the other properties avoid this property and
  ''' test IsDevice/IsSensor first.
  ''' </summary>
  Public Overridable ReadOnly Property Device As Device
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      If Me.IsSensor Then
        Return Me.ToSensor.Device
      ElseIf Me.IsDevice Then
        Return CType(Me, Device)
      Else
        Throw New NotImplementedException
      End If
    End Get
  End Property
  Protected Overridable Sub RaiseReloadRequired(e As ReloadRequiredEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.ReloadRequired, e))
    RaiseEvent ReloadRequired(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.ReloadRequired, e))
  End Sub
#End Region

#End Region

#Region "LoadSave"
  Public Event PyrSaveLoad(sender As Object, e As PyrSaveLoadEventArgs)
  ''' <summary>
  ''' Callback from the API.Pyr calls made by RunPyrApiForThisPy. At the start of an operation the
  ''' main file becomes LastUsedPyrFile. For each successful progressed load step, a streamed value
  ''' is replayed as ParameterValueChanged, so baud and address updates reach Settings, and the
  ''' step's name/value pair goes to UpdateHeader.
  ''' </summary>
  Protected Friend Overridable Sub OnPyrSaveLoad(ByRef e As API.Pyr.Pyr.PyrSaveLoadEventArgs)
    If e.bbegin Then
      Me.LastUsedPyrFile = e.mainfile
    End If

    If e.bload AndAlso e.bprogressed AndAlso e.hresult = API.Err.Err.ERR.ERR_SUCCESS Then
      If e.eprogressed.bstreamed Then
        OnParameterValueChanged(New ParameterValueChangedEventArgs(Me, e.eprogressed.paramname, e.eprogressed.paramnewvalue, e.eprogressed.paramoldvalue))
      End If
    End If
    If e.bload AndAlso e.bprogressed AndAlso e.hresult = API.Err.Err.ERR.ERR_SUCCESS Then
      UpdateHeader(e.eprogressed.paramname, e.eprogressed.paramnewvalue)
    End If
    ' The API args are wrapped for public handlers. PyrRunning follows the operation's progress
    ' state, and Cancel, Continue and HresultHandled set by handlers are copied back into the
    ' ByRef API args so handlers can steer or stop the running operation.
    Dim epyr As New PyrSaveLoadEventArgs(Me, e)

    Me.setPyrRunning(epyr.ProgressRunning)

    Me.RaisePyrSaveLoad(epyr)
    e.bcancel = epyr.Cancel

    e.bContinue = epyr.epyr.bContinue

    e.hresulthandled = epyr.HresultHandled
    epyr = Nothing

  End Sub
  Protected Friend Overridable Sub RaisePyrSaveLoad(e As PyrSaveLoadEventArgs)
    Me.OnEventRaising(New RaiseEventArgs(Enums.EventName.PyrSaveLoad, e))
    RaiseEvent PyrSaveLoad(Me, e)
    Me.OnEventRaised(New RaiseEventArgs(Enums.EventName.PyrSaveLoad, e))
  End Sub
  ''' <summary>
  ''' The flag is mirrored into the attached collection so collection-level checks see the same
  ''' running state as this instance.
  ''' </summary>
  Friend Sub setPyrRunning(brunning As Boolean)
    Me._pyrrunning = brunning
    If Me.DeviceCollection IsNot Nothing Then
      Me.DeviceCollection._pyrrunning = brunning
    End If
  End Sub
#End Region

#End Region

#Region "Fields"

#Region "States"
  ''' <summary>
  ''' True only while SupportedParameters_ctr probes parameters; reset in its Finally block even if
  ''' probing throws.
  ''' </summary>
  Private _connecting As Boolean
  Private _imagekey As String
#End Region

#Region "SelectParameters"
  ''' <summary>
  ''' Set for the duration of one SelectParameters(array, number) call; read through
  ''' SelectParametersRunning only when no collection is attached.
  ''' </summary>
  Private _selectparameters_running As Boolean = False
  ''' <summary>
  ''' Progress object of the current or last SelectParameters run; its Cancel flag is carried into
  ''' the next item's progress object.
  ''' </summary>
  Private _selectparameters_eprog As SelectParametersProgressed
#End Region

#Region "DeselectParameters"
  Private _deselectparameters_running As Boolean = False
#End Region

#Region "Pyr"
  Private _pyrrunning As Boolean
  ''' <summary>
  ''' Used only when no DeviceCollection is attached; otherwise LastUsedPyrFile reads and writes the
  ''' collection's value.
  ''' </summary>
  Private _lastusedpyrfile As String
#End Region

#Region "LoadFromFile"
  ''' <summary>
  ''' Shared by all instances; LoadFromFileRunning also reports True when the collection-wide flag
  ''' is set.
  ''' </summary>
  Protected Shared _loadfromfilerunning As Boolean
#End Region

#Region "Loading"
  Private _eloadprog As LoadProgressedEventArgs
#End Region

#Region "Connecting"
  Private _econnprog As ConnectingProgressedEventArgs
#End Region

#Region "LoadPending"
  ''' <summary>
  ''' True while QueuePresentSupportedParameters adds its items; DoEvents returns immediately while
  ''' it is set.
  ''' </summary>
  Private _busy_queuepresentsupportedparameters As Boolean
  ''' <summary>
  ''' Set when a PresentParameter item is queued and cleared when DoEvents starts running a batch
  ''' item; LoadingMessage shows "LOADING PENDING ..." while it is True.
  ''' </summary>
  Friend _loadpending As Boolean = False
  Private _loadrunning As Boolean

  ''' <summary>
  ''' Both cancel flags are written by CancelLoad from the current LoadRunning and LoadPending
  ''' values and read by DoEvents through CancelLoadPending.
  ''' </summary>
  Private _cancelload As Boolean
  Private _cancelloadpending As Boolean

  ''' <summary>
  ''' Set to Nothing by Dispose; QueueParameterTask and DoEvents test for Nothing and then do
  ''' nothing.
  ''' </summary>
  Private _doqueuelist As New DoEventQueueCollection
#End Region

#Region "SelectedParameters"
  ''' <summary>
  ''' Reused by every SelectedParameters read, which clears and refills it; a reference taken from
  ''' an earlier read changes with the next read.
  ''' </summary>
  Protected _selectedparameternames As New SelectedParameterCollection
#End Region

#Region "MeasurableParameters"
  ''' <summary>
  ''' Lazily filled cache of the measurable supported parameters, cleared by
  ''' SupportedParameters_dispose so a new connection builds it again.
  ''' </summary>
  Protected _measurableparameters As New List(Of ParameterData)
#End Region

#End Region

#Region "Event Raising"

#Region "EventRaising"
  Public Event EventRaising(sender As Object, e As RaiseEventArgs)


  ''' <summary>
  ''' First step of every bracketed event; derived classes that override it should keep calling
  ''' RaiseEventRaising so RaisingEvent stays current.
  ''' </summary>
  Protected Overridable Sub OnEventRaising(e As RaiseEventArgs)
    Me.RaiseEventRaising(e)
  End Sub
  Protected Friend Overridable Sub RaiseEventRaising(e As RaiseEventArgs)
    ' RaisingEvent is updated before EventRaising handlers run, so they can already read it.
    SetRaisingEvent(e)
    RaiseEvent EventRaising(Me, e)
  End Sub

  ''' <summary>
  ''' Args of the most recent event that began raising; it is not cleared when that event finishes.
  ''' </summary>
  Protected _raisingevent As RaiseEventArgs
  Public Overridable ReadOnly Property RaisingEvent As RaiseEventArgs
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _raisingevent
    End Get
  End Property
  Protected Overridable Sub SetRaisingEvent(e As RaiseEventArgs)
    _raisingevent = e
  End Sub
#End Region

#Region "EventRaised"
  Public Event EventRaised(sender As Object, e As RaiseEventArgs)


  Protected Overridable Sub OnEventRaised(e As RaiseEventArgs)
    Me.RaiseEventRaised(e)
  End Sub
  Protected Friend Overridable Sub RaiseEventRaised(e As RaiseEventArgs)
    ' LastRaisedEvent is updated before EventRaised handlers run.
    SetLastRaisedEvent(e)
    RaiseEvent EventRaised(Me, e)
  End Sub

  Protected _lastraisedevent As RaiseEventArgs
  Public Overridable ReadOnly Property LastRaisedEvent As RaiseEventArgs
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _lastraisedevent
    End Get
  End Property
  Protected Overridable Sub SetLastRaisedEvent(e As RaiseEventArgs)
    _lastraisedevent = e
  End Sub
#End Region
#End Region

#Region "HandleException"
  ''' <summary>
  ''' Instance errors go to the derived class's OnException; the shared HandleException overload
  ''' below goes to UnhandledException instead.
  ''' </summary>
  Public Sub HandleException(ex As Exception) Implements Interfaces.IErrorHandler.HandleException
    OnException(New ExceptionEventArgs(ex))
  End Sub
  Protected Friend MustOverride Sub OnException(ex As ExceptionEventArgs)
#End Region

#Region "UnhandledException"
  Public Shared Event UnhandledException(sender As Object, e As ExceptionEventArgs)

  ''' <summary>
  ''' Entry point for errors without a handling instance: UnhandledException on this class is raised
  ''' first, then the collection-wide UnhandledException with the same args.
  ''' </summary>
  Public Shared Sub HandleException(sender As Object, ex As Exception)
    HandleUnhandledException(sender, New ExceptionEventArgs(ex))
  End Sub
  Friend Shared Sub HandleUnhandledException(sender As Object, e As ExceptionEventArgs)
    RaiseUnhandledException(sender, e)
    Global.DALDATOR.Devices.DeviceCollection.RaiseUnhandledException(sender, e)
  End Sub

  ''' <summary>
  ''' Handlers of UnhandledException can set Handled to suppress the message box that TryShowMsgBox
  ''' would otherwise show.
  ''' </summary>
  Friend Shared Sub RaiseUnhandledException(sender As Object, e As ExceptionEventArgs)
    RaiseEvent UnhandledException(sender, e)
    TryShowMsgBox(e)
  End Sub
  ''' <summary>
  ''' An args object is shown at most once: already handled args return at once, and the args are
  ''' marked handled before anything is shown. Only critical exceptions produce a message box;
  ''' others are only marked handled.
  ''' </summary>
  Friend Shared Sub TryShowMsgBox(e As ExceptionEventArgs)
    If e.Handled = True Then
      Exit Sub
    End If

    e.Handled = True

    If e.Critical Then
      ' A registry setting, read with default False, chooses between the full exception text
      ' (type, message and stack trace) and only the message.
      If CBool(API.Reg.Reg.ReadRegistryDotnetMsgBoxExceptionToString(False)) = True Then
        MsgBox(e.Exception.ToString, MsgBoxStyle.Critical)
      Else
        MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
      End If
    End If

  End Sub
#End Region

#Region "ParameterDataTemplate"
  Private _parameterdatatemplate As ParameterData

  ''' <summary>
  ''' When set, the template's runtime type decides which ParameterData subclass
  ''' SupportedParameters_ctr creates for each supported parameter.
  ''' </summary>
  Public Overridable Property ParameterDataTemplate As ParameterData
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _parameterdatatemplate
    End Get
    Set(ByVal value As ParameterData)
      If _parameterdatatemplate <> value Then
        _parameterdatatemplate = value
      End If
    End Set
  End Property
  ''' <summary>
  ''' Without a template the argument is returned unchanged. With one, an object of the template's
  ''' type is created with the argument as its only constructor argument; that type needs a public
  ''' constructor taking one ParameterData, or Activator throws.
  ''' </summary>
  Protected Overridable Function CreateParameterDataInstanceFromTemplate(parameterdata As ParameterData) As ParameterData
    If ParameterDataTemplate Is Nothing Then Return parameterdata
    Return CType(Activator.CreateInstance(ParameterDataTemplate.[GetType](), New Object() {parameterdata}), ParameterData)
  End Function

#End Region

#Region "Fields SupportedParameters"

  ''' <summary>
  ''' Nothing means not connected; an empty array means probing started but found nothing yet.
  ''' IsConnected needs at least one element. SupportedParameterHeaders and SupportedParameters
  ''' return this same array typed two ways.
  ''' </summary>
  Protected _supportedparameters As ParameterData()
  ''' <summary>
  ''' Shown by ToString in place of the name when not empty; reset to "" when probing starts and by
  ''' SupportedParameters_dispose.
  ''' </summary>
  Private _readsupportedparametererrormessage As String

  ''' <summary>
  ''' Error text of the last ReadParameterProperty call of any property; ReadParameter_Comma
  ''' converts values only while it is empty.
  ''' </summary>
  Private _readparameterlasterrormessage As String
  ''' <summary>
  ''' Copy of the last read error for the ItemValu property only; PresentParameter resets it to
  ''' Nothing at its start.
  ''' </summary>
  Private _readparametervaluelasterrormessage As String

  Private _writeparameterlasterrormessage As String

  Private _settings As Settings
  ''' <summary>
  ''' Reported by Found; Dispose sets it to False, and ToString shows "&lt;!DiscoverFound&gt;" while
  ''' it is False.
  ''' </summary>
  Protected Friend _found As Boolean
  Private _bmasked As Boolean
  ''' <summary>
  ''' When True, the Masked getter returns False whatever _bmasked holds.
  ''' </summary>
  Private _readparameterunmasked As Boolean
  ''' <summary>
  ''' When True, changing Masked raises no MaskedChanged event.
  ''' </summary>
  Friend _maskedchangedeventignored As Boolean
  Private _7Bits As Boolean
  Private _refreshSensorCount As Boolean
#End Region

#Region "MustOverride"

  ''' <summary>
  ''' Every child of Py class may have own clean up operations, so those should be performed in child class
  ''' </summary>
  Public MustOverride Function DisposeAsync() As Boolean Implements Interfaces.IDisposable.DisposeAsync
  ''' <summary>
  ''' Called by Dispose(True) after the queue is dropped and before Disconnect.
  ''' </summary>
  Protected MustOverride Sub OnDisposingStarted()
  ''' <summary>
  ''' Called by Dispose(True) after Disposed is raised and before the instance leaves PyList.
  ''' </summary>
  Protected MustOverride Sub OnDisposePost()

  Public MustOverride ReadOnly Property SaveToFileRunning As Boolean
  ''' <summary>
  ''' When True, RaiseDiscoverFound returns its args without raising anything.
  ''' </summary>
  Public MustOverride ReadOnly Property LoadFromStreamRunning As Boolean
  Public MustOverride ReadOnly Property SaveToStreamRunning As Boolean

  Public MustOverride Property DeviceCollection As DeviceCollection
  Public MustOverride ReadOnly Property SensorNumber As UInteger
  Public MustOverride ReadOnly Property DeviceNumber As UInteger

#End Region

#Region "LoadingFromStream"
  ''' <summary>
  ''' Empty default; derived classes override it to restore their own state from serialization data.
  ''' </summary>
  Protected Friend Overridable Sub LoadFromStream(index As Integer, info As SerializationInfo, context As StreamingContext)
  End Sub
  ''' <summary>
  ''' Empty default; derived classes override it to write their own state into serialization data.
  ''' </summary>
  Protected Friend Overridable Sub SaveToStream(index As Integer, info As SerializationInfo, context As StreamingContext)
  End Sub
#End Region

#Region "Methods Dispose"
  Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
    Dispose(True)
    ' Finalization is suppressed because Dispose(True) already ran the whole teardown.
    GC.SuppressFinalize(Me)
  End Sub
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' A second Dispose call returns at once, so events and hooks run once only.
    If IsDisposed = True Then Exit Sub

    ' A debug log line is written before anything is torn down, using ToString while the instance
    ' is not yet marked disposing.
    DALDATOR.MyLogger.DllApiDebugger.WriteLine(DALDATOR.MyLogger.DllApiDebugger.Filter.Info, "... Disposing {0}", Me.ToString)
    ' IsDisposing becomes True for Dispose(True), so QueueParameterTask, DoEvents and
    ' ReadParameterProperty refuse work during teardown.
    _disposing = disposing
    If _disposed = False Then
      If disposing = True Then

        ' Order of teardown: announce while still connected, stop loading, drop the queue so
        ' DoEvents has nothing to run, run the subclass hook, release supported parameters
        ' (raising Disconnected if connected), clear identity, announce disposal, run the post
        ' hook, and finally leave PyList.
        OnDisposing(New DisposingEventArgs(Me))
        CancelLoadingAndWait()
        If Not DoQueueList Is Nothing Then
          DoQueueList.Clear()
          _doqueuelist = Nothing
        End If

        OnDisposingStarted()

        Disconnect()
        Me._header = Nothing
        _found = False
        OnDisposingCompleted(New DisposedEventArgs(Me))

        OnDisposePost()
        PyList.Remove(Me)
        disp()
      End If
    End If
    ' With disposing False nothing is torn down, but the instance is still marked disposed from
    ' here on.
    _disposing = False
    _disposed = True

  End Sub
  ''' <summary>
  ''' Empty overridable step called last in Dispose(True), after the instance has left PyList.
  ''' </summary>
  Public Overridable Sub disp()

  End Sub
  ''' <summary>
  ''' When set through HeaderName, this name is returned before the header's name.
  ''' </summary>
  Private _name As String

  Public Overridable ReadOnly Property IsDisposing As Boolean Implements Interfaces.IDisposable.IsDisposing
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _disposing
    End Get
  End Property

  Public Overridable ReadOnly Property IsDisposed As Boolean Implements Interfaces.IDisposable.IsDisposed
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _disposed
    End Get
  End Property
#End Region

#Region "Connection"
  ''' <summary>
  ''' Throws while a connection attempt is running or when already connected. After probing, an
  ''' instance with no supported parameter throws BadCommunicationException unless
  ''' throwExceptionOnFailedConnection is False.
  ''' </summary>
  Public Overridable Sub Connect(Optional throwExceptionOnFailedConnection As Boolean = True)
    If Connecting Then
      Throw New Exception(String.Format("Connecting running"))
    End If
    If IsConnected Then
      Throw New Exception(String.Format("{0} is connected", HeaderName))
    End If

    ' Probes only when the array is Nothing. After a failed attempt the array stays empty rather
    ' than Nothing, so a further Connect probes nothing until Disconnect has released it.
    SupportedParameters_ctr()

    If IsConnected = False Then
      If throwExceptionOnFailedConnection Then
        Throw New Exceptions.Exceptions.BadCommunicationException
      End If
    End If

  End Sub

  Public Overridable Sub Disconnect()
    ' Loading is cancelled first so queued items stop before the parameter array they refer to is
    ' cleared.
    CancelLoad()
    SupportedParameters_dispose()
  End Sub


  Public Overridable ReadOnly Property Connecting As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _connecting
    End Get
  End Property


  Public Overridable ReadOnly Property IsConnected As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Connected means at least one supported parameter was found; an empty array after a failed
      ' probe counts as not connected.
      Return _supportedparameters IsNot Nothing AndAlso _supportedparameters.Length > 0
    End Get
  End Property
  Public Overridable ReadOnly Property AnyConnecting As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' The device and its collection are read once: the DoEvents thread asks while a discovery
      ' or a disposal on another thread removes the device and clears its sensors' Device.
      Dim dev As Device = If(Me.IsDevice, ToDevice, If(Me.IsSensor, ToSensor.Device, Nothing))
      Dim coll As DeviceCollection = If(dev Is Nothing, Nothing, dev.DeviceCollection)
      ' With a collection, the collection's answer is used; with a device but no collection, the
      ' device's own Connecting; with neither, this instance's own Connecting.
      Return If(dev Is Nothing, Me.Connecting, If(coll Is Nothing, dev.Connecting, coll.AnyConnecting))
    End Get
  End Property
  Public Overridable ReadOnly Property AllConnected As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get

      ' Same fallback chain as AnyConnected: collection answer first, then the owning device's own
      ' state, then this instance's state for a sensor without a device.
      Return If(Me.IsDevice,
         If(ToDevice.DeviceCollection Is Nothing,
            Me.IsConnected, ToDevice.DeviceCollection.AllConnected),
         If(Me.IsSensor AndAlso ToSensor.Device IsNot Nothing,
            If(ToSensor.Device.DeviceCollection Is Nothing,
               ToSensor.Device.IsConnected,
               ToSensor.Device.DeviceCollection.AllConnected),
            Me.IsConnected))
    End Get
  End Property

  Public Overridable ReadOnly Property AnyConnected As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get

      Return If(Me.IsDevice,
        If(ToDevice.DeviceCollection Is Nothing,
           Me.IsConnected, ToDevice.DeviceCollection.AnyConnected),
        If(Me.IsSensor AndAlso ToSensor.Device IsNot Nothing,
           If(ToSensor.Device.DeviceCollection Is Nothing,
              ToSensor.Device.IsConnected,
              ToSensor.Device.DeviceCollection.AnyConnected),
           Me.IsConnected))

    End Get
  End Property
#End Region

#Region "Discover"
  ''' <summary>
  ''' Discovery runs only at collection level; a device or sensor without a collection always
  ''' reports False here, as do DiscoverPending and CancelDiscoverPending below.
  ''' </summary>
  Public Overridable ReadOnly Property DiscoverRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get

      If Me.IsDevice Then

        Return If(ToDevice.DeviceCollection IsNot Nothing AndAlso ToDevice.DeviceCollection.DiscoverRunning, True, False)

      ElseIf Me.IsSensor AndAlso ToSensor.Device IsNot Nothing Then

        Return If(ToSensor.Device.DeviceCollection IsNot Nothing AndAlso ToSensor.Device.DeviceCollection.DiscoverRunning, True, False)

      Else
        Return False
      End If

    End Get

  End Property

  Public Overridable ReadOnly Property DiscoverPending As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      If Me.IsDevice Then

        Return If(ToDevice.DeviceCollection IsNot Nothing AndAlso ToDevice.DeviceCollection.DiscoverPending, True, False)
      ElseIf Me.IsSensor AndAlso ToSensor.Device IsNot Nothing Then

        Return If(ToSensor.Device.DeviceCollection IsNot Nothing AndAlso ToSensor.Device.DeviceCollection.DiscoverPending, True, False)

      Else
        Return False

      End If

    End Get

  End Property

  Public Overridable ReadOnly Property CancelDiscoverPending As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      If Me.IsDevice Then
        Return If(ToDevice.DeviceCollection IsNot Nothing AndAlso ToDevice.DeviceCollection.CancelDiscoverPending, True, False)

      ElseIf Me.IsSensor AndAlso ToSensor.Device IsNot Nothing Then
        Return If(ToSensor.Device.DeviceCollection IsNot Nothing AndAlso ToSensor.Device.DeviceCollection.CancelDiscoverPending, True, False)

      Else
        Return False
      End If
    End Get

  End Property
#End Region

#Region "Images"
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Overridable Sub CheckIfParameterSupported(paramname As String)
    If FindSupportedParameterByShortName(paramname) Is Nothing Then
      Throw New Exceptions.Exceptions.NotSupportedParameterException(paramname, Me)
    End If
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Shared Function GetImageForDeviceOrSensorOrParameterBySettings(settings As Settings, param As String) As Drawing.Bitmap
    Dim i As Drawing.Bitmap = Nothing
    Dim imagekey As String = Nothing

    API.Image.Image.GetImageBySettings(imagekey, i, settings.PortName, settings.DeviceAddress, settings.Baudrate, settings.SensorAddress, param)

    Return i
  End Function
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Shared Function GetImagekeyForDeviceOrSensorOrParameterBySettings(settings As Settings, param As String) As String
    Dim imagekey As String = Nothing
    Dim i As Drawing.Bitmap = Nothing

    API.Image.Image.GetImageBySettings(imagekey, i, settings.PortName, settings.DeviceAddress, settings.Baudrate, settings.SensorAddress, param)

    Return imagekey
  End Function
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Shared Function GetImageForPort(settings As Settings) As Drawing.Bitmap
    Dim i As Drawing.Bitmap = Nothing
    Dim imagekey As String = Nothing

    API.Image.Image.GetImageBySettings(imagekey, i, settings.PortName, "", 0, "", "")

    Return i
  End Function
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Shared Function GetImageKeyForPort(settings As Settings) As String
    Dim imagekey As String = Nothing
    Dim i As Drawing.Bitmap = Nothing

    API.Image.Image.GetImageBySettings(imagekey, i, settings.PortName, "", 0, "", "")

    Return imagekey
  End Function

  Public ReadOnly Property ImageForDeviceOrSensor As Drawing.Bitmap
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return GetImageForDeviceOrSensorOrParameterBySettings(Settings, "")
    End Get
  End Property

  Public ReadOnly Property ImageKeyForDeviceOrSensor As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return GetImagekeyForDeviceOrSensorOrParameterBySettings(Settings, "")
    End Get
  End Property

  Public ReadOnly Property ImageForPort As Drawing.Bitmap
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return GetImageForPort(Settings)
    End Get
  End Property

  Public ReadOnly Property ImageKeyForPort As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return GetImageKeyForPort(Settings)
    End Get
  End Property
#End Region

#Region "SelectParameters"
  ''' <summary>
  ''' Counts the selected parameters, so new selections are numbered from count + 1; when the
  ''' numbers run 1..n without gaps this equals the highest number.
  ''' </summary>
  Public Overridable ReadOnly Property LastSelectedNumber As Integer
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return SelectedParameters.Count()
    End Get
  End Property
  ''' <summary>
  ''' Select all unselected supported parameters, numbering them after LastSelectedNumber.
  ''' </summary>
  Public Overridable Sub SelectParameters()
    SelectParameters(LastSelectedNumber)
  End Sub
  ''' <summary>
  ''' For a device, the device's own parameters are numbered first, then each sensor's parameters
  ''' with that sensor's own LastSelectedNumber as start.
  ''' </summary>
  Public Overridable Sub SelectParameters(lastselectednumber As Integer)
    SelectParameters(SupportedParameterHeaders, lastselectednumber)
    If Me.IsDevice Then
      For Each s In ToDevice.Sensors
        SelectParameters(s.SupportedParameterHeaders, s.LastSelectedNumber)

      Next
    End If

  End Sub
  ''' <summary>
  ''' Select parameters assigned in array to first unselected LastSelectedNumber + 1, LastSelectedNumber + 2 etc
  ''' </summary>
  ''' <param name="padt_array"></param>
  ''' <remarks></remarks>
  Public Overridable Sub SelectParameters(padt_array() As ParameterHeader)
    SelectParameters(padt_array, LastSelectedNumber)
  End Sub
  ''' <summary>
  ''' Select unselected parameters in padt_array, setting for first unselected lastselectednumber + 1, then next unselected lastselectednumber + 2 and so on. Selected parameters are preserved as are.
  ''' </summary>
  ''' <param name="padt_array"></param>
  ''' <param name="lastselectednumber"></param>
  Public Overridable Sub SelectParameters(padt_array() As ParameterHeader, lastselectednumber As Integer)
    ' Already selected headers keep their number; unselected ones are numbered in array order.
    ' E.g. SelectedNumber values [0, 3, 0] with lastselectednumber 3 become [4, 3, 5].
    Try
      _selectparameters_running = True

      Dim iteration As Integer = 0
      For Each padt In padt_array
        If padt.SelectedNumber = 0 Then 'Add only unselected, keep selected added
          lastselectednumber = lastselectednumber + 1
          iteration += 1
          ' From the second numbered item on, the new progress object starts with the Cancel flag
          ' of the previous one, so a Cancel set through SelectParametersProgress stops the loop.
          ' The current item is still numbered before Cancel is checked.
          _selectparameters_eprog = New SelectParametersProgressed(iteration, padt_array.Length, iteration > 1 AndAlso _selectparameters_eprog.Cancel)
          padt.SelectedNumber = lastselectednumber

          If _selectparameters_eprog.Cancel Then
            Exit For
          End If
        End If

      Next
    Finally
      ' Reset in Finally, so the running flag is cleared even if numbering throws.
      _selectparameters_running = False

    End Try

  End Sub
  Public Overridable ReadOnly Property SelectParametersRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' When a collection is attached, its flag is reported and this instance's own flag is
      ' ignored.
      Return If(Me.DeviceCollection IsNot Nothing, DeviceCollection.SelectParametersRunning, _selectparameters_running)

    End Get
  End Property
  Public Overridable ReadOnly Property SelectParametersProgress As SelectParametersProgressed
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return If(Me.DeviceCollection IsNot Nothing, DeviceCollection.SelectParametersProgress, _selectparameters_eprog)
    End Get
  End Property
#End Region

#Region "DeselectParameters"
  Public Overridable Sub DeselectParameters()
    ' SelectedParameters builds a fresh list on each read, so the array passed on holds only the
    ' currently selected headers.
    DeselectParameters(SelectedParameters.ToArray())
  End Sub
  Public Overridable Sub DeselectParameters(padt_array() As ParameterHeader)
    Try
      ' With a collection attached, the collection does the whole deselection and the local flag
      ' is not touched.
      If Me.DeviceCollection IsNot Nothing Then
        Me.DeviceCollection.DeselectParameters(padt_array)

        Exit Sub
      End If

      ' A Nothing or empty array does nothing; otherwise every header's SelectedNumber goes back
      ' to 0, which SelectedParameters reads as unselected.
      If padt_array Is Nothing OrElse padt_array.Length = 0 Then Exit Sub

      _deselectparameters_running = True

      For Each padt In padt_array
        padt.SelectedNumber = 0
      Next
    Finally
      _deselectparameters_running = False

    End Try
  End Sub
  Public Overridable ReadOnly Property DeselectParametersRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return If(Me.DeviceCollection IsNot Nothing, DeviceCollection.DeselectParametersRunning, _deselectparameters_running)
    End Get
  End Property
#End Region

#Region "Pyr"

  Friend Shared Sub PyrErrorHandler(errmsg As String)
    ' An empty result and the API's cancel message are not errors; any other message from a Pyr
    ' call is thrown as an Exception with that text.
    If String.IsNullOrEmpty(errmsg) OrElse errmsg = API.Err.Err.ReadErrorMessage(API.Err.Err.ERR.ERR_O_CANCELED) Then Exit Sub

    Throw New Exception(errmsg)
  End Sub
  ''' <summary>
  ''' Fills the dialog and returns its result. The start folder and name come from the given file,
  ''' else from LastUsedPyrFile, else the current directory. On OK, file and LastUsedPyrFile take
  ''' the chosen path. Task is ByRef because the chosen file's extension can change it.
  ''' </summary>
  Private Function PyrShowDialog(dlg As FileDialog, ByRef task As PyrTask, ByRef file As String) As DialogResult
    ' A Static local in an instance method keeps one value per instance; it remembers the filter
    ' only while no collection is attached.
    Static lastfilterindex As Integer
    Dim dir As String
    Dim filename As String

    If String.IsNullOrEmpty(file) Then
      If String.IsNullOrEmpty(LastUsedPyrFile) Then
        dir = CurDir()
        filename = Nothing
      Else
        dir = IO.Path.GetDirectoryName(LastUsedPyrFile)
        filename = IO.Path.GetFileNameWithoutExtension(LastUsedPyrFile)
      End If

    Else
      dir = IO.Path.GetDirectoryName(file)
      filename = IO.Path.GetFileNameWithoutExtension(file)

      If String.IsNullOrEmpty(LastUsedPyrFile) Then
        LastUsedPyrFile = file
      End If

    End If
    dlg.InitialDirectory = dir
    Dim filterlimit As Integer = 1
    Select Case task
      Case Py.PyrTask.SaveSen, Py.PyrTask.LoadSen, Py.PyrTask.DeleteSen, Py.PyrTask.PrintSen
        dlg.Filter = "Pyrometer|*.sen"
        dlg.FileName = String.Format("{0}.sen", filename)
        filterlimit = 1
      ' Tasks on the .pyr file offer two filters, .pyr and .sen; only then is the chosen filter
      ' index remembered.
      Case Py.PyrTask.SavePyr, Py.PyrTask.LoadPyr, Py.PyrTask.DeletePyr, Py.PyrTask.PrintPyr

        dlg.Filter = "Pyrometer+Sensors|*.pyr|Pyrometer|*.sen"
        filterlimit = 2
        dlg.FileName = String.Format("{0}.pyr", filename)

      Case Else
        dlg.Filter = "ALL|*.*"
        filterlimit = 1
        dlg.FileName = filename
    End Select
    Try

      If Me.DeviceCollection Is Nothing Then
        dlg.FilterIndex = lastfilterindex
      Else
        ' The collection's stored index is forced to at least 1, because the dialog's filter
        ' indexes start at 1.
        If Me.DeviceCollection._pyrdialogfilterindex < 1 Then
          Me.DeviceCollection._pyrdialogfilterindex = 1
        End If
        dlg.FilterIndex = Me.DeviceCollection._pyrdialogfilterindex
      End If
    Catch ex As Exception

    End Try

    Dim dr As DialogResult = dlg.ShowDialog
    If dr = DialogResult.OK Then
      file = dlg.FileName
      LastUsedPyrFile = file
      ' The index is stored only for the two-filter dialogs, so a one-filter .sen dialog does not
      ' overwrite the remembered choice.
      If filterlimit > 1 Then
        If Me.DeviceCollection Is Nothing Then
          lastfilterindex = dlg.FilterIndex
        Else
          Me.DeviceCollection._pyrdialogfilterindex = dlg.FilterIndex
        End If

      End If

      Select Case task
        Case Py.PyrTask.SavePyr, Py.PyrTask.LoadPyr
          ' A .pyr save or load whose chosen file does not end in ".pyr" (in any letter case),
          ' e.g. "unit.sen" picked through the second filter, becomes the matching .sen task.
          ' Delete and print tasks are not switched.
          If Not file.ToLower.EndsWith(".pyr") Then
            Select Case task
              Case Py.PyrTask.SavePyr
                task = Py.PyrTask.SaveSen
              Case Py.PyrTask.LoadPyr
                task = Py.PyrTask.LoadSen
            End Select
          End If
        Case Else

      End Select

    End If

    Return dr
  End Function
  ''' <summary>
  ''' All eight file wrappers here only fix the task and pass everything to RunPyrTask; file is
  ''' ByRef so a dialog choice flows back to the caller.
  ''' </summary>
  Public Overridable Function LoadSen(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.LoadSen, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function LoadPyr(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.LoadPyr, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function SaveSen(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.SaveSen, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function SavePyr(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.SavePyr, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function DeleteSen(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.DeleteSen, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function DeletePyr(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.DeletePyr, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function PrintSen(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.PrintSen, file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function PrintPyr(ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return RunPyrTask(PyrTask.PrintPyr, file, bshowdialog, basync, autoresetevent)
  End Function
  ''' <summary>
  ''' Returns Cancel only when a shown dialog is not confirmed; otherwise OK, even when the work
  ''' then runs on a thread-pool thread. In the synchronous case an API error is thrown to the
  ''' caller; in the asynchronous case it goes to HandleException.
  ''' </summary>
  Public Overridable Function RunPyrTask(task As PyrTask, ByRef file As String, bshowdialog As Boolean, basync As Boolean, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult

    Select Case task
      Case PyrTask.LoadPyrs, PyrTask.SavePyrs
        If Me.DeviceCollection Is Nothing Then Throw New Exceptions.Exceptions.DeviceCollectionRequired()
        ' Collection-wide tasks need a collection, which receives the matching per-device task
        ' (LoadPyr or SavePyr). The file and dialog arguments are not used on this path, and OK is
        ' returned without a dialog.
        Me.DeviceCollection.RunPyrTask(True, If(task = PyrTask.LoadPyrs, PyrTask.LoadPyr, PyrTask.SavePyr), basync, autoresetevent)
        Return DialogResult.OK
    End Select
    ' General tasks are mapped to the concrete .sen or .pyr task before the dialog is chosen, e.g.
    ' BackupAs on a sensor becomes SaveSen.
    task = ResolvePyrTask(task)

    If bshowdialog Then
      Dim dlg As FileDialog

      Select Case task
        Case PyrTask.LoadSen, PyrTask.LoadPyr
          dlg = New OpenFileDialog
        Case PyrTask.DeleteSen, PyrTask.DeletePyr
          dlg = New OpenFileDialog
        Case PyrTask.PrintSen, PyrTask.PrintPyr
          dlg = New OpenFileDialog
        Case PyrTask.SaveSen, PyrTask.SavePyr
          dlg = New SaveFileDialog
          ' Saving over an existing file does not ask for confirmation.
          CType(dlg, SaveFileDialog).OverwritePrompt = False
        Case Else
          Throw New NotImplementedException
      End Select

      Try

        Dim dr As DialogResult = PyrShowDialog(dlg, task, file)
        If dr <> DialogResult.OK Then

          Return DialogResult.Cancel
        End If
      Finally
        ' The dialog is disposed on every path, including the early Cancel return.
        dlg.Dispose()
        dlg = Nothing

      End Try

    End If
    If basync Then
      ' Task and file are packed after the dialog, so the thread runs the task as the dialog may
      ' have changed it.
      ThreadPool.QueueUserWorkItem(AddressOf RunPyrTaskThread, New Object() {task, file, autoresetevent})
    Else
      RunPyrApiForThisPy(task, file)
    End If
    Return DialogResult.OK

  End Function


  ''' <summary>
  ''' The general tasks (Auto, Backup, Restore, Delete, Print) as the .sen task of a sensor or the
  ''' .pyr task of a device; any other task is returned as it is.
  ''' </summary>
  Protected Friend Function ResolvePyrTask(task As PyrTask) As PyrTask
    ' The test is IsSensor only: any instance that is not a sensor gets the .pyr variant. E.g.
    ' Restore on a sensor returns LoadSen, and on a device LoadPyr.
    Select Case task
      Case PyrTask.SaveAuto, PyrTask.BackupAuto, PyrTask.Backup, PyrTask.BackupAs
        Return If(IsSensor, PyrTask.SaveSen, PyrTask.SavePyr)
      Case PyrTask.LoadAuto, PyrTask.RestoreAuto, PyrTask.Restore, PyrTask.RestoreAs
        Return If(IsSensor, PyrTask.LoadSen, PyrTask.LoadPyr)
      Case PyrTask.DeleteAuto, PyrTask.DeleteBackupAuto, PyrTask.Delete, PyrTask.DeleteAs
        Return If(IsSensor, PyrTask.DeleteSen, PyrTask.DeletePyr)
      Case PyrTask.PrintAuto, PyrTask.PrintBackupAuto, PyrTask.Print, PyrTask.PrintAs
        Return If(IsSensor, PyrTask.PrintSen, PyrTask.PrintPyr)
      Case Else
        Return task
    End Select
  End Function

  ''' <summary>
  ''' Unpacks the object array in the order RunPyrTask packed it; exceptions, including the Pyr
  ''' error message, go to HandleException because no caller waits on this thread.
  ''' </summary>
  Private Sub RunPyrTaskThread(obj As Object)
    Try
      Dim task As PyrTask = obj(0)
      Dim file As String = obj(1)
      Dim autoresetevent As AutoResetEvent = obj(2)
      RunPyrApiForThisPy(task, file, autoresetevent)
    Catch ex As Exception
      Me.HandleException(ex)
    End Try

  End Sub
  Protected Friend Overridable Sub RunPyrApiForThisPy(task As PyrTask, file As String, Optional autoresetevent As AutoResetEvent = Nothing)

    ' Recorded before the call, so LastUsedPyrFile is already set while the operation runs.
    LastUsedPyrFile = file

    If autoresetevent IsNot Nothing Then
      ' Waits at most 5000 ms for the event; the result of WaitOne is not checked, so after a
      ' timeout the operation runs anyway.
      autoresetevent.WaitOne(5000)
    End If

    Dim errmsg As String = ""

    Select Case task
      Case Py.PyrTask.LoadSen
        ' Each Pyr call gets the current port settings, the refresh and 7-bit flags, and two
        ' callbacks: OnDiscoverFound for discovery and OnPyrSaveLoad for progress and
        ' cancellation.
        errmsg = API.Pyr.Pyr.LoadSen(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.LoadPyr
        errmsg = API.Pyr.Pyr.LoadPyr(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.SaveSen
        errmsg = API.Pyr.Pyr.SaveSen(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.SavePyr
        errmsg = API.Pyr.Pyr.SavePyr(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.DeleteSen
        errmsg = API.Pyr.Pyr.DeleteSen(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.DeletePyr
        errmsg = API.Pyr.Pyr.DeletePyr(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.PrintSen
        errmsg = API.Pyr.Pyr.PrintSen(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Py.PyrTask.PrintPyr
        errmsg = API.Pyr.Pyr.PrintPyr(file, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnPyrSaveLoad)
      Case Else
        Throw New NotImplementedException
    End Select

    ' PyrRunning is cleared before the error check, so it is False even when PyrErrorHandler
    ' throws.
    setPyrRunning(False)
    PyrErrorHandler(errmsg)
    Return
  End Sub
  ''' <summary>
  ''' Chooses the .sen save for a sensor and the .pyr save for a device; for neither, the function
  ''' returns DialogResult's default value 0 (None) instead of throwing as the load, delete and
  ''' print variants do.
  ''' </summary>
  Public Overridable Function SavePyrAuto(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    If Me.IsSensor Then
      Return SaveSen(file, bshowdialog, basync, autoresetevent)
    ElseIf Me.IsDevice Then
      Return SavePyr(file, bshowdialog, basync, autoresetevent)
    End If
  End Function
  ''' <summary>
  ''' Same as SavePyrAuto; defaults are no dialog and asynchronous.
  ''' </summary>
  Public Overridable Function BackupParameters(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return SavePyrAuto(file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function LoadPyrAuto(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult

    If Me.IsSensor Then
      Return LoadSen(file, bshowdialog, basync, autoresetevent)
    ElseIf Me.IsDevice Then
      Return LoadPyr(file, bshowdialog, basync, autoresetevent)
    Else
      Throw New NotImplementedException
    End If
  End Function
  ''' <summary>
  ''' Same as LoadPyrAuto; defaults are no dialog and asynchronous.
  ''' </summary>
  Public Overridable Function RestoreParameters(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    Return LoadPyrAuto(file, bshowdialog, basync, autoresetevent)
  End Function
  Public Overridable Function DeletePyrAuto(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    If Me.IsSensor Then
      Return DeleteSen(file, bshowdialog, basync, autoresetevent)
    ElseIf Me.IsDevice Then
      Return DeletePyr(file, bshowdialog, basync, autoresetevent)
    Else
      Throw New NotImplementedException
    End If
  End Function
  Public Overridable Function PrintPyrAuto(Optional ByRef file As String = "", Optional bshowdialog As Boolean = False, Optional basync As Boolean = True, Optional autoresetevent As AutoResetEvent = Nothing) As DialogResult
    If Me.IsSensor Then
      Return PrintSen(file, bshowdialog, basync, autoresetevent)
    ElseIf Me.IsDevice Then
      Return PrintPyr(file, bshowdialog, basync, autoresetevent)
    Else
      Throw New NotImplementedException
    End If
  End Function
  Public Overridable ReadOnly Property PyrRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _pyrrunning
    End Get
  End Property
  ''' <summary>
  ''' With a collection attached, every instance in it reads and writes the collection's value, so
  ''' one file choice is shared by the whole collection.
  ''' </summary>
  Public Overridable Property LastUsedPyrFile As String
    Get
      Return If(Me.DeviceCollection Is Nothing,
                _lastusedpyrfile,
                Me.DeviceCollection.LastUsedPyrFile)
    End Get
    Set(value As String)
      If Me.DeviceCollection Is Nothing Then
        _lastusedpyrfile = value
        Exit Property
      End If
      Me.DeviceCollection.LastUsedPyrFile = value
    End Set
  End Property
#End Region

#Region "Loading"
  Private Sub Py_PyrSaveLoad(sender As Object, e As PyrSaveLoadEventArgs) Handles Me.PyrSaveLoad

  End Sub

  Public Shared ReadOnly Property LoadFromFileRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Shared: True when the collection-wide flag or this class's shared field is set.
      If Global.DALDATOR.Devices.DeviceCollection.LoadFromFileRunning Then Return True

      Return _loadfromfilerunning
    End Get
  End Property

  Public Overridable ReadOnly Property LoadingMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' A pending queue takes precedence over progress: e.g. "LOADING PENDING ..." before the
      ' batch starts, then "LOADING 50%" only while a LoadProgressed raise is in progress.
      If LoadPending Then
        Return String.Format("LOADING PENDING ...")
      ElseIf LoadRunning = False Then
        Return ""
      ElseIf Not _eloadprog Is Nothing Then
        Return String.Format("LOADING {0}%", _eloadprog.ProgressValue)
      Else
        Return ""
      End If
    End Get
  End Property

  Public Overridable ReadOnly Property ConnectingMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' E.g. "<name> 40%" while a ConnectingProgressed raise for 40 percent is in progress; ""
      ' when not connecting or between raises.
      If Not Connecting Then
        Return ""
      ElseIf Not _econnprog Is Nothing Then
        Return String.Format("{0} {1}%", HeaderName, _econnprog.ProgressValue)

      Else
        Return ""
      End If
    End Get
  End Property

  Public Overridable ReadOnly Property StatusMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get

      ' The first non-empty message wins, so loading text hides connecting text.
      For Each s As String In New String() {LoadingMessage, ConnectingMessage}
        If Not s = "" Then Return s
      Next

      Return ""

    End Get
  End Property
#End Region

#Region "Parameters"

#Region "AddToQueueFunctions"
  Public Overridable Sub QueueRunFunction(functionname As String, ParamArray args() As String)
    ' Run functions carry no parameter name or property; the function name and its arguments
    ' travel in the queue item instead.
    QueueParameterTask(DoEventQueueType.RunFunction, Nothing, API.Parameter.Parameter.ParameterProperty.None, Nothing, functionname, args)
  End Sub
  Public Overridable Sub QueueReadParameterPropertyUnmasked(paramname As String, Optional paramprop As API.Parameter.Parameter.ParameterProperty = API.Parameter.Parameter.ParameterProperty.ItemValu)

    QueueParameterTask(DoEventQueueType.ReadParameterPropertyUnmasked, paramname, paramprop, Nothing, Nothing, New String() {})
  End Sub
  Public Overridable Sub QueuePresentParameter(paramname As String)

    QueueParameterTask(DoEventQueueType.PresentParameter, paramname, Nothing, Nothing, Nothing, New String() {})
  End Sub
  Public Overridable Sub QueueReadParameterProperty(paramname As String, paramproperty As API.Parameter.Parameter.ParameterProperty)

    QueueParameterTask(DoEventQueueType.ReadParameterProperty, paramname, paramproperty, Nothing, Nothing, New String() {})
  End Sub
  Public Overridable Sub QueueWriteParameter(paramname As String, newvalue As String)
    ' A queued write always targets ItemValu; the new value is stored in the item until DoEvents
    ' runs WriteParameterValue.
    QueueParameterTask(DoEventQueueType.WriteParameterValue, paramname, API.Parameter.Parameter.ParameterProperty.ItemValu, newvalue, Nothing, New String() {})
  End Sub

#End Region
  Public Overridable Sub QueuePresentSupportedParameters()

    ' The flag keeps DoEvents from starting while only part of the presentation items are queued.
    ' The loop needs a connection, because SupportedParameters is Nothing otherwise.
    _busy_queuepresentsupportedparameters = True
    For Each spd In Me.SupportedParameters
      QueuePresentParameter(spd.ShortName)
    Next
    _busy_queuepresentsupportedparameters = False
  End Sub
  Public Overridable Sub PresentAllSupportedParameters()
    ' Runs every presentation directly on the calling thread, without the queue and without
    ' LoadProgressed events.
    For Each spd In Me.SupportedParameters
      PresentParameter(spd.ShortName)
    Next
  End Sub
  Public Overridable ReadOnly Property LoadPending As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _loadpending
    End Get
  End Property
  Public Overridable Sub QueueParameterTask(queuetype As DoEventQueueType, paramname As String, paramproperty As API.Parameter.Parameter.ParameterProperty, newvalue As String, runfunctionname As String, ParamArray runfunctionargs() As String)

    ' Items are added under a lock on the instance, so concurrent queue calls add them one at a
    ' time. During or after disposal, or once the queue is gone, the request is dropped without an
    ' error.
    SyncLock Me
      If IsDisposed OrElse IsDisposing Then
        Exit Sub
      End If

      If DoQueueList Is Nothing Then Exit Sub
      If queuetype = DoEventQueueType.PresentParameter Then
        ' Only presentation requests mark a load as pending; reads, writes and functions are
        ' queued without it.
        _loadpending = True

      End If

      Me.DoQueueList.Add(queuetype, paramname, paramproperty, newvalue, runfunctionname, runfunctionargs)
    End SyncLock

    ' TryRunDoEventThread is called outside the lock, after the item is already in the queue.
    TryRunDoEventThread()


  End Sub
  ''' <summary>
  ''' Execute all added parameters operations
  ''' </summary>
  ''' <remarks>
  ''' <para>Method is intended for internal use - to run queued parameter operations and raise LoadProgressed event. Use Queue... methods instead to run this.</para>
  ''' </remarks>
  Protected Friend Overridable Sub DoEvents() Implements DoEventsGenerator.IDoEventsGenerator.DoEvents

    ' Nothing runs while the port is blocked, while any instance in the collection is
    ' connecting, during or after disposal, or while QueuePresentSupportedParameters is still
    ' adding items. A half-queued batch is therefore never started. The queue is read once:
    ' Dispose may set it to Nothing on another thread while this pass runs.
    Dim queue As DoEventQueueCollection = DoQueueList
    If IsPortBlocked OrElse AnyConnecting OrElse queue Is Nothing OrElse IsDisposing OrElse IsDisposed OrElse _busy_queuepresentsupportedparameters Then Exit Sub

    ' Only a snapshot of the items still valid is processed, so items added during this pass wait
    ' for a later pass.
    Dim dql As New List(Of DoEventQueue)
    Dim dql2 As New List(Of DoEventQueue)
    dql.AddRange(queue.ToArray())

    For Each dq In dql
      If dq Is Nothing Then Continue For
      If dq.Valid = True Then
        dql2.Add(dq)
      End If
    Next
    dql = dql2
    dql2 = Nothing

    Dim ts As DateTime = DateTime.Now
    Dim i As Integer = 0
    Dim count As Integer = dql.Count
    ' Tool visibility is decided once per batch and passed with every progress and completion
    ' event of that batch.
    Dim btoolvisible As Boolean = DoEvents_GetToolVisible(dql)

    If count > 0 Then

      For Each dq In dql
        If dq Is Nothing Then Continue For
        If dq.Valid = False Then
          Continue For
        End If

        ' Pending changes to running when the first item of the batch is processed.
        _loadpending = False
        _loadrunning = True
        i += 1
        ' Progress is the rounded share of processed items, e.g. with 3 items the events report
        ' 33, 67 and 100.
        Dim le As New LoadProgressedEventArgs(Me, dq.ParameterName, CInt(i / count * 100), False, btoolvisible)

        ' Four stop conditions are checked before each item: Cancel set by a LoadProgressed
        ' handler, a cancel request, a pending-load cancel, and disposal. Each calls CancelLoad,
        ' which sets _cancelload from LoadRunning (True here), so the invalidation after the loop
        ' runs.
        If OnLoadProgressed(le).Cancel Then
          CancelLoad()
          Exit For
        End If
        If CancelLoadPending Then
          CancelLoad()

          Exit For
        End If
        If _cancelloadpending Then
          ' The pending flag is reset first; CancelLoad then leaves it False because LoadPending
          ' was cleared when the batch started, and sets _cancelload instead.
          _cancelloadpending = False
          CancelLoad()

          Exit For
        End If


        If IsDisposing OrElse IsDisposed Then
          CancelLoad()

          Exit For
        End If

        ' The item is marked done before it runs, so a later pass does not repeat it even if the
        ' step throws.
        dq.Valid = False
        ' Only one action per item runs, in this order of precedence: present, write, unmasked
        ' read, read, run function.
        If dq.PresentParameterRequired Then
          PresentParameter(dq.ParameterName)

        ElseIf dq.WriteParameterValueRequired Then
          WriteParameterValue(dq.ParameterName, dq.NewValue)

        ElseIf dq.ReadParameterUnmaskedRequired Then
          ReadParameterPropertyUnmasked(dq.ParameterName, dq.ParameterProperty)

        ElseIf dq.ReadParameterPropertyRequired Then

          ReadParameterProperty(dq.ParameterName, dq.ParameterProperty)

        ElseIf dq.RunFunctionRequired Then
          Dim ex As Exception = Nothing
          Try
            RunFunction(dq.RunFunctionName, dq.RunFunctionArgs)
          Catch ex2 As Exception
            ex = ex2

          End Try
          ' OnException receives args after every run-function item; their exception is Nothing
          ' when the call succeeded.
          OnException(New ExceptionEventArgs(ex))

        End If

      Next

      ' After a cancel, every item of the snapshot is invalidated, including those not reached, so
      ' a later pass does not resume them.
      If CancelLoadPending Then

        For Each nextrecoveryitem In dql
          If nextrecoveryitem Is Nothing Then Continue For
          nextrecoveryitem.Valid = False
        Next

      End If

      ' LoadCompleted is raised for every non-empty batch, cancelled or not, after the running and
      ' cancel flags are reset.
      _loadrunning = False
      _cancelload = False
      OnLoadCompleted(New LoadCompletedEventArgs(Me, btoolvisible))
      Dim ts2 As TimeSpan = DateTime.Now - ts
      DALDATOR.MyLogger.DllApiDebugger.WriteLine(DALDATOR.MyLogger.DllApiDebugger.Filter.Timing, "{0} ms", ts2.TotalMilliseconds.ToString("00"))

    End If

  End Sub

  ''' <summary>
  ''' True when at least one valid item is not a measurable supported parameter. Unknown names,
  ''' run-function items and items while not connected all count. E.g. a batch of only measurable
  ''' value reads returns False.
  ''' </summary>
  Friend Function DoEvents_GetToolVisible(li As List(Of DoEventQueue)) As Boolean
    Dim mscount As Integer = 0
    Dim oscount As Integer = 0

    For Each dq In li
      If dq Is Nothing Then Continue For
      If dq.Valid = False Then Continue For

      Dim spd As ParameterHeader = FindSupportedParameterByShortName(dq.ParameterName)
      If Not spd Is Nothing AndAlso spd.IsParameterData AndAlso spd.Measurable Then
        oscount += 1

      Else
        mscount += 1
      End If
    Next

    Return mscount > 0
  End Function
  Public Overridable ReadOnly Property LoadRunning As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _loadrunning
    End Get
  End Property
  ''' <summary>
  ''' Returns if any supported parameter requires read command
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable ReadOnly Property LoadRequired As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Needs a connection, because SupportedParameters is Nothing otherwise.
      For Each padt In SupportedParameters
        If padt.ReadParameterRequired Then Return True
        If padt.ReadParameterFailed Then Return True
      Next
      Return False
    End Get
  End Property
  ''' <summary>
  ''' Returns if last read command of any supported parameter failed
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable ReadOnly Property LoadLastFailed As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      For Each padt In SupportedParameters
        If padt.ReadParameterFailed Then Return True
      Next
      Return False
    End Get
  End Property
  Public Overridable ReadOnly Property CancelLoadPending As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' True when a cancel was requested while loading ran or while a load was pending.
      Return _cancelload OrElse _cancelloadpending
    End Get
  End Property
  ''' <summary>
  ''' Cancels all unfinished loading for this and children Py objects.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub CancelLoad()

    ' Each flag copies the current state: when nothing is running or pending, both become False,
    ' so a call while idle leaves no cancel request behind.
    _cancelload = LoadRunning

    _cancelloadpending = LoadPending

    ' A device cancels its sensors too, each of which sets its own flags the same way.
    If IsDevice AndAlso ToDevice.Sensors IsNot Nothing Then
      For Each s In ToDevice.Sensors
        s.CancelLoad()
      Next
    End If

  End Sub
  Public Overridable Sub CancelLoadingAndWait(Optional tout As Integer = 3000)
    CancelLoad()

  End Sub

  ''' <summary>
  ''' Returns Nothing after Dispose(True), which is why callers read it once and test it.
  ''' </summary>
  Protected Friend Overridable ReadOnly Property DoQueueList As DoEventQueueCollection
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _doqueuelist
    End Get
  End Property

  Public Overridable ReadOnly Property DoEventThreadRunning As Boolean Implements DoEventsGenerator.IDoEventsGenerator.DoEventThreadRunning
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return False
    End Get
  End Property

  Public Overridable ReadOnly Property SelectedParameters As SelectedParameterCollection
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' The shared collection is cleared first, so a disposed or unconnected instance returns it
      ' empty.
      _selectedparameternames.Clear()
      If IsDisposing OrElse IsDisposed Then Return _selectedparameternames

      Dim li As New List(Of ParameterHeader)

      If SupportedParameterHeaders IsNot Nothing Then
        li.AddRange(SupportedParameterHeaders)
        For Each padt In li
          If padt.SelectedNumber > 0 Then _selectedparameternames.Add(padt)
        Next
      End If

      ' Sorted by ascending SelectedNumber through the shared comparer, so the result lists
      ' parameters in selection order.
      _selectedparameternames.Sort(_selectedparameternamescomparer)
      Return _selectedparameternames
    End Get
  End Property

  Public Overridable ReadOnly Property MeasurableParameters As ParameterData()
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      If IsDisposing OrElse IsDisposed Then Return New ParameterData() {}

      ' Built only when the cache is empty, so an instance without measurable parameters scans
      ' again on every read; the array returned is a new copy each time.
      If _measurableparameters.Count = 0 Then
        Dim li As New List(Of ParameterHeader)

        If SupportedParameterHeaders IsNot Nothing Then
          li.AddRange(SupportedParameterHeaders)
          For Each padt In li
            If padt.Measurable Then
              _measurableparameters.Add(CType(padt, ParameterData))

            End If
          Next
        End If

      End If

      Return _measurableparameters.ToArray()

    End Get
  End Property
  Public ReadOnly Property IsPortBlocked As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' No settings means no port to check, which counts as not blocked.
      If Me.Settings Is Nothing Then Return False
      Return API.Parameter.Parameter.IsPortBlocked(Me.Settings.PortName)
    End Get
  End Property

  Public Overridable Function RunFunction(runfunctionname As String, ParamArray runfunctionargs() As String) As Object
    ' Names are matched case-insensitively. "loadpyr" and "savepyr" need exactly one argument, the
    ' file, and run LoadSen and SaveSen synchronously without a dialog; any other name does
    ' nothing, and the result is Nothing.
    Select Case UCase(runfunctionname)
      Case UCase("loadpyr")
        If runfunctionargs.Length <> 1 Then
          Throw New ArgumentException()
        End If
        LoadSen(runfunctionargs(0), False, False)
      Case UCase("savepyr")
        If runfunctionargs.Length <> 1 Then
          Throw New ArgumentException()
        End If
        SaveSen(runfunctionargs(0), False, False)

    End Select
    Return Nothing
  End Function
#End Region

#Region "ReadParameter"
  Public Overridable Function ReadParameterPropertyUnmasked(paramname As String, Optional paramprop As API.Parameter.Parameter.ParameterProperty = API.Parameter.Parameter.ParameterProperty.ItemValu) As String

    ' Unmasked means Masked is passed as False for this single read; the instance's Masked setting
    ' stays as it is.
    Return ReadParameterProperty(paramname, paramprop, False)
  End Function
  Public Overridable Function ReadParameterProperty(paramname As String, paramproperty As API.Parameter.Parameter.ParameterProperty) As String
    Return ReadParameterProperty(paramname, paramproperty, Masked)
  End Function
  Public Overridable Function ReadParameterProperty(paramname As String, paramproperty As API.Parameter.Parameter.ParameterProperty, masked As Boolean) As String

    Dim readparam As String
    ' A disposed or disposing instance does not touch the port: the result is "", and the error
    ' message names the state.
    If IsDisposed OrElse IsDisposing Then
      If IsDisposed = True Then
        _readparameterlasterrormessage = String.Format("{0} disposed ...", Me.GetType().Name)
      ElseIf IsDisposing = True Then
        _readparameterlasterrormessage = String.Format("{0} being disposed ...", Me.GetType().Name)
      End If
      readparam = ""
    Else
      readparam = API.Parameter.Parameter.ReadParamPropertyBySettings(CInt(paramproperty), masked, paramname, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound)
      ' The port's last error is read right after the call, so it belongs to this read.
      _readparameterlasterrormessage = API.Err.Err.ReadLastErrorMessage(Me.Settings.PortName)

    End If


    ' Only value reads update the value error, so property reads during a presentation do not
    ' overwrite it.
    If paramproperty = API.Parameter.Parameter.ParameterProperty.ItemValu Then
      _readparametervaluelasterrormessage = _readparameterlasterrormessage
    End If

    readparam = ReadParameter_Comma(readparam, paramname, paramproperty, masked)

    ' ReadParameterCompleted is raised on every path, also with the empty result of a disposed
    ' instance, and after the decimal conversion.
    OnReadParameterCompleted(New ReadParameterCompletedEventArgs(Me, paramname, paramproperty, readparam, masked))


    Return readparam

  End Function
  Friend Function ReadParameter_Comma(readparam As String, paramname As String, paramproperty As API.Parameter.Parameter.ParameterProperty, masked As Boolean) As String
    ' Conversion happens only after an error-free read; an empty or Nothing message both compare
    ' equal to "".
    If ReadParameterLastErrorMessage = "" Then
      Select Case paramproperty
        ' Only value, minimum and maximum reads of a measurable supported parameter are converted,
        ' through dot2comma with the parameter's Factor. Masked reads convert types "FLT" and
        ' empty; unmasked reads also convert type "1". Every other result is returned unchanged.
        Case API.Parameter.Parameter.ParameterProperty.ItemValu, API.Parameter.Parameter.ParameterProperty.MinVal, API.Parameter.Parameter.ParameterProperty.MaxVal
          Dim padt As ParameterData = FindSupportedParameterByShortName(paramname)
          If Not padt Is Nothing AndAlso padt.Measurable Then
            If masked Then
              Select Case padt.Type
                Case "FLT", Nothing
                  Return API.Conv.Conv.dot2comma(readparam, padt.Factor, False)
                Case Else
              End Select
            Else
              Select Case padt.Type
                Case "1", "FLT", Nothing
                  Return API.Conv.Conv.dot2comma(readparam, padt.Factor, False)
                Case Else
              End Select


            End If
          End If
        Case Else

      End Select

    End If

    Return readparam

  End Function

  Public Overridable Sub PerformParameterReadCompleted(padt As ParameterData, masked As Boolean)
    ' Raises the read event from the value already held in the parameter data, without a port
    ' read.
    Me.OnReadParameterCompleted(New ReadParameterCompletedEventArgs(Me, padt.ShortName, API.Parameter.Parameter.ParameterProperty.ItemValu, padt.Value, masked))


  End Sub
#End Region


#Region "WriteParameter"
  Public Overridable Function WriteParameterValue(paramname As String, newvalue As String) As String

    newvalue = newvalue
    ' Commas become dots before sending, e.g. "0,95" is written as "0.95". newvalue must not be
    ' Nothing, or Contains throws.
    If newvalue.Contains(",") Then newvalue = newvalue.Replace(",", ".")

    Dim readvalue As String

    Try
      ' The write API returns the value read back after writing and calls OnReloadRequired when
      ' other parameters need reloading.
      readvalue = API.Parameter.Parameter.WriteParamValBySettings(paramname, newvalue, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, RefreshSensorCount, Is7Bits, AddressOf Me.OnDiscoverFound, AddressOf Me.OnReloadRequired, Masked)
      _writeparameterlasterrormessage = API.Err.Err.ReadLastErrorMessage(Me.Settings.PortName)
    Catch ex As Exception
      ' If the write throws, its message becomes the write error and the value is read again, so
      ' the event below still carries the device's current value.
      _writeparameterlasterrormessage = ex.Message
      readvalue = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemValu, Masked)

    End Try

    ' Raised on both paths, with the value as sent and the value returned by the device.
    OnParameterValueChanged(New ParameterValueChangedEventArgs(Me, paramname, newvalue, readvalue))


    Return readvalue

  End Function
#End Region

#Region "PresentParameter"
  Public Overridable Sub PresentParameter(paramname As String)
    ' Reset so ReadParameterValueLastErrorMessage reflects only the value reads of this
    ' presentation.
    _readparametervaluelasterrormessage = Nothing

    Dim pindex As Integer = FindSupportedParameterIndexByShortName(paramname)
    ' An unsupported name, or any name while not connected, gives index -1; PresentingData is
    ' raised with that index and no data.
    If pindex = -1 Then
      OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))
    ElseIf paramname = "" Then
      OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))

    Else
      ' The driver number is read first; a "DRV?" reply ends the presentation after only one port
      ' read.
      Dim readdrv As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.DrvNumb, Masked)

      If UCase(readdrv) = "DRV?" Then
        OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))
        Exit Sub
      End If

      Dim hwparam As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.HwParamName, Masked)
      Dim readopt As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemOpto, Masked)

      For Each s As String In New String() {hwparam, readopt}
        ' "ARGS??" and "DRV?" replies mark a failed read; either one ends the presentation with no
        ' data.
        If s = "ARGS??" OrElse s = "DRV?" Then
          OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))
          Exit Sub
        End If
      Next

      ' An empty ItemOpto counts as False. A reply CBool cannot convert throws an
      ' InvalidCastException.
      If readopt = "" Then readopt = "False"

      If CBool(readopt) = False Then

        OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))
        Exit Sub

      End If

      ' Descriptive properties are read in the current Masked mode; value, minimum and maximum are
      ' always read unmasked as well.
      Dim readitem As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemName, Masked)
      Dim readfactor As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.Factor, Masked)
      Dim readmask As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemMask, Masked)
      Dim readmasked As String = Masked.ToString()
      Dim readunits As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.Units, Masked)
      Dim readdigits As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.Digits, Masked)
      Dim readprevalue As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemDp, Masked)
      Dim readedit As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemEdit, Masked)
      Dim readtype As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.Type, Masked)
      Dim readhelp As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemHelp, Masked)
      Dim unmaskedvalue As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemValu, False)
      Dim unmaskedmin As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.MinVal, False)
      Dim unmaskedmax As String = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.MaxVal, False)
      Dim hwvalue As String, hwmin As String, hwmax As String

      ' Masked values need three more reads; in unmasked mode the unmasked results are reused.
      If Masked Then

        hwvalue = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.ItemValu, True)
        hwmin = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.MinVal, True)
        hwmax = ReadParameterProperty(paramname, API.Parameter.Parameter.ParameterProperty.MaxVal, True)

      Else
        hwvalue = unmaskedvalue
        hwmin = unmaskedmin
        hwmax = unmaskedmax

      End If

      For Each s As String In New String() {readitem, readfactor, readmask, readmasked, readunits, readdigits, hwvalue, hwmin, hwmax, unmaskedvalue, unmaskedmin, unmaskedmax, readprevalue, readedit, readtype, "fnc"}
        If s = "ARGS??" OrElse s = "DRV?" Then
          OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))
          Exit Sub
        End If
      Next
      ' Reached only when no reply was a failure marker; the read error is cleared so it does not
      ' linger from the reads above.
      _readparameterlasterrormessage = ""


      ' A cancel requested during the reads ends the presentation before the value list, which can
      ' need many more reads, is built.
      If CancelLoadPending Then
        OnPresentingData(New PresentingDataEventArgs(Me, paramname, pindex))

        Exit Sub
      End If

      ' ItemDp comes with a dot. It is changed to the current culture's number decimal
      ' separator so Single.TryParse, which uses the current culture, can read it: under a comma
      ' culture "0.1" becomes "0,1". If parsing fails TryParse sets p to 0.
      readprevalue = readprevalue.Replace(".", Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)
      Dim p As Single = -1
      Single.TryParse(readprevalue, p)


      ' All values and limits go through dot2comma with the step p parsed from ItemDp.
      hwmax = API.Conv.Conv.dot2comma(hwmax, p, False)
      unmaskedmax = API.Conv.Conv.dot2comma(unmaskedmax, p, False)
      hwmin = API.Conv.Conv.dot2comma(hwmin, p, False)
      unmaskedmin = API.Conv.Conv.dot2comma(unmaskedmin, p, False)
      hwvalue = API.Conv.Conv.dot2comma(hwvalue, p, False)
      unmaskedvalue = API.Conv.Conv.dot2comma(unmaskedvalue, p, False)
      readprevalue = API.Conv.Conv.dot2comma(readprevalue, p, False)


      Dim opt_value As String = hwvalue
      Dim valarray As New List(Of String)

      Dim min, max As Single
      ' The value list is built only when ItemMask is False, unmasked min, max and step all
      ' parse and the step is not zero. Otherwise valarray stays empty.
      If Not CBool(readmask) AndAlso Single.TryParse(unmaskedmax, max) AndAlso Single.TryParse(unmaskedmin, min) AndAlso Single.TryParse(readprevalue, p) AndAlso p <> 0 Then

        ' E.g. min 0, max 1, step 0.25 gives 0, 0.25, 0.5, 0.75 and 1; the loop adds the step to
        ' the loop variable each time.
        For i As Single = min To max Step p
          Dim ii As String
          Select Case paramname
            ' For these names the entries are formatted here without further port reads.
            Case "emi", "trans", "temp", "start", "devadr", "end"
              Select Case readtype
                Case "FLT"
                  Dim digitsf As String = "0"

                  ' Builds the format from the digit count, e.g. digits "2": the first pass gives
                  ' "0.0", the second "0.00", so 0.5 becomes "0.50" plus units; digits "0" leaves
                  ' "0".
                  For dp As Integer = 1 To CInt(readdigits)
                    If dp = 1 Then
                      digitsf += "."
                    End If
                    digitsf += "0"
                  Next

                  ii = i.ToString(digitsf) + readunits
                Case "INT"
                  If paramname = "devadr" Then
                    ' Device addresses are listed as two digits, e.g. 5 becomes "05", without
                    ' units.
                    ii = CInt(i).ToString("00")
                  Else
                    ii = CStr(CInt(i)) + readunits
                  End If
                Case Else
                  ii = CStr(i) + readunits
              End Select

            Case Else
              If Masked Then
                ' For other names in masked mode, each entry's text is requested from the device
                ' with the step value written with a dot, so a long range costs one port call per
                ' entry.
                ii = API.Parameter.Parameter.ReadParamMaskBySettings(paramname, Replace(CStr(i), ",", "."), Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.SensorAddress, 1, 0, Nothing)
              Else
                ii = CStr(i)
              End If
          End Select
          ii = API.Conv.Conv.dot2comma(ii, p, False)
          valarray.Add(ii)
          ' Disposal during the list loop ends the presentation at once, without a PresentingData
          ' event.
          If Me.IsDisposed OrElse Me.IsDisposing Then
            Exit Sub
          End If

        Next


      End If

      Dim valarray2() As String = valarray.ToArray

      ' The data is stored only while the parameter array and its element at pindex still exist;
      ' Array.Clear in SupportedParameters_dispose sets elements to Nothing, which this check
      ' sees.
      If Not Me.IsDisposed AndAlso Not Me.IsDisposing AndAlso Not _supportedparameters Is Nothing AndAlso Not _supportedparameters(pindex) Is Nothing Then
        ' Empty edit, step and digit replies get defaults "false", "0" and "0" before they are
        ' stored.
        If readedit = "" Then readedit = "false"
        If readprevalue = "" Then readprevalue = "0"
        If readdigits = "" Then readdigits = "0"
        _supportedparameters(pindex).SetPresentedData(New PresentingDataEventArgs(Me, paramname, pindex), paramname, readdrv, hwparam, readopt, readitem, readfactor, readmask, readmasked, hwmin, hwmax, hwvalue, readunits, valarray2, opt_value, readdigits, readprevalue, readedit, readtype, unmaskedvalue, unmaskedmin, unmaskedmax, readhelp)
        ' The event is raised with the args that the parameter data object now holds, so handlers
        ' see the stored presentation.
        OnPresentingData(_supportedparameters(pindex).PresentingDataEventArgs)
      End If


    End If
  End Sub
#End Region

#Region "Supported Parameters"

  Public ReadOnly Property ParameterCount As Integer
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Counts the parameters the API knows, not this instance's supported ones.
      Return CInt(API.Parameter.Parameter.ReadParamCount())
    End Get
  End Property

  ''' <summary>
  ''' Default property: an index into the API's global parameter list returns its name, independent
  ''' of this instance's connection.
  ''' </summary>
  Default Public ReadOnly Property ParameterName(ByVal paramindex As Integer) As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return API.Parameter.Parameter.ReadParamNameByIndex(paramindex)
    End Get
  End Property

  Public ReadOnly Property SupportedParameterHeaders() As ParameterHeader()
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _supportedparameters
    End Get
  End Property
  Public ReadOnly Property SupportedParameters() As ParameterData()
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _supportedparameters
    End Get
  End Property
  ''' <summary>
  ''' Probing runs only when the array is Nothing; the empty array set at the start marks that an
  ''' attempt has been made.
  ''' </summary>
  Protected Sub SupportedParameters_ctr()
    If _supportedparameters Is Nothing Then
      Try

        Me._connecting = True
        _readsupportedparametererrormessage = ""

        _supportedparameters = New ParameterData() {}

        Dim li As New List(Of ParameterData)
        Dim i As Integer = 0
        ' Each available header is probed with a masked ItemOpto read. Only "true" in any letter
        ' case adds it, and the array is rebuilt after each addition, so IsConnected turns True as
        ' soon as the first parameter is found.
        For Each padt In DALDATOR.MySettings.DllDeviceSettings.AvailableParameterHeaders

          Dim padtpy0 As ParameterHeader = padt
          Dim readopt As String = ReadParameterProperty(padt.ShortName, API.Parameter.Parameter.ParameterProperty.ItemOpto, True)
          Select Case LCase(readopt)
            Case "true"
              padtpy0 = CreateParameterDataInstanceFromTemplate(New ParameterData(padt, Me))
              li.Add(padtpy0)
              _supportedparameters = li.ToArray()
            Case "false"
            Case "tout"
              ' A "tout" reply is reported as 100 percent for the header reached and ends probing;
              ' the parameters found before it stay supported.
              OnConnectingProgressed(New ConnectingProgressedEventArgs(Me, padtpy0, 100, False))
              Exit For
            Case Else
          End Select
          i += 1

          ' Progress is the share of headers probed so far, e.g. the 10th of 40 headers reports
          ' 25; Cancel from a handler stops probing with what was found.
          If OnConnectingProgressed(New ConnectingProgressedEventArgs(Me, padtpy0, CInt(i / DALDATOR.MySettings.DllDeviceSettings.AvailableParameterHeaders.Length * 100), False)).Cancel Then

            Exit For

          End If

        Next

        Me._connecting = False


        If Me.IsConnected Then
          OnConnected(New ConnectedEventArgs(Me))

        End If

      Finally
        ' Reset in Finally as well, so an exception during probing never leaves Connecting True.
        Me._connecting = False
      End Try

    End If

  End Sub

  Public Sub ResetSupportedParametersValue()
    ' Needs a connection; every header is cast to ParameterData, as the probe created them.
    For Each padt In Me.SupportedParameterHeaders
      DirectCast(padt, ParameterData).ResetReadParameterValue()
    Next
  End Sub

  Protected Sub SupportedParameters_dispose()

    ' Error messages are cleared even when not connected.
    _readsupportedparametererrormessage = ""
    _readparameterlasterrormessage = Nothing

    _writeparameterlasterrormessage = Nothing
    If Not _supportedparameters Is Nothing Then
      ' Elements are set to Nothing before the array is dropped, so code still holding the old
      ' array sees Nothing elements.
      Array.Clear(_supportedparameters, 0, _supportedparameters.Length)
      _supportedparameters = Nothing
      ' The measurable cache is cleared with the array it was built from.
      _measurableparameters.Clear()
      OnDisconnected(New DisconnectedEventArgs(Me))

    End If

  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Overridable Function FindSupportedParameterByShortName(param_name As String) As ParameterHeader
    Dim rval As ParameterHeader = Nothing

    If Not String.IsNullOrEmpty(param_name) Then
      If Not Me.SupportedParameterHeaders Is Nothing Then
        For Each p In Me.SupportedParameterHeaders
          If p.ShortName = param_name Then
            rval = p
            Exit For
          End If
        Next
      End If
    End If

    Return rval

  End Function

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Overridable Function FindSupportedParameterIndexByShortName(param_name As String) As Integer
    Dim rval As Integer = -1

    If Not String.IsNullOrEmpty(param_name) Then

      If Not Me.SupportedParameterHeaders Is Nothing Then
        For i As Integer = 0 To Me.SupportedParameterHeaders.Length - 1
          If Me.SupportedParameterHeaders(i).ShortName = param_name Then
            rval = i
            Exit For
          End If
        Next
      End If
    End If

    Return rval
  End Function

  Public Overridable ReadOnly Property ReadSupportedParameterErrorMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _readsupportedparametererrormessage
    End Get
  End Property

  Public Overridable ReadOnly Property ReadParameterLastErrorMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _readparameterlasterrormessage
    End Get
  End Property
  Public Overridable ReadOnly Property ReadParameterValueLastErrorMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _readparametervaluelasterrormessage
    End Get
  End Property

  Public Overridable ReadOnly Property WriteParameterLastErrorMessage As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _writeparameterlasterrormessage
    End Get
  End Property


#End Region

#Region "ToString"
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Overrides Function ToString() As String
    If IsDisposed Then Return String.Format("{0}", "<Disposed>")
    If IsDisposing Then Return String.Format("{0}", "<Disposing...>")

    If Not String.IsNullOrEmpty(ReadSupportedParameterErrorMessage) Then

      If TypeOf Me Is Device Then
        Return String.Format("{0} ({1}, {2}, {3}, {4})", ReadSupportedParameterErrorMessage, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.ReadTimeOut, Me.Settings.SensorAddress)

      ElseIf TypeOf Me Is Sensor Then

        Return String.Format("{0} ({1}, {2}, {3}, {4}, {5})", ReadSupportedParameterErrorMessage, Me.Settings.PortName, Me.Settings.DeviceAddress, Me.Settings.Baudrate, Me.Settings.ReadTimeOut, Me.Settings.SensorAddress)

      Else
        Return "??"
      End If
    ElseIf Not Found Then
      Return "<!DiscoverFound>"
    Else
      If Connecting Then
        Return String.Format("{0} <Connecting...>", HeaderName)
      ElseIf (Not Connecting) AndAlso (Not IsConnected) Then
        Return String.Format("{0} <NotConnected>", HeaderName)
      Else
        Return String.Format("{0}", HeaderName)
      End If

    End If

  End Function
#End Region

#Region "ctr"
  ''' <summary>
  ''' Builds Settings from the arguments; defaults are device address "00", 19200 baud, 1000 timeout
  ''' and no sensor address.
  ''' </summary>
  Public Sub New(port As String, Optional devadr As String = "00", Optional baud As Integer = 19200, Optional tout As Integer = 1000, Optional senadr As String = "")
    Me.New(New Settings(port, devadr, baud, tout, senadr))
  End Sub
  ''' <summary>
  ''' Settings are applied first, then the header is stored through CopyFromHeader.
  ''' </summary>
  Public Sub New(settings As Settings, header As API.Discover.DiscoverModule.header)
    Me.New(settings)
    Me.CopyFromHeader(header)
  End Sub
  ''' <summary>
  ''' Uses Settings.Template; HeaderName falls back to the type name when the settings equal this
  ''' template.
  ''' </summary>
  Friend Sub New()
    Me.New(Global.DALDATOR.Devices.Settings.Template)
  End Sub
  Public Sub New(settings As Settings)
    Me.Settings = settings
    ' Masked starts False, so this assignment raises MaskedChanged through the overridable
    ' OnMaskedChanged during construction, before ctr adds the instance to PyList.
    Masked = True

    ctr()

  End Sub


  Protected Overridable Sub ctr()
    ' Every constructed instance joins PyList; Dispose(True) removes it again.
    PyList.Add(Me)
    ' A thread name can be set only once in .NET, so only unnamed threads are named: background
    ' threads "thread_unknown", others "thread_ui".
    If Threading.Thread.CurrentThread.Name Is Nothing Then
      If Threading.Thread.CurrentThread.IsBackground Then
        Threading.Thread.CurrentThread.Name = "thread_unknown"

      Else
        Threading.Thread.CurrentThread.Name = "thread_ui"

      End If
    End If
  End Sub
#End Region

#Region "CopyFromHeader"
  Friend Sub CopyFromHeader(header As API.Discover.DiscoverModule.header)
    Me.Header = header.Copy
  End Sub
#End Region

#Region "methods"
  ''' <summary>
  ''' Reads are queued, not done here. After each item is queued, a non-empty
  ''' ReadSupportedParameterErrorMessage throws when throwexceptiononerror is True. Without a
  ''' connection nothing happens.
  ''' </summary>
  Public Overridable Sub ReadAllSupportedParameters(Optional parameterproperty As API.Parameter.Parameter.ParameterProperty = API.Parameter.Parameter.ParameterProperty.ItemValu, Optional throwexceptiononerror As Boolean = True)

    If Not Me.SupportedParameterHeaders Is Nothing Then
      For Each p In Me.SupportedParameterHeaders
        Me.QueueReadParameterProperty(p.ShortName, parameterproperty)

        If Me.ReadSupportedParameterErrorMessage <> "" Then

          If throwexceptiononerror Then
            Throw New Exception(Me.ReadSupportedParameterErrorMessage)
          End If

        End If
      Next
    End If

  End Sub
#End Region

#Region "Settings"
  Public Overridable Property Settings As Settings
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _settings
    End Get
    Set(value As Settings)
      If _settings <> value Then
        _settings = value
      End If
    End Set
  End Property
#End Region

#Region "Discover"
  Public Overridable ReadOnly Property Found As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _found
    End Get
  End Property
#End Region

#Region "ReadMasked"
  Public Overridable Property Masked As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get

      ' Temporary unmasked mode overrides the stored setting for every reader of Masked.
      If _readparameterunmasked = True Then Return False

      Return _bmasked
    End Get
    Set(value As Boolean)
      ' Setting the same value raises nothing; a change raises MaskedChanged unless the event is
      ' set to be ignored.
      If _bmasked = value Then Exit Property
      _bmasked = value
      If _maskedchangedeventignored = False Then
        OnMaskedChanged(New MaskedChangedEventArgs(Me))
      End If
    End Set
  End Property
#End Region

#Region "Is7Bits"
  Public Overridable Property Is7Bits As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _7Bits
    End Get
    Set(value As Boolean)
      _7Bits = value
    End Set
  End Property
#End Region

#Region "RefreshSensorCount"
  Public Overridable Property RefreshSensorCount As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _refreshSensorCount
    End Get
    Set(value As Boolean)
      _refreshSensorCount = value
    End Set
  End Property
#End Region

#Region "Name"
  Public Overridable Property HeaderName As String
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Precedence: an explicitly set name, then the name of a valid header, then the type name
      ' when there are no settings or they equal the template, otherwise "??" followed by the
      ' settings text.
      Return If(Not _name Is Nothing, _name,
                If(Header.Valid,
                   Header.Name,
                   If(Me.Settings Is Nothing OrElse Me.Settings = Global.DALDATOR.Devices.Settings.Template, MyBase.ToString(), String.Format("??{0}", Me.Settings.ToString()))))

    End Get
    Set(value As String)
      _name = value
    End Set
  End Property
#End Region

#Region "Header"
  Private _header As API.Discover.DiscoverModule.header
  Public Overridable Property Header As API.Discover.DiscoverModule.header
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _header
    End Get
    Set(value As API.Discover.DiscoverModule.header)
      _header = value
    End Set
  End Property
#End Region

#Region "TemperaturePresented"
  Public Overridable ReadOnly Property TemperaturePresented As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      If Not Me.SupportedParameterHeaders Is Nothing Then
        For Each padt In Me.SupportedParameterHeaders
          ' True when "temp" is among the supported parameters; always False while not connected.
          If padt.ShortName = "temp" Then Return True
        Next
      End If

      Return False
    End Get
  End Property
#End Region

#Region "Tag"
  Private _tag As Object
  Public Overridable Property Tag As Object
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _tag
    End Get
    Set(value As Object)
      _tag = value
    End Set
  End Property
#End Region

#Region "Site"
  Private _site As Object
  Public Overridable Property Site As Object
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return _site
    End Get
    <System.Diagnostics.DebuggerNonUserCode()> _
    Set(value As Object)
      _site = value
    End Set
  End Property
#End Region

#Region "Type"
  Public Overridable ReadOnly Property IsDevice As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return TypeOf Me Is Device
    End Get
  End Property


  Public Overridable ReadOnly Property IsSensor As Boolean
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      Return TypeOf Me Is Sensor
    End Get
  End Property
  Public Overridable ReadOnly Property ToSensor As Sensor
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Returns Nothing when this instance is not a sensor, so callers test IsSensor or check for
      ' Nothing first.
      Return If(Not IsSensor, Nothing, DirectCast(Me, Sensor))
    End Get
  End Property
  Public Overridable ReadOnly Property ToDevice As Device
    <System.Diagnostics.DebuggerNonUserCode()> _
    Get
      ' Returns Nothing when this instance is not a device.
      Return If(Not IsDevice, Nothing, DirectCast(Me, Device))
    End Get
  End Property
#End Region

#Region "Nested types"
  Protected Friend Class SelectedParameterCollectionComparer
    Implements IComparer(Of ParameterHeader)

    Public Function Compare(x As ParameterHeader, y As ParameterHeader) As Integer Implements IComparer(Of ParameterHeader).Compare
      ' Nothing sorts before any header; otherwise headers sort by ascending SelectedNumber, and
      ' equal numbers compare as 0.
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1
      Return x.SelectedNumber.CompareTo(y.SelectedNumber)

    End Function
  End Class

  ''' <summary>
  ''' RunPyrApiForThisPy handles only values 1 to 8; RunPyrTask first turns the general tasks into
  ''' one of them (see ResolvePyrTask), the others throw NotImplementedException.
  ''' </summary>
  Public Enum PyrTask
    None = 0
    SaveSen = 1
    LoadSen = 2
    DeleteSen = 3
    PrintSen = 4
    SavePyr = 5
    LoadPyr = 6
    DeletePyr = 7
    PrintPyr = 8
    SaveAuto = 9
    LoadAuto = 10
    DeleteAuto = 11
    PrintAuto = 12
    ''' <summary>
    ''' Not forwarded by RunPyrTask; only LoadPyrs and SavePyrs are forwarded to the collection.
    ''' </summary>
    BackupPyrs = 13
    RestorePyrs = 14
    DeletePyrs = 15
    PrintPyrs = 16
    BackupAuto = 17
    RestoreAuto = 18
    DeleteBackupAuto = 19
    PrintBackupAuto = 20
    ''' <summary>
    ''' The .pyr backups of all devices of the collection.
    ''' </summary>
    LoadPyrs = 21
    SavePyrs = 22
    ''' <summary>
    ''' General tasks: the .sen task for a sensor, the .pyr task for a device.
    ''' </summary>
    Backup = 23
    BackupAs = 24
    Restore = 25
    RestoreAs = 26
    Delete = 27
    DeleteAs = 28
    Print = 29
    PrintAs = 30
    ''' <summary>
    ''' Tasks the pyr tools run on the collection or through the Auto functions of a Py.
    ''' </summary>
    BackupCollection = 31
    RestoreCollection = 32
    DeleteCollection = 33
    PrintCollection = 34
    BackupScan = 35
    RestoreScan = 36
    DeleteScan = 37
    PrintScan = 38
    SavePyrFile = 39
    LoadPyrFile = 40
    DeletePyrFile = 41
    PrintPyrFile = 42
    BackupForAllDevices = 43
    RestoreForAllDevices = 44
    DeleteForAllDevices = 45
    PrintForAllDevices = 46
    ''' <summary>
    ''' DeleteBackup and PrintBackup share the values of the Auto names and Undefined equals None,
    ''' so a Select Case on the value cannot tell them apart.
    ''' </summary>
    DeleteBackup = DeleteBackupAuto
    PrintBackup = PrintBackupAuto
    Undefined = None
  End Enum
#End Region

End Class
