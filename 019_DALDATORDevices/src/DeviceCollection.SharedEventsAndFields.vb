' Holds the shared events and per-instance fields of DeviceCollection, a serializable collection
' of Device objects. The serialization constructor raises a construction flag, restores state from
' the SerializationInfo, calls ctr_completed(True) and then clears the flag. Two shared helpers
' walk DeviceCollectionList and stop or start each live collection's do-events thread.
Option Strict On
Option Explicit On
Option Infer Off

Imports DALDATOR.Devices.Classes

Partial Public Class DeviceCollection
    Inherits PyCollection(Of Device)
    Implements Runtime.Serialization.ISerializable
    Implements DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject
    Implements Interfaces.IErrorHandler

#Region "Constructor/Initialization"

    Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' The flag stays True through both loading and completion, and is cleared only after
        ' ctr_completed returns.
        _ctr_ing = True
        LoadFromStream(info, context)
        ctr_completed(True)
        _ctr_ing = False
    End Sub

#Region "Event ISerializable"

    Private _connectondiscoverfound As Boolean = True
    Public Shared Event FileSaveBeforeLoadingRequired As FileSaveBeforeLoadingRequiredEventHandler

    Public Shared Event FileLoadBegin As FileLoadBeginEventHandler
    Public Shared Event FileLoadProgressed As FileLoadProgressedEventHandler
    Public Shared Event FileLoadCompleted As FileLoadCompletedEventHandler

    Public Shared Event FileStreamLoadBegin As FileStreamLoadBeginEventHandler
    Public Shared Event FileStreamLoading As FileStreamLoadingEventHandler

    Public Shared Event FileSaveBegin As FileSaveBeginEventHandler
    Public Shared Event FileSaveCompleted As FileSaveCompletedEventHandler

    Public Shared Event FileStreamSaveBegin As FileStreamSaveBeginEventHandler
    Public Shared Event FileStreamSaving As FileStreamSavingEventHandler
#End Region

    Public Shared Event DeviceCollectionCreated As DeviceCollectionCreatedEventHandler
    Friend  Shared Sub RaiseDeviceCollectionCreated(devs As DeviceCollection)
        ' The new collection is passed twice, once as the event sender and once inside the event
        ' args.
        RaiseEvent DeviceCollectionCreated(devs, new DeviceCollectionCreatedEventArgs(devs))
    End Sub


    Public Shared ReadOnly Property LoadFileVersion As String
        <DebuggerNonUserCode()>
        Get
            ' The value is a fixed string shared by every instance and is never computed.
            Return "1.0.0.0"
        End Get
    End Property


    Private _eventqueues As New DeviceEventCollection
    Private _openports As New List(Of String)

#End Region


#Region "DoEventsGenerator"

    Friend Shared Sub StopAllDoEvents()
        ' Entries that are Nothing, disposed or disposing are skipped, so only live collections
        ' are stopped.
        For Each d As DeviceCollection In DeviceCollectionList
            If Not d Is Nothing AndAlso Not d.IsDisposed AndAlso Not d.IsDisposing Then
                ' Each call waits with a bound of 1000 before the loop moves on, so collections
                ' are stopped one after another.
                d.StopDoEventThreadAndWait(1000)
            End If
        Next
    End Sub
    Friend Shared Sub TryRunAllDoEvents()
        For Each d As DeviceCollection In DeviceCollectionList
            If Not d Is Nothing AndAlso Not d.IsDisposed AndAlso Not d.IsDisposing Then
                ' Uses the same filter as StopAllDoEvents, so the two helpers touch the same set
                ' of collections.
                d.TryRunDoEventThread()
            End If
        Next
    End Sub

#End Region

#Region "SelectParameters"
    Private _selectparameters_running As Boolean = False
    Private _deselectparameters_running As Boolean = False

#End Region

#Region "Defines"

#Region "INTERN"


    Protected _selectedparameternames As New SelectedParameterCollection
    Protected _measurableparameters As New List(Of ParameterData)
    Private _selected As Boolean = False


    ''' <summary>
    ''' In this file the flag is True only while the serialization constructor runs.
    ''' </summary>
    Private _ctr_ing As Boolean = False
#End Region
#End Region

End Class
