' Adds, removes and constructs devices in a device collection built on PyCollection, and declares
' the delegate types its events use. Each constructor path that completes setup counts the
' instance, names it, labels the current thread if it has no name, and registers the instance in
' DeviceCollectionList. Adds run from the port-based overload to the Settings overload, which
' either calls AddBySettings inline or queues it on the thread pool and returns Nothing.
' AddBySettings rejects duplicates, builds the Device, and pauses the do-events thread around the
' add. The Device-level Add and Remove set or clear the device's back-reference under the
' _legalset flag and raise DeviceAdded or DeviceRemoved.
Imports System.Threading

Imports DALDATOR.API

Partial Public Class DeviceCollection
    Inherits PyCollection(Of Device)
    Implements Runtime.Serialization.ISerializable, DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject, Interfaces.IErrorHandler

    ''' <summary>
    ''' Created with this collection as its owner; WithEvents lets methods of this class handle the
    ''' generator's events through Handles clauses.
    ''' </summary>
    Protected Friend WithEvents _doeventsgenerator As New DoEventsGenerator(Me)

    Public Overridable Property Site As Object
        <DebuggerNonUserCode()>
        Get
            Return _site
        End Get
        <DebuggerNonUserCode()>
        Set(ByVal value As Object)
            _site = value
        End Set
    End Property

    ''' <summary>
    ''' Passes both arguments to each device in enumeration order; if one device's call throws, the
    ''' loop ends there and later devices are not read.
    ''' </summary>
    Public Overridable Sub ReadAllSupportedParameters(Optional ByVal parameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty = DALDATOR.API.Parameter.Parameter.ParameterProperty.Value, Optional ByVal throwexceptiononerror As Boolean = True)
        For Each dev As Device In Me
            dev.ReadAllSupportedParameters(parameterproperty, throwexceptiononerror)
        Next
    End Sub

    ''' <summary>
    ''' Completes setup only when MyDevices is set, and then always with connect-on-discover True;
    ''' otherwise the instance is not counted, named or added to DeviceCollectionList.
    ''' </summary>
    Public Sub New()
        If MyDevices IsNot Nothing Then
            ctr_completed(True)
        End If
    End Sub

    ''' <summary>
    ''' Always completes setup and lets the caller choose the ConnectOnDiscoverFound value.
    ''' </summary>
    Public Sub New(ByVal connectondiscoverfound As Boolean)
        ctr_completed(connectondiscoverfound)
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. The counter goes up before the name is built, so the
    ''' first instance gets suffix 1. Because it is Overridable and called from a constructor, an
    ''' override runs before a derived class's own constructor body.
    ''' </summary>
    Protected Overridable Sub ctr_completed(Optional ByVal connectondiscover As Boolean = True)
        ConnectOnDiscoverFound = connectondiscover
        InstanceCounter += 1
        ' Uses the full type name plus the counter, e.g. "DALDATOR.Devices.DeviceCollection3" for
        ' the third instance.
        Name = String.Format("{0}{1}", Me.GetType(), InstanceCounter)
        ' A thread name can be set only once, so a name is given only when the thread has none:
        ' background threads get thread_unknown, all others thread_ui.
        If Thread.CurrentThread.Name Is Nothing Then
            If Thread.CurrentThread.IsBackground Then
                Thread.CurrentThread.Name = "thread_unknown"
            Else
                Thread.CurrentThread.Name = "thread_ui"
            End If
        End If
        ' The instance is registered before the created event is raised, so handlers already find
        ' it in DeviceCollectionList.
        DeviceCollectionList.Add(Me)
        ' The created event is skipped while _ctr_ing is set; the instance is still counted,
        ' named, registered and logged.
        If Not _ctr_ing Then
            RaiseDeviceCollectionCreated(Me)
        End If
        DALDATOR.MyLogger.DllApiDebugger.WriteLine(DALDATOR.MyLogger.DllApiDebugger.Filter.General, "{0} ctr", New String() {ToString()})
    End Sub

    ''' <summary>
    ''' The getter returns the first device's value, because Return inside For Each exits on the
    ''' first item, and returns False for an empty collection. The setter writes the same value to
    ''' every device.
    ''' </summary>
    Public Overridable Property Masked As Boolean
        <DebuggerNonUserCode()>
        Get
            For Each dev As Device In Me
                Return dev.Masked
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            For Each dev As Device In Me
                dev.Masked = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns this same instance, not a copy, so changes made through it affect this collection.
    ''' </summary>
    Public Overridable ReadOnly Property Devices As DeviceCollection
        <DebuggerNonUserCode()>
        Get
            Return Me
        End Get
    End Property

    Public Overridable Property Name As String
        <DebuggerNonUserCode()>
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the connection values in a new Settings and passes it on. The defaults are device
    ''' address "00", baud 19200, tout 1000 and an empty senadr.
    ''' </summary>
    Public Overridable Overloads Function Add(ByVal port As String, Optional ByVal devadr As String = "00", Optional ByVal baud As Integer = 19200, Optional ByVal tout As Integer = 1000, Optional ByVal senadr As String = "", Optional ByVal [async] As Boolean = False, Optional ByVal checkifexist As Boolean = False, Optional ByVal andTryToConnectIt As Boolean = True, Optional ByVal throwExceptionOnFailedConnection As Boolean = False) As Device
        Return Add(New Settings(port, devadr, baud, tout, senadr), [async], checkifexist, andTryToConnectIt, throwExceptionOnFailedConnection)
    End Function

    ''' <summary>
    ''' With async True the add is queued and Nothing is returned at once, so the caller never gets
    ''' the device, and failures go to HandleException instead of being thrown. The array order must
    ''' match the indexes the one-argument AddBySettings reads.
    ''' </summary>
    Public Overridable Overloads Function Add(ByVal devset As Settings, Optional ByVal [async] As Boolean = False, Optional ByVal checkifexist As Boolean = False, Optional ByVal andTryToConnectIt As Boolean = True, Optional ByVal throwExceptionOnFailedConnection As Boolean = False) As Device
        Dim dev As Device
        If [async] Then
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf AddBySettings), New Object() {devset, checkifexist, andTryToConnectIt, throwExceptionOnFailedConnection})
            dev = Nothing
        Else
            dev = AddBySettings(devset, checkifexist, andTryToConnectIt, throwExceptionOnFailedConnection)
        End If
        Return dev
    End Function

    ''' <summary>
    ''' Thread-pool entry point: obj must be the four-element array built by Add, holding the
    ''' settings, checkifexist, andTryToConnectIt and throwExceptionOnFailedConnection at indexes 0
    ''' to 3.
    ''' </summary>
    Protected Overridable Function AddBySettings(ByVal obj As Object) As Device
        ' Tells the worker call that no caller is waiting for an exception, so it must report
        ' errors through HandleException. The flag is per thread, so no other add reads it.
        _baddasync = True
        Return AddBySettings(CType(obj(0), Settings), CBool(obj(1)), CBool(obj(2)), CBool(obj(3)))
    End Function

    ''' <summary>
    ''' Returns an existing matching device, the newly added device, or Nothing when an async add
    ''' failed while connecting.
    ''' </summary>
    Protected Overridable Function AddBySettings(ByVal devset As Settings, Optional ByVal checkifexist As Boolean = False, Optional ByVal andTryToConnectIt As Boolean = True, Optional ByVal throwExceptionOnFailedConnection As Boolean = False) As Device
        ' When checkifexist is set and IndexOf finds the settings, the item at that index is
        ' returned quietly, before the duplicate check below can raise an error.
        If checkifexist Then
            If IndexOf(devset) = -1 Then
                devset = devset
            Else
                Return MyBase.Item(IndexOf(devset))
            End If
        End If
        ' Read and cleared in one place, so only the add made by the thread-pool entry point
        ' counts as async.
        Dim wasasync As Boolean = _baddasync
        _baddasync = False
        ' A match from FindBySettings counts as a duplicate. A synchronous caller gets the
        ' exception; an async add passes it to HandleException and returns the existing device
        ' instead.
        Dim dev As Device = FindBySettings(devset)
        If dev IsNot Nothing Then
            Try
                Throw New System.Exception("Device already exists")
            Catch ex As System.Exception
                If wasasync Then
                    Me.HandleException(ex)
                Else
                    Throw ex
                End If
            End Try
            Return dev
        End If
        dev = New Device(devset)
        ' Records whether the do-events thread was running, so Finally restarts it only in that
        ' case. The thread is stopped, with a wait of up to 5000, before the add runs.
        Dim threadrunning As Boolean = DoEventsGeneratorObject.DoEventThreadRunning
        Try
            StopDoEventThreadAndWait(5000)
            Add(dev, andTryToConnectIt, throwExceptionOnFailedConnection)
        Catch ex As System.Exception
            Remove(dev)
            dev.Dispose()
            dev = Nothing
            If wasasync Then
                Me.HandleException(ex)
            Else
                If TypeOf ex Is DALDATOR.Devices.Exceptions.Exceptions.BadCommunicationException Then
                    Throw ex
                End If
                Throw New System.Exception("See innerException for more information", ex)
            End If
        Finally
            If threadrunning Then
                TryRunDoEventThread()
            End If
        End Try
        Return dev
    End Function

    ''' <summary>
    ''' The back-reference is set before the base add, and it is set even if the base add returns
    ''' False. If a DeviceAdded handler sets Cancel, the device is taken out through MyBase.Remove,
    ''' which skips the unlink and DeviceRemoved event done by this class's Remove; added becomes
    ''' False only if that removal succeeds.
    ''' </summary>
    Public Overrides Function Add(ByVal dev As Device, Optional ByVal andTryToConnectIt As Boolean = True, Optional ByVal throwExceptionOnFailedConnection As Boolean = False) As Boolean
        Dim added As Boolean
        If dev Is Nothing Then
            added = False
        Else
            ' _legalset is True only for this one assignment, which is the window the Device-side
            ' access check reads.
            DALDATOR.Devices.Device._legalset = True
            dev.DeviceCollection = Me
            DALDATOR.Devices.Device._legalset = False
            added = MyBase.Add(dev, andTryToConnectIt, throwExceptionOnFailedConnection)
            If added AndAlso OnDeviceAdded(New DeviceAddedEventArgs(dev, False)).Cancel Then
                added = Not MyBase.Remove(dev)
            End If
        End If
        Return added
    End Function

    ''' <summary>
    ''' The back-reference is cleared and DeviceRemoved raised only when the base removal succeeded,
    ''' so removing a device that is not present changes nothing.
    ''' </summary>
    Public Overrides Function Remove(ByVal dev As Device) As Boolean
        Dim removed As Boolean = MyBase.Remove(dev)
        If removed Then
            DALDATOR.Devices.Device._legalset = True
            dev.DeviceCollection = Nothing
            DALDATOR.Devices.Device._legalset = False
            OnDeviceRemoved(New DeviceRemovedEventArgs(dev))
        End If
        Return removed
    End Function

    ''' <summary>
    ''' Each delegate takes the sender and one specific event-args type. Some args types are shared:
    ''' device, sensor and plain connecting progress all use ConnectingProgressedEventArgs, and
    ''' SelectedChanged reuses SelectedParameterChangedEventArgs.
    ''' </summary>
    Public Delegate Sub ConnectedEventHandler(ByVal sender As Object, ByVal e As ConnectedEventArgs)
    Public Delegate Sub ConnectingProgressedEventHandler(ByVal sender As Object, ByVal e As ConnectingProgressedEventArgs)
    Public Delegate Sub DeviceAddedEventHandler(ByVal sender As Object, ByVal e As DeviceAddedEventArgs)
    Public Delegate Sub DeviceCollectionCreatedEventHandler(ByVal sender As Object, ByVal e As DeviceCollectionCreatedEventArgs)
    Public Delegate Sub DeviceConnectFailedEventHandler(ByVal sender As Object, ByVal e As DeviceConnectFailedEventArgs)
    Public Delegate Sub DeviceConnectedEventHandler(ByVal sender As Object, ByVal e As DeviceConnectedEventArgs)
    Public Delegate Sub DeviceConnectingProgressedEventHandler(ByVal sender As Object, ByVal e As ConnectingProgressedEventArgs)
    Public Delegate Sub DeviceDisconnectedEventHandler(ByVal sender As Object, ByVal e As DeviceDisconnectedEventArgs)
    Public Delegate Sub DeviceDisposedEventHandler(ByVal sender As Object, ByVal e As DisposedEventArgs)
    Public Delegate Sub DeviceDisposingEventHandler(ByVal sender As Object, ByVal e As DisposingEventArgs)
    Public Delegate Sub DeviceFoundEventHandler(ByVal sender As Object, ByVal e As DeviceFoundEventArgs)
    Public Delegate Sub DeviceRemovedEventHandler(ByVal sender As Object, ByVal e As DeviceRemovedEventArgs)
    Public Delegate Sub DiscoverBeginEventHandler(ByVal sender As Object, ByVal e As DiscoverBeginEventArgs)
    Public Delegate Sub DiscoverCompletedEventHandler(ByVal sender As Object, ByVal e As DiscoverCompletedEventArgs)
    Public Delegate Sub DiscoverFoundEventHandler(ByVal sender As Object, ByVal e As DiscoverFoundEventArgs)
    Public Delegate Sub DiscoverProgressedEventHandler(ByVal sender As Object, ByVal e As DiscoverProgressedEventArgs)
    Public Delegate Sub DisposedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub DoEventsRaisedEventHandler(ByVal sender As Object, ByVal e As SourceObjectEventArgs)
    Public Delegate Sub EventModeChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub EventQueuedEventHandler(ByVal sender As Object, ByVal e As RaiseEventArgs)
    Public Delegate Sub EventRaisedEventHandler(ByVal sender As Object, ByVal e As RaiseEventArgs)
    Public Delegate Sub EventRaisingEventHandler(ByVal sender As Object, ByVal e As RaiseEventArgs)
    Public Delegate Sub ExceptionEventHandler(ByVal sender As Object, ByVal e As ExceptionEventArgs)
    Public Delegate Sub FileLoadBeginEventHandler(ByVal sender As Object, ByVal e As FileLoadBeginEventArgs)
    Public Delegate Sub FileLoadCompletedEventHandler(ByVal sender As Object, ByVal e As FileLoadCompletedEventArgs)
    Public Delegate Sub FileLoadProgressedEventHandler(ByVal sender As Object, ByVal e As FileLoadProgressedEventArgs)
    Public Delegate Sub FileSaveBeforeLoadingRequiredEventHandler(ByVal sender As Object, ByVal e As FileSaveBeforeLoadingRequiredEventArgs)
    Public Delegate Sub FileSaveBeginEventHandler(ByVal sender As Object, ByVal e As FileSaveBeginEventArgs)
    Public Delegate Sub FileSaveCompletedEventHandler(ByVal sender As Object, ByVal e As FileSaveCompletedEventArgs)
    Public Delegate Sub FileStreamLoadBeginEventHandler(ByVal sender As Object, ByVal e As FileStreamLoadBeginEventArgs)
    Public Delegate Sub FileStreamLoadingEventHandler(ByVal sender As Object, ByVal e As FileStreamLoadingEventArgs)
    Public Delegate Sub FileStreamSaveBeginEventHandler(ByVal sender As Object, ByVal e As FileStreamSaveBeginEventArgs)
    Public Delegate Sub FileStreamSavingEventHandler(ByVal sender As Object, ByVal e As FileStreamSavingEventArgs)
    Public Delegate Sub LoadCompletedEventHandler(ByVal sender As Object, ByVal e As LoadCompletedEventArgs)
    Public Delegate Sub LoadProgressedEventHandler(ByVal sender As Object, ByVal e As LoadProgressedEventArgs)
    Public Delegate Sub MaskedChangedEventHandler(ByVal sender As Object, ByVal e As MaskedChangedEventArgs)
    Public Delegate Sub ParameterValueChangedEventHandler(ByVal sender As Object, ByVal e As ParameterValueChangedEventArgs)
    Public Delegate Sub PortBlockedEventHandler(ByVal sender As Object, ByVal e As PortDataEventArgs)
    Public Delegate Sub PortClosedEventHandler(ByVal sender As Object, ByVal e As PortClosedEventArgs)
    Public Delegate Sub PortClosingEventHandler(ByVal sender As Object, ByVal e As PortClosingEventArgs)
    Public Delegate Sub PortOpenedEventHandler(ByVal sender As Object, ByVal e As PortOpenedEventArgs)
    Public Delegate Sub PortReleasedEventHandler(ByVal sender As Object, ByVal e As PortDataEventArgs)
    Public Delegate Sub PresentingDataEventHandler(ByVal sender As Object, ByVal e As PresentingDataEventArgs)
    Public Delegate Sub PyrSaveLoadEventHandler(ByVal sender As Object, ByVal e As PyrSaveLoadEventArgs)
    Public Delegate Sub ReadParameterCompletedEventHandler(ByVal sender As Object, ByVal e As ReadParameterCompletedEventArgs)
    Public Delegate Sub ReloadRequiredEventHandler(ByVal sender As Object, ByVal e As ReloadRequiredEventArgs)
    Public Delegate Sub RunFunctionCompletedEventHandler(ByVal sender As Object, ByVal e As RunFunctionCompletedEventArgs)
    Public Delegate Sub SelectedChangedEventHandler(ByVal sender As Object, ByVal e As SelectedParameterChangedEventArgs)
    Public Delegate Sub SelectedDeviceNumberChangedEventHandler(ByVal sender As Object, ByVal e As SelectedDeviceNumberChangedEventArgs)
    Public Delegate Sub SelectedParameterChangedEventHandler(ByVal sender As Object, ByVal e As SelectedParameterChangedEventArgs)
    Public Delegate Sub SelectedParameterNumberChangedEventHandler(ByVal sender As Object, ByVal e As SelectedParameterNumberChangedEventArgs)
    Public Delegate Sub SelectedParameterNumberChangingEventHandler(ByVal sender As Object, ByVal e As SelectedParameterNumberChangingEventArgs)
    Public Delegate Sub SelectedSensorNumberChangedEventHandler(ByVal sender As Object, ByVal e As SelectedSensorNumberChangedEventArgs)
    Public Delegate Sub SelectedSourceObjectChangedEventHandler(ByVal sender As Object, ByVal e As SelectedSourceObjectChangedEventArgs)
    Public Delegate Sub SensorAddedEventHandler(ByVal sender As Object, ByVal e As SensorAddedEventArgs)
    Public Delegate Sub SensorConnectFailedEventHandler(ByVal sender As Object, ByVal e As SensorConnectFailedEventArgs)
    Public Delegate Sub SensorConnectedEventHandler(ByVal sender As Object, ByVal e As SensorConnectedEventArgs)
    Public Delegate Sub SensorConnectingProgressedEventHandler(ByVal sender As Object, ByVal e As ConnectingProgressedEventArgs)
    Public Delegate Sub SensorDisconnectedEventHandler(ByVal sender As Object, ByVal e As SensorDisconnectedEventArgs)
    Public Delegate Sub SensorDisposedEventHandler(ByVal sender As Object, ByVal e As DisposedEventArgs)
    Public Delegate Sub SensorDisposingEventHandler(ByVal sender As Object, ByVal e As DisposingEventArgs)
    Public Delegate Sub SensorFoundEventHandler(ByVal sender As Object, ByVal e As SensorFoundEventArgs)
    Public Delegate Sub SensorRemovedEventHandler(ByVal sender As Object, ByVal e As SensorRemovedEventArgs)
    Public Delegate Sub UnhandledExceptionEventHandler(ByVal sender As Object, ByVal e As ExceptionEventArgs)
End Class
