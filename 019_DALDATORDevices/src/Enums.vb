' Declares the event names used across the library as one enum inside a partial module, so the
' type is used as EventName without qualifying it with Enums. Members have no explicit values and
' are numbered from zero in declaration order.
Partial Public Module Enums
    Public Enum EventName
        ''' <summary>
        ''' Value 0, so an EventName that was never set reads as Unknown.
        ''' </summary>
        Unknown
        UpdatePresentation
        ParameterData
        ParameterHeader
        ReloadRequired
        FileStreamLoadBegin
        FileStreamLoading
        FileSaveBegin
        FileSaveCompleted
        FileStreamSaveBegin
        FileStreamSaving
        FileSaveBeforeLoadingRequired
        FileLoadBegin
        FileLoadProgressed
        FileLoadCompleted
        DeviceCreated
        DeviceCollectionCreated
        RemoveAllBegin
        RemoveAllProgressed
        RemoveAllCompleted
        Connected
        DeviceFound
        DiscoverBegin
        DiscoverCompleted
        DiscoverFound
        DiscoverProgressed
        EventModeChanged
        EventQueued
        EventRaising
        MaskedChanged
        ''' <summary>
        ''' Value changed
        ''' </summary>
        ParameterValueChanged
        PortOpened
        PortClosing
        PortClosed
        PresentingData
        SelectedDeviceNumberChanged
        SelectedParameterChanged
        SelectedSensorNumberChanged
        SelectedSourceObjectChanged
        SensorFound
        ''' <summary>
        ''' Written as EventName.Exception; enum members are not promoted like module members, so
        ''' the qualification is required and keeps it apart from the Exception type.
        ''' </summary>
        Exception
        DeviceAdded
        DeviceRemoved
        SensorAdded
        SensorRemoved
        ''' <summary>
        ''' A separate member from ParameterReadCompleted and PARAMETER_READ_END, each with its own
        ''' value; a handler comparing against one does not see the others.
        ''' </summary>
        ReadParameterCompleted
        IsConnected
        ConnectFailed
        Disconnected
        ConnectingProgressed
        DeviceConnectingProgressed
        SensorConnectingProgressed
        DeviceConnectFailed
        DeviceConnected
        DeviceDisconnected
        SensorConnectFailed
        SensorConnected
        SensorDisconnected
        ''' <summary>
        ''' Separate from the device and sensor disposal members below; each has its own value.
        ''' </summary>
        Disposed
        Disposing
        DeviceDisposing
        SensorDisposing
        DeviceDisposed
        SensorDisposed
        PortBlocked
        PortReleased
        LoadProgressed
        LoadCompleted

        ''' <summary>
        ''' Numbered 68, one past LoadCompleted at 67; the blank line above skips no number, and
        ''' neither do the doc comments on other members.
        ''' </summary>
        SelectedParameterNumberChanged
        SelectedParameterNumberChanging

        ''' <summary>
        ''' If there where more than one function it is possible, the the amount of <see cref="DALDATOR.API.Parameter.Parameter.RunFunction"/> is more than one. 
        ''' </summary>
        RunFunctionComplete
        PyrSaveLoad
        SelectedChanged
        ''' <summary>
        ''' Read states of a parameter; the parameter presentations of 020 let them stop there.
        ''' </summary>
        ParameterReadBeginn
        ParameterReadCompleted
        ParameterReadAborted
        ''' <summary>
        ''' Names the tools of 020 let pass or stop; no source of this library raises them.
        ''' </summary>
        PySettingsChanged
        PropertiesRequired
        PropertyRequiredBegin
        DiscoverAborted
        DiscoverSkipped
        SourceRemoved
        SourceRemovedFromList
        SourceConnected
        SourceDisconnected
        GlobalInterfaceSettingsChanged
        GlobalPresentationToolSettingsChanged
        GlobalDeviceSettingsChanged
        GlobalFormSettingsChanged
        GeneralInterfaceCancelRun
        PyrSensorGlobalScanFullReset
        ACTUALIZED
        ALL_BUT_REMOVED
        ActiveChanged
        AfterSerialized
        BackupCompleted
        BackupFinished
        BeforeDeserialization
        ClearProjectSourceLink
        ClearSelected
        ClearSourceLink
        Control_Created
        Control_Removed
        CustomerEnum
        Deserialized
        DeviceClear
        DeviceCollectionChanged
        DeviceNameChanged
        DeviceUnlinked
        DevicesChanged
        DevicesClear
        FileStream_StreamLoad
        FileStream_StreamSave
        LOADPENDING
        PresentationResume
        PresentationSourceObjectChanged
        PresentationTaskChanged
        PropertyChanged
        REMOVED
        ReadSignleResourceDispose
        ReadSingleRuntimeDispose
        RecognizeChanged
        ReconnectFinished
        RefreshDevice
        RefreshDeviceCollection
        ReloadCompleted
        RestoreView
        SaveCompleted
        SourceChanged
        SourceLinkStateChanged
        SourceModeChanged
        SourceObject_Add_PyEnd
        SourceObject_MeasurementBegin
        SourceObject_MeasurementDataChanged
        SourceObject_MeasurementDataSaved
        SourceObject_PropertyChanged
        UNLOADCOMPLETED
        UNLOADPENDING
        VALIDFORCHANGEDSETTINGS
        VcopmdChangeMode
        collectionCleared
        collectionInitializing
        LoadFromStreamCompleted
        SaveToStreamCompleted
        UserTrackbarToolLeft
        UserTrackbarToolRight
        ''' <summary>
        ''' Value 146 here, not the 0 of DoEventQueueType.ReadParameterProperty; the two enums share
        ''' member names but not numbers, so converting between them by integer does not map like to
        ''' like.
        ''' </summary>
        ReadParameterProperty
        ReadParameterPropertyMasked
        PREPARE_TO_DISCONNECT
        SENSOR_RESET_BEGIN
        STOP_SENSOR_OBSERVERS
        PARAMETER_UPDATE_BEGIN
        PARAMETER_UPDATE_END
        PARAMETER_UPDATE_PROGRESS
        PID_CONFIGURATION_BEGIN
        USB_SERVICE_CONNECTED
        PARAMETER_CHANGED_PROGRESS
        PARAMETER_READ_BEGIN
        PARAMETER_READ_END
        PARAMETER_READ_PROGRESS
        PARAMETER_WRITE_BEGIN
        PARAMETER_WRITE_END
        PARAMETER_WRITE_PROGRESS
        PARAMETER_UPDATES_END
        PARAMETER_UPDATES_PROGRESS
        ''' <summary>
        ''' Last member, with value 165; appending after it keeps every existing number, while
        ''' inserting or reordering above shifts all later values.
        ''' </summary>
        SENSOR_CHANGED_PROGRESS
    End Enum
End Module
