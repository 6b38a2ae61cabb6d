' Routes this collection's events through a queue controlled by EventMode, wraps port opening and
' closing, numbers and clears parameter selections, and starts load, save, delete and print jobs
' for pyrometers or sensors. Events raised from here go through QueueEvent. Depending on
' EventMode, QueueEvent drops an event, raises it at once through RaiseEventByName, or keeps one
' entry per event name in _eventqueues until EventMode leaves Manual and the queue is flushed.
' Port and pyr calls go to the API layer, which returns an error string. An empty string means
' success; any other text is thrown or passed to Py.PyrErrorHandler. Pyr jobs run on the thread
' pool or inline, and their API callbacks come back through OnPyrSaveLoadDispatcher to the
' collection or to the addressed device or sensor.
#Region " Imports "

Imports DALDATOR.Devices.Interfaces, System.Xml.Serialization, DALDATOR.API.Port
Imports System.Runtime.Serialization
Imports System.ComponentModel

#End Region 'Imports
Partial Public Class DeviceCollection : Inherits PyCollection(Of Device) : Implements ISerializable

    Implements DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject
    Implements Interfaces.IErrorHandler

#Region " Events Methods "

#Region " EventMode "

    ''' <summary>
    ''' Raises EventRaising, dispatches to the matching RaiseXxx method, then raises EventRaised
    ''' with a new RaiseEventArgs. A name with no Case throws after EventRaising has already fired,
    ''' so EventRaised is skipped for it. Any new EventName member needs a Case here, or every
    ''' delivery of that event throws.
    ''' </summary>
    Protected Overridable Sub RaiseEventByName(ByVal eventname As Enums.EventName, ByVal e As EventArgs)
        Me.RaiseEventRaising(New RaiseEventArgs(eventname, e))
        Select Case eventname
            Case Enums.EventName.DeviceFound : RaiseDeviceFound(e)
            Case Enums.EventName.DiscoverBegin : RaiseDiscoverBegin(e)
            Case Enums.EventName.DiscoverCompleted : RaiseDiscoverCompleted(e)
            Case Enums.EventName.DiscoverFound : RaiseDiscoverFound(e)
            Case Enums.EventName.DiscoverProgressed : RaiseDiscoverProgressed(e)
            Case Enums.EventName.EventModeChanged : RaiseEventModeChanged(e)
            ' EventQueued handlers receive the name and the args wrapped in a RaiseEventArgs
            ' rather than the bare e.
            Case Enums.EventName.EventQueued : RaiseEventQueued(New RaiseEventArgs(eventname, e))
            Case Enums.EventName.MaskedChanged : RaiseMaskedChanged(e)
            Case Enums.EventName.ParameterValueChanged : RaiseParameterValueChanged(e)
            Case Enums.EventName.PortOpened : RaisePortOpened(e)
            Case Enums.EventName.PortClosing : RaisePortClosing(e)
            Case Enums.EventName.PortClosed : RaisePortClosed(e)
            Case Enums.EventName.PresentingData : RaisePresentingData(e)
            Case Enums.EventName.SelectedDeviceNumberChanged : RaiseSelectedDeviceNumberChanged(e)
            Case Enums.EventName.SelectedParameterChanged : RaiseSelectedParameterChanged(e)
            Case Enums.EventName.SelectedSensorNumberChanged : RaiseSelectedSensorNumberChanged(e)
            Case Enums.EventName.SelectedSourceObjectChanged : RaiseSelectedSourceObjectChanged(e)
            Case Enums.EventName.SensorFound : RaiseSensorFound(e)
            Case Enums.EventName.Exception : RaiseException(e)
            Case Enums.EventName.DeviceAdded : RaiseDeviceAdded(e)
            Case Enums.EventName.DeviceRemoved : RaiseDeviceRemoved(e)
            Case Enums.EventName.SensorAdded : RaiseSensorAdded(e)
            Case Enums.EventName.SensorRemoved : RaiseSensorRemoved(e)
            Case Enums.EventName.ReadParameterCompleted : RaiseReadParameterCompleted(e)
            Case Enums.EventName.Connected : RaiseConnected(e)
            Case Enums.EventName.DeviceConnected : RaiseDeviceConnected(e)
            Case Enums.EventName.DeviceConnectFailed : RaiseDeviceConnectFailed(e)
            Case Enums.EventName.DeviceDisconnected : RaiseDeviceDisconnected(e)
            Case Enums.EventName.SensorConnected : RaiseSensorConnected(e)
            Case Enums.EventName.SensorConnectFailed : RaiseSensorConnectFailed(e)
            Case Enums.EventName.SensorDisconnected : RaiseSensorDisconnected(e)
            Case Enums.EventName.Disposed : RaiseDisposed(e)
            Case Enums.EventName.SensorDisposing : RaiseSensorDisposing(e)
            Case Enums.EventName.DeviceDisposing : RaiseDeviceDisposing(e)
            Case Enums.EventName.SensorDisposed : RaiseSensorDisposed(e)
            Case Enums.EventName.DeviceDisposed : RaiseDeviceDisposed(e)
            Case Enums.EventName.PortBlocked : RaisePortBlocked(e)
            Case Enums.EventName.PortReleased : RaisePortReleased(e)
            Case Enums.EventName.ConnectingProgressed : RaiseConnectingProgressed(e)
            Case Enums.EventName.DeviceConnectingProgressed : RaiseDeviceConnectingProgressed(e)
            Case Enums.EventName.SensorConnectingProgressed : RaiseSensorConnectingProgressed(e)
            Case Enums.EventName.ReloadRequired : RaiseReloadRequired(e)
            Case Enums.EventName.LoadProgressed : RaiseLoadProgressed(e)
            Case Enums.EventName.LoadCompleted : RaiseLoadCompleted(e)
            Case Enums.EventName.SelectedParameterNumberChanging : RaiseSelectedParameterNumberChanging(e)
            Case Enums.EventName.SelectedParameterNumberChanged : RaiseSelectedParameterNumberChanged(e)
            Case Enums.EventName.RemoveAllBegin : RaiseRemoveAllBegin(e)
            Case Enums.EventName.RemoveAllProgressed : RaiseRemoveAllProgressed(e)
            Case Enums.EventName.RemoveAllCompleted : RaiseRemoveAllCompleted(e)
            Case Enums.EventName.PyrSaveLoad : RaisePyrSaveLoad(e)
            Case Enums.EventName.SelectedChanged
                RaiseSelectedChanged(e)
            Case Else : Throw New Exception(String.Format("{0} is unknown event", eventname.ToString))
        End Select
        Me.RaiseEventRaised(New RaiseEventArgs(eventname, e))
    End Sub

    ''' <summary>
    ''' Each call raises only the first entry in enumeration order, removes it, recurses and returns
    ''' at once. The enumerator is therefore never advanced after the collection has changed.
    ''' Recursion depth equals the number of queued entries. A handler exception is shown in a
    ''' message box, and delivery then continues with the next entry.
    ''' </summary>
    Public Overridable Sub PerformEventQueuesMethod()
        If _eventqueues.Count > 0 Then
            Dim en As RaiseEventArgs
            For Each en In _eventqueues
                Try
                    Me.RaiseEventByName(en.EventName, en.e)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                ' The entry is removed whether or not its handler threw, so a failing event is not
                ' delivered a second time.
                Me._eventqueues.Remove(en)
                Me.PerformEventQueuesMethod()
                Return
            Next
        End If
    End Sub

    ''' <summary>
    ''' The Finally empties the queue even if an exception escapes the inner method, so no stale
    ''' entries are left over for the next Manual period.
    ''' </summary>
    Public Overridable Sub PerformEventQueues()
        Try
            Me.PerformEventQueuesMethod()
        Finally
            Me._eventqueues.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' In Automatic mode the event is raised synchronously on the caller's thread. In Manual mode
    ''' it is held; in Disabled mode it is lost and is not replayed later.
    ''' </summary>
    Protected Overridable Sub QueueEvent(ByVal eventname As Enums.EventName, ByVal e As EventArgs)
        ' While _disableeventfromproperty is set, events are discarded whatever the mode, and
        ' nothing is queued.
        If Not Me._disableeventfromproperty Then
            Select Case Me.EventMode
                Case Enums.EventMode.Disabled
                    'Nothing should happen
                Case Enums.EventMode.Automatic
                    Me.RaiseEventByName(eventname, e)
                Case Enums.EventMode.Manual
                    ' Manual mode coalesces by name: a repeated event overwrites the args of the
                    ' entry already queued and keeps that entry's place. For example, queuing
                    ' SelectedChanged(a), PortOpened(b), SelectedChanged(c) leaves two entries,
                    ' SelectedChanged(c) and PortOpened(b).
                    If Me._eventqueues.Contains(eventname) Then
                        With Me._eventqueues.GetEventArgs(eventname)
                            ._e = e
                        End With
                    Else
                        Me._eventqueues.Add(New RaiseEventArgs(eventname, e))
                    End If
                ' Undo never gets here through the EventMode setter, because the setter never
                ' stores Undo as the current mode.
                Case Else
                    Throw New NotImplementedException
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the queue object itself, so callers see and can change the pending entries directly.
    ''' </summary>
    Public Overridable ReadOnly Property EventQueues() As DeviceEventCollection
        Get
            Return _eventqueues
        End Get
    End Property

    ''' <summary>
    ''' EventMode decides what QueueEvent does with each event. The setter also keeps one previous
    ''' mode so that Undo can return to it.
    ''' </summary>
    Public Overridable Property EventMode() As Enums.EventMode
        Get
            Return _eventmode
        End Get
        Set(ByVal value As Enums.EventMode)
            ' Assigning the current mode again does nothing: there is no flush and no
            ' EventModeChanged.
            If Me.EventMode = value Then Exit Property
            ' Undo is a single level: the saved mode is not updated here, so a second Undo
            ' restores the same mode again. For example, Automatic, then Manual, then Undo returns
            ' to Automatic and flushes the queue.
            If value = Enums.EventMode.Undo Then
                'Restore the previous state
                Me._eventmode = Me._eventmoderevious
            Else
                ' The outgoing mode is saved before it is replaced, which is what a later Undo
                ' restores.
                Me._eventmoderevious = Me._eventmode
                Me._eventmode = value
            End If
            ' Any mode other than Manual flushes the queue, Disabled included. Switching from
            ' Manual to Disabled therefore still raises the held events once before the queue is
            ' emptied.
            If Me._eventmode <> Enums.EventMode.Manual Then
                Me.PerformEventQueues()
            End If
            ' EventModeChanged is handled under the new mode: queued if it is Manual, dropped if
            ' Disabled, raised at once if Automatic.
            Me.QueueEvent(Enums.EventName.EventModeChanged, EventArgs.Empty)
        End Set
    End Property

#End Region 'EventMode

    Public Event DoEventsRaised As DoEventsRaisedEventHandler

    ''' <summary>
    ''' Re-raises the generator's notification with this collection as the sender, so subscribers
    ''' never deal with the generator itself.
    ''' </summary>
    Protected Friend Overridable Sub RaiseDoEventsRaised(ByVal e As SourceObjectEventArgs)
        RaiseEvent DoEventsRaised(Me, e)
    End Sub

    Private Sub _doeventsgenerator_DoEventRaised(ByVal sender As Object, ByVal e As SourceObjectEventArgs) Handles _doeventsgenerator.DoEventRaised
        Me.RaiseDoEventsRaised(e)
    End Sub

    ''' <summary>
    ''' RemoveAll notifications pass through QueueEvent, so they obey EventMode like the other
    ''' events.
    ''' </summary>
    Protected Friend Overrides Sub OnRemoveAllBegin(ByVal e As EventArgs)
        Me.QueueEvent(Enums.EventName.RemoveAllBegin, e)
    End Sub

    ''' <summary>
    ''' The same args object is returned. In Manual mode, handlers have not seen it yet when it is
    ''' returned; in Disabled mode, they never will.
    ''' </summary>
    Protected Friend Overrides Function OnRemoveAllProgressed(ByVal e As ProgressedEventArgs) As ProgressedEventArgs
        Me.QueueEvent(Enums.EventName.RemoveAllProgressed, e)
        Return e
    End Function

    Protected Friend Overrides Sub OnRemoveAllCompleted(ByVal e As EventArgs)
        Me.QueueEvent(Enums.EventName.RemoveAllCompleted, e)
    End Sub

#End Region 'Events Method

#Region " Ports "

    ''' <summary>
    ''' Ports are opened before the base Connect. If opening fails, the exception means the base
    ''' Connect is never called. A porttype of Nothing is the enum's default value.
    ''' </summary>
    Public Overloads Sub Connect(Optional ByVal openports As Boolean = False, Optional ByVal discport As String = "", Optional ByVal porttype As API.Port.Port.PORT_TYPE = Nothing, Optional ByVal throwExceptionOnFailedConnection As Boolean = True)
        If openports Then
            Me.OpenPorts(discport, porttype)
        End If
        MyBase.Connect(throwExceptionOnFailedConnection)
    End Sub

    ''' <summary>
    ''' Ports are closed before the base Disconnect. If closing reports an error, the exception
    ''' skips the base Disconnect.
    ''' </summary>
    Public Overloads Sub Disconnect(Optional ByVal closeports As Boolean = False, Optional ByVal discport As String = "", Optional ByVal porttype As API.Port.Port.PORT_TYPE = Nothing)
        If closeports Then
            Me.ClosePorts(discport, porttype)
        End If
        MyBase.Disconnect()
    End Sub

    Public Overridable Sub OpenPorts(Optional ByVal discport As String = "", Optional ByVal porttype As API.Port.Port.PORT_TYPE = Nothing)
        ' The two counter fields behind PortFoundCount and PortOpenedCount are passed to the API
        ' together with OnPortOpened as the callback for each opened port.
        Dim openportterror As String = API.Port.Port.OpenPorts(Me._portfoundcount, Me._portopenedcount, discport, porttype, AddressOf Me.OnPortOpened)
        If Not String.IsNullOrEmpty(openportterror) Then Throw New Exception(String.Format("error opening ports: {0}", openportterror))
    End Sub

    ''' <summary>
    ''' Oeffnet eine Liste von Ports
    ''' </summary>
    ''' <param name="ports">Liste vom Ports</param>
    Public Overridable Sub OpenPorts(ByVal ports As String())
        ' Unlike the discovery overload, this one passes no OnPortOpened callback and no counter
        ' fields.
        Dim openportterror As String = API.Port.Port.OpenPorts(ports, 0)
        If Not String.IsNullOrEmpty(openportterror) Then Throw New Exception(String.Format("error opening ports: {0}", openportterror))
    End Sub

    Public Overridable Sub OpenPort(ByVal port As String, Optional ByVal n As Integer = 0)
        ' The same error convention applies to a single port: an empty or Nothing result is
        ' success, and any text becomes an exception.
        Dim openportterror As String = API.Port.Port.OpenPort(port, n)
        If Not String.IsNullOrEmpty(openportterror) Then Throw New Exception(String.Format("error opening ports: {0}", openportterror))
    End Sub

    Public Overridable Sub ClosePorts(Optional ByVal discport As String = "", Optional ByVal porttype As API.Port.Port.PORT_TYPE = Nothing)
        ' OnPortClosing and OnPortClosed are handed to the API as callbacks, so the close events
        ' come from inside the API call.
        Dim closeportterror As String = API.Port.Port.ClosePorts(discport, porttype, AddressOf Me.OnPortClosing, AddressOf Me.OnPortClosed, 0)
        If Not String.IsNullOrEmpty(closeportterror) Then Throw New Exception(String.Format("error closing ports: {0}", closeportterror))
    End Sub

    Public Overridable ReadOnly Property PortOpenedList() As String()
        Get
            Return _openports.ToArray()
        End Get
    End Property

    Public Overridable ReadOnly Property PortOpenedCount() As Integer
        Get
            Return _portopenedcount
        End Get
    End Property

    Public Overridable ReadOnly Property PortFoundCount() As Integer
        Get
            Return _portfoundcount
        End Get
    End Property

#End Region 'Ports

#Region " Validations "

    ''' <summary>
    ''' Checks if parameter is available.
    ''' </summary>
    ''' <param name="paramname">probe variable.</param>
    Public Shared Sub CheckIfParameterAvailable(ByVal paramname As String)
        ' The short name is looked up in the global device settings. The method returns silently
        ' on a match and throws NotAvailableParameterException otherwise.
        Dim padt As ParameterHeader = DALDATOR.MySettings.DllDeviceSettings.FindAvailableParameterHeaderByShortName(paramname)
        'If its nothing( if null), the parameter is unknown to the dll
        If (padt Is Nothing) Then Throw New Exceptions.Exceptions.NotAvailableParameterException(paramname)
    End Sub
#End Region 'Validation

#Region " Select Parameters "

    Public Overridable ReadOnly Property LastSelectedNumber() As Integer
        Get
            ' The count of selected parameters is taken as the last number handed out, and
            ' SelectParameters continues numbering from it.
            Return Me.SelectedParameters.Count
        End Get
    End Property

    ''' <summary>
    ''' Walks each device and then each of its sensors, so a device's own headers are numbered
    ''' before its sensors' headers, one device after another.
    ''' </summary>
    Public Overridable Sub SelectParameters()
        For Each device As Device In Me
            Me.SelectParameters(device.SupportedParameterHeaders)
            For Each sensor As Sensor In device.Sensors
                Me.SelectParameters(sensor.SupportedParameterHeaders)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Select All Parameters from a list out of parameter headers
    ''' </summary>
    Public Overridable Sub SelectParameters(ByVal padt_array As ParameterHeader())
        Try
            ' The local variable shadows the property. It is read once before any header changes
            ' and then counted up locally.
            Dim LastSelectedNumber As Integer = Me.LastSelectedNumber

            Dim nProgresses As Integer = 0
            Me._selectparameters_running = True
            For Each pardurt As ParameterHeader In padt_array
                ' A SelectedNumber of 0 marks an unselected header, and headers that already have
                ' a number keep it. For example, with 3 parameters selected and an array of 4
                ' headers whose second is already numbered, the other three receive 4, 5 and 6.
                If pardurt.SelectedNumber = 0 Then
                    LastSelectedNumber += 1
                    nProgresses += 1
                    ' The progress total is the full array length, but the counter only counts
                    ' newly numbered headers, so it can finish below the total. In the example
                    ' above it ends at 3 of 4. The third argument carries the previous object's
                    ' Cancel forward, except on the first step, where it is False.
                    _selectparameters_eprog = New SelectParametersProgressed(nProgresses, padt_array.Length, nProgresses > 1 AndAlso _selectparameters_eprog.Cancel)
                    pardurt.SelectedNumber = LastSelectedNumber
                    ' The Cancel check comes after the assignment, so the header of the stopping
                    ' step keeps its number. Exit Sub still runs the Finally, which clears the
                    ' running flag.
                    If _selectparameters_eprog.Cancel Then Exit Sub
                End If
            Next
        Finally
            Me._selectparameters_running = False
        End Try
    End Sub

    ''' <summary>
    ''' To check External of Select Parameters Progress
    ''' </summary>
    Public Overridable ReadOnly Property SelectParametersProgress() As SelectParametersProgressed
        Get
            ' The last progress object stays readable after the run ends, so a caller polling from
            ' another thread can see how far it got.
            Return _selectparameters_eprog
        End Get
    End Property

    Public Overridable ReadOnly Property SelectParametersRunning() As Boolean
        Get
            Return _selectparameters_running
        End Get
    End Property
#End Region 'SelectedParameters

#Region " Deselect Parameters "

    ''' <summary>
    ''' Deselect all selected parameters
    ''' </summary>
    Public Overridable Sub DeselectParameters()
        ' ToArray gives a separate array, so the loop does not walk SelectedParameters while
        ' entries are being deselected.
        DeselectParameters(Me.SelectedParameters.ToArray)
    End Sub

    ''' <summary>
    ''' Deselect some parameters
    ''' </summary>
    Public Overridable Sub DeselectParameters(ByVal padt_array As ParameterHeader())
        Try
            ' A Nothing or empty array returns before the running flag is set. The Finally still
            ' runs and leaves the flag False.
            If padt_array Is Nothing OrElse _
               padt_array.Length = 0 Then Exit Sub
            Me._deselectparameters_running = True

            For Each pardurt As ParameterHeader In padt_array
                ' Setting 0 marks the header as unselected. Headers still selected keep their
                ' numbers and are not renumbered.
                pardurt.SelectedNumber = 0
            Next
        Finally
            Me._deselectparameters_running = False
        End Try
    End Sub

    Public Overridable ReadOnly Property DeselectParametersRunning() As Boolean
        Get
            Return _deselectparameters_running
        End Get
    End Property

#End Region 'DeselectParameters

#Region " GetSensorCount "

    ''' <summary>
    ''' Counts connected devices, if requested, plus the connected sensors of connected devices
    ''' only. Nothing entries are skipped. For example, device A is connected with 2 of its 3
    ''' sensors connected, and device B is disconnected with 2 sensors connected: the result is 3
    ''' with bincludemaster and 2 without it.
    ''' </summary>
    Public Overloads ReadOnly Property TotalSensorCount(Optional ByVal bincludemaster As Boolean = True) As Integer
        Get
            Dim count As Integer = 0
            If Not Me.Devices Is Nothing Then
                Dim device As Device
                For Each device In Me.Devices
                    If Not device Is Nothing Then
                        If device.IsConnected Then
                            If bincludemaster Then count += 1
                            If Not device.Sensors Is Nothing Then
                                Dim sensor As Sensor
                                For Each sensor In device.Sensors
                                    If Not sensor Is Nothing Then
                                        If sensor.IsConnected Then
                                            count += 1
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            Return count
        End Get
    End Property

#End Region 'GetSensorCount

#Region " Restore / Backup "

    ''' <summary>
    ''' Loads the pyrometer data (asynchron) 
    ''' from a storage by the path specified in the global
    ''' dll setting object
    ''' </summary>
    Public Overridable Overloads Sub RestorePyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        ' Restore and Backup simply forward to the matching Load or Save method with the same
        ' arguments.
        LoadPyrs(basync, autoresetevent)
    End Sub

    ''' <summary>
    ''' Stores the pyrometer data (asynchron) 
    ''' to a storage by the path specified in the global
    ''' dll setting object
    ''' </summary>
    Public Overridable Overloads Sub BackupPyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        SavePyrs(basync, autoresetevent)
    End Sub

    ''' <summary>
    ''' Loads the sensor data (asynchron) 
    ''' from a storage by the path specified in the global
    ''' dll setting object
    ''' </summary>
    Public Overridable Overloads Sub RestoreSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        LoadSens(basync, autoresetevent)
    End Sub

    ''' <summary>
    ''' Stores the sensor data (asynchron) 
    ''' to a storage by the path specified in the global
    ''' dll setting object
    ''' </summary>
    Public Overridable Overloads Sub BackupSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        SaveSens(basync, autoresetevent)
    End Sub

#End Region 'Restore / Backup

#Region " Load / Save "

    Public Overridable Overloads Sub LoadPyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        ' The first argument True selects the pyrometer API functions. The Sens variants below
        ' pass False to select the sensor functions, while using the same PyrTask values.
        Me.RunPyrTask(True, Py.PyrTask.LoadPyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub SavePyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(True, Py.PyrTask.SavePyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub DeletePyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(True, Py.PyrTask.DeletePyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub PrintPyrs(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(True, Py.PyrTask.PrintPyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub LoadSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(False, Py.PyrTask.LoadPyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub SaveSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(False, Py.PyrTask.SavePyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub DeleteSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(False, Py.PyrTask.DeletePyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub PrintSens(Optional ByVal basync As Boolean = True, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Me.RunPyrTask(False, Py.PyrTask.PrintPyr, basync, autoresetevent)
    End Sub

    Public Overridable Overloads Sub RunPyrTask(ByVal bpyrs As Boolean, ByVal task As Py.PyrTask, ByVal basync As Boolean, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        If basync Then
            ' The flag, task and wait handle are packed into an Object array in this fixed order,
            ' and RunPyrTaskApiThread unpacks them by index.
            Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf Me.RunPyrTaskApiThread), New Object() {bpyrs, task, autoresetevent})
        Else
            ' The synchronous path passes Nothing instead of the caller's autoresetevent, so no
            ' wait happens. Exceptions reach the caller directly.
            Me.RunPyrTaskApi(bpyrs, task, Nothing)
        End If
    End Sub

    Private Sub RunPyrTaskApiThread(ByVal obj As Object)
        Try
            ' Elements are read by index with late binding. The Boolean flag passes through a
            ' Py.PyrTask variable and back; True and False both convert there and back unchanged.
            Dim bsens As Py.PyrTask = obj(0)
            Dim task As Py.PyrTask = obj(1)
            Dim autoresetevent As Threading.AutoResetEvent = obj(2)
            Me.RunPyrTaskApi(bsens, task, autoresetevent)
        Catch ex As Exception
            ' Exceptions on the pool thread are handed to HandleException, since an unhandled
            ' exception on a thread-pool thread ends the process.
            Me.HandleException(ex)
        End Try
    End Sub

    Protected Friend Overridable Sub RunPyrTaskApi(ByVal btaskpyrs As Boolean, ByVal task As Py.PyrTask, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        ' With no devices nothing runs. On the thread-pool path this exception ends up in
        ' HandleException.
        If Me.Devices.Count = 0 Then Throw New Exception("(0) devices")
        ' LastUsedPyrFile is set to the configured pyr folder before every run, whatever the task.
        Me.LastUsedPyrFile = DALDATOR.MySettings.DllApiSettings.FolderPyr
        ' Waits at most 5000 ms for the handle to be signalled. If it times out, the job runs
        ' anyway, because the result of WaitOne is not checked.
        If Not (autoresetevent Is Nothing) Then autoresetevent.WaitOne(5000)
        If Not btaskpyrs Then Me.RunSensApiTask(task, autoresetevent)
        If btaskpyrs Then Me.RunPyrsApiTask(task, autoresetevent)
    End Sub

    Protected Overridable Sub RunSensApiTask(ByVal task As Py.PyrTask, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Dim errormsg As String = ""
        Select Case task
            Case Py.PyrTask.LoadPyr
                ' Progress and results come back through two callbacks: OnDiscoverFound for found
                ' items and OnPyrSaveLoadDispatcher for each save or load step.
                errormsg = API.Pyr.Pyr.LoadSens(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.SavePyr
                errormsg = API.Pyr.Pyr.SaveSens(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.DeletePyr
                errormsg = API.Pyr.Pyr.DeleteSens(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.PrintPyr
                errormsg = API.Pyr.Pyr.PrintSens(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Else : Throw New NotImplementedException
        End Select
        ' The returned error string is passed to Py.PyrErrorHandler. An unknown task throws before
        ' any API call is made.
        Py.PyrErrorHandler(errormsg)
    End Sub

    Protected Overridable Sub RunPyrsApiTask(ByVal task As Py.PyrTask, Optional ByVal autoresetevent As Threading.AutoResetEvent = Nothing)
        Dim errormsg As String = ""
        Select Case task
            Case Py.PyrTask.LoadPyr
                errormsg = API.Pyr.Pyr.LoadPyrs(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.SavePyr
                errormsg = API.Pyr.Pyr.SavePyrs(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.DeletePyr
                errormsg = API.Pyr.Pyr.DeletePyrs(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Py.PyrTask.PrintPyr
                errormsg = API.Pyr.Pyr.PrintPyrs(-1, 0, New API.Discover.DiscoverModule.OnDiscoverFoundDelegate(AddressOf Me.OnDiscoverFound), New API.Pyr.Pyr.OnPyrSaveLoadDelegate(AddressOf Me.OnPyrSaveLoadDispatcher))
            Case Else : Throw New NotImplementedException
        End Select
        Py.PyrErrorHandler(errormsg)
    End Sub

    ''' <summary>
    ''' central load save event
    ''' </summary>
    ''' <remarks>handled by core to dispatch the actual load/save-thread to the corresponding device/sensor</remarks>
    Protected Friend Overridable Sub OnPyrSaveLoadDispatcher(ByRef e As API.Pyr.Pyr.PyrSaveLoadEventArgs)
        ' When the API asks for a message box and the collection has no devices, the collection
        ' handles the event itself. Otherwise it goes to the pyrometer addressed by e.devno and
        ' e.senno. Because e is passed ByRef, changes the handler makes are visible to the API.
        If e.bmsgbox AndAlso Me.Devices.Count = 0 Then
            Me.OnPyrSaveLoad(e)
        Else
            Me.Pyrometer(e.devno, e.senno).OnPyrSaveLoad(e)
        End If
    End Sub

    Public Overridable ReadOnly Property PyrRunning() As Boolean
        Get
            Return _pyrrunning
        End Get
    End Property

    Public Overridable Property LastUsedPyrFile() As String
        Get
            Return _lastusedpyrfile
        End Get
        Set(ByVal value As String)
            _lastusedpyrfile = value
        End Set
    End Property

    Private Sub DeviceCollection_FileStreamLoading(ByVal sender As Object, ByVal e As FileStreamLoadingEventArgs) Handles Me.FileStreamLoading
        If Me.LoadFromStreamRunning Then
            ' Runs only during a stream load. The value is read under the same key that the saving
            ' handler writes, with "1" as the default when the key is absent, and CInt throws if
            ' the stored text is not numeric.
            Me._pyrdialogfilterindex = CInt(e.Load("pyrdialogfilterindex", "1"))
        End If
    End Sub

    Private Sub DeviceCollection_FileStreamSaving(ByVal sender As Object, ByVal e As FileStreamSavingEventArgs) Handles Me.FileStreamSaving
        If Me.SaveToStreamRunning Then
            ' Runs only during a stream save, and writes the index as text under the key that the
            ' loading handler reads.
            e.Save("pyrdialogfilterindex", Me._pyrdialogfilterindex.ToString())
        End If
    End Sub

    Public Overrides ReadOnly Property AllSupportedParameters() As ParameterData()
        Get
            ' Builds the list device by device: each device's own parameters come first, then its
            ' sensors' parameters, with no removal of duplicates. ToArray runs before the Finally,
            ' so clearing the list does not affect the returned array.
            Dim params As New List(Of ParameterData)
            Try
                For Each device As Device In Me
                    params.AddRange(device.SupportedParameters)
                    params.AddRange(device.Sensors.AllSupportedParameters)
                Next
                Return params.ToArray()
            Finally
                params = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' This property and the next two are Shared, so their flags hold one value for all collections
    ''' in the process. The save and stream flags below are per instance.
    ''' </summary>
    Public Shared ReadOnly Property LoadFromFileRunning() As Boolean
        Get
            Return _loadfromfilerunning
        End Get
    End Property

    Public Shared ReadOnly Property DeserializeFromStreamRunning() As Boolean
        Get
            Return _deserializefromstreamrunning
        End Get
    End Property

    Public Shared ReadOnly Property CancelLoadFromFilePending() As Boolean
        Get
            Return _cancelloadfilestream
        End Get
    End Property

    Public Overridable ReadOnly Property SaveToFileRunning() As Boolean
        Get
            Return _savetofilerunning
        End Get
    End Property

    Public Overridable ReadOnly Property LoadFromStreamRunning() As Boolean
        Get
            Return _loadfromstreamrunning
        End Get
    End Property

    Public Overridable ReadOnly Property SaveToStreamRunning() As Boolean
        Get
            Return _savetostreamrunning
        End Get
    End Property

#End Region 'Load / Save

#Region " Properties "

    ''' <summary>
    ''' Shared, so one setting applies to every collection.
    ''' </summary>
    Public Shared ReadOnly Property bKeepPortOpened() As Boolean
        Get
            Return __keepportopened
        End Get
    End Property

#End Region 'Properties

End Class
