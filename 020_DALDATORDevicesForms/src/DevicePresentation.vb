' Ties a Windows Forms control, the Parent, to a presented object that is either a
' DeviceCollection or a Py, and funnels what that object reports into the SourceObjectRaisingEvent
' that tool controls handle. Events arrive from the presented object's EventRaising and
' EventRaised, from the file load and save events hooked in ctr_file, and from the Raise* methods;
' all of them go through the same EventRaising gates. Those gates drop events for a disposed
' presentation or parent, queue them in _eList while the parent has no window (replayed on
' HandleCreated), and ask SetVisible handlers whether the parent should show. State shared with
' every other instance is the RaiseEventCounter behind SourceObjectRaisingEventCompleted and the
' discover settings used as a fallback ToolSettings. Most status properties forward to the
' presented collection, the Py's collection or the presented device, and the Helper_ methods
' marshal text, colour, focus and visibility changes onto the parent's thread with Invoke.
Imports DALDATOR.Devices.Exceptions.Exceptions
Imports System.Threading
Imports System.ComponentModel
Imports DALDATOR.APN
Imports DALDATOR.Devices.Forms.Classes
Imports DALDATOR.Devices
Imports System.Windows.Forms
Imports System.IO
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Interfaces
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.API
Imports DALDATOR.MyLogger

Namespace DALDATOR.Devices.Forms
''' <summary>
''' DebuggerDisplay shows ToString below in the debugger, and ExpandableObjectConverter lets a
''' property grid expand this presentation's own properties.
''' </summary>
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class DevicePresentation
    Implements DALDATOR.Devices.Interfaces.IDisposable


    ''' <summary>
    ''' Defaults to the runtime type name, so an instance of a subclass reports its own class name
    ''' until Name is assigned.
    ''' </summary>
    Private _name As String = Me.GetType.Name
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a short label for debugging. With nothing presented it is "PresentedObject??". With a
    ''' source object it is the collection's text, a comma and the source object's text; for example
    ''' a collection showing "C" with selected device "D" yields "C, D". With a collection but no
    ''' selection it ends in "SelectedSourceObject??".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim ret As String = ""
        ret = ""

        If PresentedObject Is Nothing Then
            ret &= String.Format("{0}", "PresentedObject??")
        ElseIf PresentedSourceObject IsNot Nothing Then
            If DeviceCollection IsNot Nothing Then
                ret &= String.Format("{0}, ", DeviceCollection.ToString)
            End If
            ret &= String.Format("{0}", PresentedSourceObject.ToString)
        Else
            If DeviceCollection Is Nothing Then
                ret &= String.Format("{0}, ", "devs??")
            Else
                ret &= String.Format("{0}, ", DeviceCollection.ToString)
            End If
            ret &= String.Format("{0}, ", "SelectedSourceObject??")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' _disposing is True only while the body of Dispose(True) runs; _disposed stays True once set.
    ''' Together they make Dispose run once and stop re-entry from handlers that the clean-up itself
    ''' triggers.
    ''' </summary>
    Private _disposed As Boolean
    Private _disposing As Boolean
    Public ReadOnly Property IsDisposed As Boolean Implements DALDATOR.Devices.Interfaces.IDisposable.IsDisposed
        Get
            Return _disposed
        End Get
    End Property
    Public ReadOnly Property IsDisposing As Boolean Implements DALDATOR.Devices.Interfaces.IDisposable.IsDisposing
        Get
            Return _disposing
        End Get
    End Property
    ''' <summary>
    ''' A presentation has no loop of its own to wait for; it is disposed at once.
    ''' </summary>
    Public Function DisposeAsync() As Boolean Implements DALDATOR.Devices.Interfaces.IDisposable.DisposeAsync
        Dispose()
        Return False
    End Function
    ''' <summary>
    ''' _disposing is set before anything is cleared because the Parent, PresentedObject and
    ''' ToolSettings setters below each raise an UpdatePresentation; BusySourceObjectRaisingEvent
    ''' and EventRaising's IsDisposing check then stop those before tool handlers run against a
    ''' half-cleared presentation. With disposing False only the flags change.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If IsDisposed Then
            Exit Sub
        End If
        If IsDisposing Then
            Exit Sub
        End If
        _disposing = True
        If _disposed Then
            _disposing = False
            Exit Sub
        End If
        If disposing Then
            ' A parent implementing IDevicePresentationTool first has its PresentedObject and
            ' Presentation cleared, so the tool no longer points back at this instance; the Parent
            ' setter then moves ToolSettings.Parent to Nothing.
            If Parent IsNot Nothing Then
                If TypeOf Parent Is IDevicePresentationTool Then
                    Dim p As IDevicePresentationTool = Parent
                    p.PresentedObject = Nothing
                    p.Presentation = Nothing
                End If
                ' _parent is a WithEvents field, so assigning Nothing also unhooks every Handles
                ' _parent handler in this class; HandleCreated replays and Disposed callbacks stop
                ' reaching this instance.
                Parent = Nothing
            End If

            ' Clearing PresentedObject likewise unhooks the WithEvents handlers on _presenteddevs
            ' and _presentedpy, so the presented object no longer calls into this presentation.
            PresentedObject = Nothing

            ' The settings object is disposed before the reference is cleared; the setter still
            ' raises ToolSettingsChanged, with Nothing as the new settings.
            If ToolSettings IsNot Nothing Then
                ToolSettings.Dispose()
            End If
            ToolSettings = Nothing

            ' dispvisible drops the form reference, which unhooks the Load and Shown handlers; the
            ' focus target is released after it.
            dispvisible()
            _parentparenttool = Nothing


            ' dispose_file removes the handlers ctr_file added in the constructor. The two lists
            ' must stay in step, otherwise the DeviceCollection and Device file events keep
            ' calling into this instance after disposal.
            dispose_file()

        End If

        _disposing = False
        _disposed = True
    End Sub
    ''' <summary>
    ''' Runs the managed clean-up path. Because it is Friend, callers outside the assembly reach it
    ''' through the IDisposable interface or through DisposeAsync.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' SourceObjectRaisingEventCompleted fires from EventRaised once the shared RaiseEventCounter
    ''' drops to zero or below. SourceObjectRaisingEvent is the per-event notification tool controls
    ''' handle. The Friend __sourceobjectraisingEvent is raised right after it with the same
    ''' arguments, for handlers inside the assembly.
    ''' </summary>
    Public Event SourceObjectRaisingEventCompleted(e As RaiseEventArgs)
    Public Event SourceObjectRaisingEvent(e As RaiseEventArgs)
    Friend Event __sourceobjectraisingEvent(ByVal e As RaiseEventArgs)
    ''' <summary>
    ''' ToolSettingsChanged reports that the settings object was replaced, with Nothing on dispose;
    ''' ToolSettingChanged reports one setting changing inside the current object.
    ''' </summary>
    Public Event ToolSettingsChanged(ByVal sender As Object,
                                    ByVal e As ToolSettingsChangedEventArgs)
    Public Event ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs)
    ''' <summary>
    ''' Forwards a single setting change twice: first to ToolSettingChanged subscribers, then as an
    ''' UpdatePresentation with reason SettingChanged through the event path, so tools redraw.
    ''' Helper_eValidForChangedSettings lets tools ignore the bKeepPortOpened setting.
    ''' </summary>
    Private Sub _toolsettings_SettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _toolsettings.SettingChanged
        RaiseEvent ToolSettingChanged(Me, e)
        RaiseSettingChanged(e)
    End Sub


    ''' <summary>
    ''' Presents nothing at first; the caller can assign PresentedObject later and the binding and
    ''' update then happen in its setter.
    ''' </summary>
    Public Sub New(parent As Control, Optional toolsettings As DevicePresentationSettings = Nothing)
        Me.New(parent, Nothing, toolsettings)
    End Sub
    ''' <summary>
    ''' Order matters here. The settings default to a new DevicePresentationSettings, so
    ''' ToolSettings does not stay on the shared fallback. Parent is set before PresentedObject, so
    ''' the BindControls walk inside RaisePresentedObjectChanged sees the parent's child tools. The
    ''' file handlers are hooked last, once DeviceCollection reflects the presented object.
    ''' </summary>
    Public Sub New(parent As Control, py As Py, Optional toolsettings As DevicePresentationSettings = Nothing)
        If toolsettings Is Nothing Then
            toolsettings = New DevicePresentationSettings
        End If

        Me.Parent = parent
        If parent IsNot Nothing Then
            ' The parent accepts drag-and-drop from here on; this class adds no drag handlers of
            ' its own.
            parent.AllowDrop = True
        End If


        ' A Nothing py leaves PresentedObject as it is and raises nothing, because the setter acts
        ' only when the value differs.
        Me.PresentedObject = py

        Me.ToolSettings = toolsettings

        IsContainerTool = False

        ctr_file()
    End Sub
    ''' <summary>
    ''' Subclasses override this to veto updates: when True, EventRaising hides the parent and drops
    ''' every event that is not one of the file events.
    ''' </summary>
    Public Overridable ReadOnly Property AnotherReasonIngoreUpdate As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Events held back while the parent has no window. IsHandleCreatedEx appends them in arrival
    ''' order and keeps at most one entry per EventName; _parent_HandleCreated drains the list.
    ''' </summary>
    Friend _eList As New List(Of RaiseEventArgs)
    ''' <summary>
    ''' Replays the events that IsHandleCreatedEx queued, in arrival order, once the parent has a
    ''' handle. A replay can add items to _eList or remove them, and the raising threads change it
    ''' meanwhile. So the loop takes the first item, replays it, removes it if the replay has not
    ''' already done so, and starts over until the list is empty; _eList is read and changed only
    ''' under its own lock, and no event is raised under it.
    ''' </summary>
    Private Sub _parent_HandleCreated(sender As Object, e As EventArgs) Handles _parent.HandleCreated
        ' An exception from a replayed event ends the drain. It goes to Py.HandleException, and
        ' any items not yet removed stay in _eList until the parent's handle is created again.
        Try
            Dim ee As RaiseEventArgs
            Do
                SyncLock _eList
                    ee = _eList.FirstOrDefault()
                End SyncLock
                If ee Is Nothing Then Exit Do
                Me.RaisePresentedObjectEvent(ee)
                SyncLock _eList
                    _eList.Remove(ee)
                End SyncLock
            Loop
        Catch ex As Exception
            Py.HandleException(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the parent already has a window, and False when there is no parent or the
    ''' presentation is being or has been disposed. Otherwise it returns whether the parent has a
    ''' window after the visibility calls below. Only the False results that get past the disposal
    ''' check queue e; the no-parent case reaches the queue too.
    ''' </summary>
    Friend Overloads Function IsHandleCreatedEx(e As RaiseEventArgs) As Boolean

        Dim ret As Boolean
        If Me.Parent Is Nothing Then
            ret = False
        ElseIf Me.Parent.IsHandleCreated = False Then
            If Me.Parent.TopLevelControl IsNot Nothing AndAlso Me.Parent.TopLevelControl.IsHandleCreated Then
                Me.SetParentVisibleFalse()
                Me.SetParentVisibleTrue()
            End If
            ' Returning before the queue means a disposing presentation neither queues an event
            ' nor supersedes one already queued.
            If Me.IsDisposed OrElse Me.IsDisposing Then
                ret = False
                Return ret
            End If
            If Me.Parent.IsHandleCreated Then
                ret = True
            Else
                ret = False
            End If
        Else
            ret = True
        End If

        ' The raising threads and the replay share _eList: it is walked and changed under its lock.
        SyncLock _eList
        ' When the event may pass, one older queued event of the same name is removed, since the
        ' current one supersedes it. Only the first match goes, which is why the loop returns
        ' right after Remove instead of walking on over a changed list.
        If ret Then
            For Each dta In _eList
                If dta.EventName = e.EventName Then
                    _eList.Remove(dta)
                    Return ret
                End If
            Next
        Else
            ' While events are held back, a queued UpdatePresentation is replaced by the newer
            ' one, which moves it to the end. Any other name already queued causes the new event
            ' to be dropped, and a name not yet queued is appended. Example: with [FileLoadBegin,
            ' UpdatePresentation] queued, a second FileLoadBegin is dropped, and a new
            ' UpdatePresentation leaves [FileLoadBegin, the new UpdatePresentation].
            For Each dta In _eList
                If dta.EventName = e.EventName Then
                    If dta.EventName = EventName.UpdatePresentation Then
                        _eList.Remove(dta)
                        Exit For
                    Else
                        Return ret
                    End If
                End If
            Next
            _eList.Add(e)
        End If
        End SyncLock

        Return ret
    End Function
    ''' <summary>
    ''' Runs after EventRaising, whether the presented object or RaisePresentedObjectEvent calls it,
    ''' and decrements a counter shared by all presentations. EventRaising increments it only for
    ''' events that pass its gates, so a stopped event can take it below zero; the "&lt;= 0" test
    ''' still fires the completion then. Example with nesting: A raises 0→1, B raised inside A's
    ''' handler goes 1→2, then B's EventRaised 2→1 and A's 1→0, so Completed fires once.
    ''' </summary>
    Protected Overridable Sub _presented_devices_py_EventRaised(sender As Object, e As RaiseEventArgs) Handles _presenteddevs.EventRaised, _presentedpy.EventRaised
        DevicePresentation.RaiseEventCounter = DevicePresentation.RaiseEventCounter - 1
        If DevicePresentation.RaiseEventCounter <= 0 Then
            RaiseEvent SourceObjectRaisingEventCompleted(e)
        End If
    End Sub
    ''' <summary>
    ''' Errors go to the presented source object when there is one, cast to IErrorHandler; otherwise
    ''' they go to the DeviceCollection handler with this presentation as sender.
    ''' </summary>
    Public Overridable Sub HandleException(ex As Exception)
        If PresentedSourceObject Is Nothing Then
            DeviceCollection.HandleException(Me, ex)
        Else
            CType(PresentedSourceObject, IErrorHandler).HandleException(ex)
        End If
    End Sub
    ''' <summary>
    ''' Disposing the parent control takes this presentation down with it. The guards skip the call
    ''' while Dispose is already running, and the Finally clears the busy flag so no stale True
    ''' survives.
    ''' </summary>
    Private Sub _parent_Disposed(sender As Object, e As EventArgs) Handles _parent.Disposed
        Try
            If IsDisposed Then
                Exit Sub
            End If
            If IsDisposing Then
                Exit Sub
            End If
            Dispose()
            If TypeOf (Parent) Is IDevicePresentationTool Then
                CType(Parent, IDevicePresentationTool).Presentation = Nothing
            End If
        Catch ex As Exception
            HandleException(ex)
        Finally
            _busysourceobjectraisingevent = False
        End Try
    End Sub
    Private _busysourceobjectraisingevent As Boolean
    ''' <summary>
    ''' True while an event is being raised, during disposal and afterwards.
    ''' RaisePresentedObjectEvent uses it to drop a set of event names raised re-entrantly.
    ''' </summary>
    Friend Overridable ReadOnly Property BusySourceObjectRaisingEvent As Boolean
        Get
            Return Me._busysourceobjectraisingevent OrElse Me.IsDisposing OrElse Me.IsDisposed
        End Get
    End Property
    ''' <summary>
    ''' Changing the parent moves ToolSettings.Parent to the new control and raises
    ''' UpdatePresentation with reason ParentChanged; assigning the same control again does nothing.
    ''' </summary>
    Public Overridable Property Parent As Control
        Get
            Return _parent
        End Get
        Set(value As Control)
            If _parent IsNot value Then
                _parent = value
                Me.ToolSettings_SetParent()

                PerformParentChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' As a WithEvents field, the Handles clauses for HandleCreated, Disposed, ParentChanged,
    ''' GotFocus, LostFocus and MouseClick follow whichever control it currently holds.
    ''' </summary>
    Friend WithEvents _parent As Control
    ''' <summary>
    ''' Searches the whole top-level control the parent sits in, not only the parent, so any
    ''' DeviceControl on that form is found. It is Nothing without a parent, or while the parent has
    ''' no top-level control.
    ''' </summary>
    Public Overridable ReadOnly Property DeviceControl As DeviceControl
        Get
            If Parent Is Nothing Then
                Return Nothing
            Else
                Return FindDeviceControl(Parent.TopLevelControl)
            End If
        End Get
    End Property
    <DebuggerNonUserCode>
    Private Function FindDeviceControl(c As Control) As Object
        If c Is Nothing Then
            Return Nothing
        End If
        For Each ctr As Control In c.Controls
            If TypeOf ctr Is DeviceControl Then
                Return ctr
            Else
                Dim found As Object = FindDeviceControl(ctr)
                If found IsNot Nothing Then
                    Return found
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the presented collection's devices, otherwise a one-element array holding the
    ''' presented device, otherwise an empty array, never Nothing. A presented source object that is
    ''' not a Device gives the empty array.
    ''' </summary>
    Public Overridable ReadOnly Property DeviceArray As Device()
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.ToArray
            Else
                If PresentedDevice IsNot Nothing Then
                    Return New Device() {PresentedDevice}
                Else
                    Return New Device() {}
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Prefers the collection, which for a presented Py is that Py's collection, then the presented
    ''' device; with neither it returns False.
    ''' </summary>
    Public Overridable ReadOnly Property SaveToFileRunning As Boolean
        Get
            If DeviceCollection IsNot Nothing Then
                Return DeviceCollection.SaveToFileRunning
            ElseIf PresentedDevice IsNot Nothing Then
                Return PresentedDevice.SaveToFileRunning
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' This and the discover properties below ask the DeviceCollection, whether presented or the
    ''' Py's, and report False when there is none. A Py without a collection therefore never shows
    ''' discovery as possible, pending or running.
    ''' </summary>
    Public ReadOnly Property DiscoverAccessable As Boolean
        Get
            If DeviceCollection IsNot Nothing Then
                Return DeviceCollection.DiscoverAccessable
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property CanSkipDiscover As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.CanSkipDiscover
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property CanCancelDiscover As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.CanCancelDiscover
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property CanDiscover As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.CanDiscover
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property LoadFromFileRunning As Boolean
        Get
            If DeviceCollection.LoadFromFileRunning Then
                Return True
            ElseIf Py.LoadFromFileRunning Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property DiscoverRunning As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.DiscoverRunning
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property DiscoverPending As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.DiscoverPending
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns whether a discovery was running and a cancel was therefore requested; False means
    ''' nothing was asked of the collection.
    ''' </summary>
    Public Function CancelDisocver() As Boolean
        Dim ret = DiscoverRunning
        If ret Then
            Me.DeviceCollection.CancelDiscover()
        End If
        Return ret
    End Function
    Public Overridable ReadOnly Property CancelDiscoverPending As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.CancelDiscoverPending
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SkipDiscoverPending As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.SkipDiscoverPending
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property AllConnected As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.AllConnected
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property Connecting As Boolean
        Get
            If PresentedSourceObject IsNot Nothing Then
                Return PresentedSourceObject.Connecting
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' True when the presented source object is connecting, or, for a presented collection, when
    ''' any of its members is.
    ''' </summary>
    Public Overridable ReadOnly Property AnyConnecting As Boolean
        Get
            If Connecting Then
                Return True
            ElseIf PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.AnyConnecting
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' The collection's load file name wins only if that file exists on disk; otherwise
    ''' Device.LoadFileName is returned without such a check.
    ''' </summary>
    Public Overridable ReadOnly Property LoadFileName As String
        Get
            Dim ret As String = DeviceCollection.LoadFileName
            If File.Exists(ret) Then
                Return ret
            Else
                Return Device.LoadFileName
            End If
        End Get
    End Property
    ''' <summary>
    ''' Tries the presented collection first, then the Py's collection, then the presented device,
    ''' and returns Nothing if none of them is there.
    ''' </summary>
    Public Overridable ReadOnly Property SaveFileName As String
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.SaveFileName
            ElseIf DeviceCollection IsNot Nothing Then
                Return DeviceCollection.SaveFileName
            ElseIf PresentedDevice IsNot Nothing Then
                Return PresentedDevice.SaveFileName
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the selected parameters of a presented collection, otherwise those of the presented
    ''' source object; a Py's own collection is not consulted here.
    ''' </summary>
    Public Overridable ReadOnly Property SelectedParameters As SelectedParameterCollection
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.SelectedParameters
            ElseIf PresentedSourceObject IsNot Nothing Then
                Return PresentedSourceObject.SelectedParameters
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property RemoveAllRunning As Boolean
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.RemoveAllRunning
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' PyrRunning and LastUsedPyrFile ask the collection first, presented or the Py's, then the
    ''' source object. The LastUsedPyrFile setter discards the value when neither exists.
    ''' </summary>
    Public Overridable ReadOnly Property PyrRunning As Boolean
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.PyrRunning
            ElseIf PresentedSourceObject IsNot Nothing Then
                Return PresentedSourceObject.PyrRunning
            Else
                Return False
            End If
        End Get
    End Property
    Public Overridable Property LastUsedPyrFile As String
        Get
            If Me.DeviceCollection IsNot Nothing Then
                Return Me.DeviceCollection.LastUsedPyrFile
            ElseIf PresentedSourceObject IsNot Nothing Then
                Return PresentedSourceObject.LastUsedPyrFile
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            If Me.DeviceCollection IsNot Nothing Then
                Me.DeviceCollection.LastUsedPyrFile = value
            ElseIf PresentedSourceObject IsNot Nothing Then
                PresentedSourceObject.LastUsedPyrFile = value
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Subscribes the same ten file-progress handlers to the DeviceCollection and Device file
    ''' events, plus their creation events. File operations started on either side then reach this
    ''' presentation as pipeline events. dispose_file must remove exactly this set.
    ''' </summary>
    Friend Sub ctr_file()
        AddHandler DeviceCollection.FileSaveBeforeLoadingRequired, AddressOf _devs_dev_FileSaveBeforeLoadingRequired
        AddHandler DeviceCollection.FileLoadBegin, AddressOf _devs_dev_FileLoadBegin
        AddHandler DeviceCollection.FileLoadProgressed, AddressOf _devs_dev_FileLoadProgressed
        AddHandler DeviceCollection.FileLoadCompleted, AddressOf _devs_dev_FileLoadCompleted
        AddHandler DeviceCollection.FileStreamLoadBegin, AddressOf _devs_dev_FileStreamLoadBegin
        AddHandler DeviceCollection.FileStreamLoading, AddressOf _devs_dev_FileStreamLoading
        AddHandler DeviceCollection.FileSaveBegin, AddressOf _devs_dev_FileSaveBegin
        AddHandler DeviceCollection.FileSaveCompleted, AddressOf _devs_dev_FileSaveCompleted
        AddHandler DeviceCollection.FileStreamSaveBegin, AddressOf _devs_dev_FileStreamSaveBegin
        AddHandler DeviceCollection.FileStreamSaving, AddressOf _devs_dev_FileStreamSaving
        AddHandler DeviceCollection.DeviceCollectionCreated, AddressOf _devs_DeviceCollectionCreated

        AddHandler Device.FileSaveBeforeLoadingRequired, AddressOf _devs_dev_FileSaveBeforeLoadingRequired
        AddHandler Device.FileLoadBegin, AddressOf _devs_dev_FileLoadBegin
        AddHandler Device.FileLoadProgressed, AddressOf _devs_dev_FileLoadProgressed
        AddHandler Device.FileLoadCompleted, AddressOf _devs_dev_FileLoadCompleted
        AddHandler Device.FileStreamLoadBegin, AddressOf _devs_dev_FileStreamLoadBegin
        AddHandler Device.FileStreamLoading, AddressOf _devs_dev_FileStreamLoading
        AddHandler Device.FileSaveBegin, AddressOf _devs_dev_FileSaveBegin
        AddHandler Device.FileSaveCompleted, AddressOf _devs_dev_FileSaveCompleted
        AddHandler Device.FileStreamSaveBegin, AddressOf _devs_dev_FileStreamSaveBegin
        AddHandler Device.FileStreamSaving, AddressOf _devs_dev_FileStreamSaving
        AddHandler Device.DeviceCreated, AddressOf _dev_DeviceCreated
    End Sub
    Friend Sub dispose_file()
        RemoveHandler DeviceCollection.FileSaveBeforeLoadingRequired, AddressOf _devs_dev_FileSaveBeforeLoadingRequired
        RemoveHandler DeviceCollection.FileLoadBegin, AddressOf _devs_dev_FileLoadBegin
        RemoveHandler DeviceCollection.FileLoadProgressed, AddressOf _devs_dev_FileLoadProgressed
        RemoveHandler DeviceCollection.FileLoadCompleted, AddressOf _devs_dev_FileLoadCompleted
        RemoveHandler DeviceCollection.FileStreamLoadBegin, AddressOf _devs_dev_FileStreamLoadBegin
        RemoveHandler DeviceCollection.FileStreamLoading, AddressOf _devs_dev_FileStreamLoading
        RemoveHandler DeviceCollection.FileSaveBegin, AddressOf _devs_dev_FileSaveBegin
        RemoveHandler DeviceCollection.FileSaveCompleted, AddressOf _devs_dev_FileSaveCompleted
        RemoveHandler DeviceCollection.FileStreamSaveBegin, AddressOf _devs_dev_FileStreamSaveBegin
        RemoveHandler DeviceCollection.FileStreamSaving, AddressOf _devs_dev_FileStreamSaving
        RemoveHandler DeviceCollection.DeviceCollectionCreated, AddressOf _devs_DeviceCollectionCreated


        RemoveHandler Device.FileSaveBeforeLoadingRequired, AddressOf _devs_dev_FileSaveBeforeLoadingRequired
        RemoveHandler Device.FileLoadBegin, AddressOf _devs_dev_FileLoadBegin
        RemoveHandler Device.FileLoadProgressed, AddressOf _devs_dev_FileLoadProgressed
        RemoveHandler Device.FileLoadCompleted, AddressOf _devs_dev_FileLoadCompleted
        RemoveHandler Device.FileStreamLoadBegin, AddressOf _devs_dev_FileStreamLoadBegin
        RemoveHandler Device.FileStreamLoading, AddressOf _devs_dev_FileStreamLoading
        RemoveHandler Device.FileSaveBegin, AddressOf _devs_dev_FileSaveBegin
        RemoveHandler Device.FileSaveCompleted, AddressOf _devs_dev_FileSaveCompleted
        RemoveHandler Device.FileStreamSaveBegin, AddressOf _devs_dev_FileStreamSaveBegin
        RemoveHandler Device.FileStreamSaving, AddressOf _devs_dev_FileStreamSaving
        RemoveHandler Device.DeviceCreated, AddressOf _dev_DeviceCreated
    End Sub
    ''' <summary>
    ''' The load-side handlers drop their event while the collection has a cancel of its load
    ''' pending, so tools stop processing a load being abandoned; the save-side handlers below have
    ''' no such check.
    ''' </summary>
    Protected Overridable Sub _devs_dev_FileSaveBeforeLoadingRequired(sender As Object, e As FileSaveBeforeLoadingRequiredEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileSaveBeforeLoadingRequired, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileLoadBegin(sender As Object, e As FileLoadBeginEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileLoadBegin, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileLoadProgressed(sender As Object, e As FileLoadProgressedEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileLoadProgressed, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileLoadCompleted(sender As Object, e As FileLoadCompletedEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileLoadCompleted, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileStreamLoadBegin(sender As Object, e As FileStreamLoadBeginEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileStreamLoadBegin, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileStreamLoading(sender As Object, e As FileStreamLoadingEventArgs)
        If DeviceCollection.CancelLoadFromFilePending Then
            Exit Sub
        End If
        Me.RaisePresentedObjectEvent(EventName.FileStreamLoading, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileSaveBegin(sender As Object, e As FileSaveBeginEventArgs)
        Me.RaisePresentedObjectEvent(EventName.FileSaveBegin, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileSaveCompleted(sender As Object, e As FileSaveCompletedEventArgs)
        Me.RaisePresentedObjectEvent(EventName.FileSaveCompleted, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileStreamSaveBegin(sender As Object, e As FileStreamSaveBeginEventArgs)
        Me.RaisePresentedObjectEvent(EventName.FileStreamSaveBegin, e)
    End Sub
    Protected Overridable Sub _devs_dev_FileStreamSaving(sender As Object, e As FileStreamSavingEventArgs)
        Me.RaisePresentedObjectEvent(EventName.FileStreamSaving, e)
    End Sub
    ''' <summary>
    ''' The creation events are not in EventRaising's list of file events, so unlike the file events
    ''' they pass through every gate there.
    ''' </summary>
    Protected Overridable Sub _devs_DeviceCollectionCreated(sender As Object, e As DeviceCollectionCreatedEventArgs)
        Me.RaisePresentedObjectEvent(EventName.DeviceCollectionCreated, e)
    End Sub
    Protected Overridable Sub _dev_DeviceCreated(sender As Object, e As DeviceCreatedEventArgs)
        Me.RaisePresentedObjectEvent(EventName.DeviceCreated, e)
    End Sub
    ''' <summary>
    ''' Disposes the object currently presented without clearing PresentedObject; the cast assumes
    ''' it implements the devices' IDisposable.
    ''' </summary>
    Public Sub DisposeOldPresentedObject()
        If PresentedObject IsNot Nothing Then
            CType(PresentedObject, DALDATOR.Devices.Interfaces.IDisposable).Dispose()
        End If
    End Sub
    ''' <summary>
    ''' The target is chosen in the same order as SaveFileName, and an empty file name falls back to
    ''' that target's own SaveFileName. Nothing happens when nothing is presented.
    ''' </summary>
    Public Sub SaveToFile(Optional file As String = "")
        If PresentedObject Is Nothing Then
            Exit Sub
        End If
        If PresentedDeviceCollection IsNot Nothing Then
            If String.IsNullOrEmpty(file) Then
                PresentedDeviceCollection.SaveToFile(PresentedDeviceCollection.SaveFileName)
            Else
                PresentedDeviceCollection.SaveToFile(file)
            End If
        ElseIf DeviceCollection IsNot Nothing Then
            If String.IsNullOrEmpty(file) Then
                DeviceCollection.SaveToFile(DeviceCollection.SaveFileName)
            Else
                DeviceCollection.SaveToFile(file)
            End If
        ElseIf PresentedDevice IsNot Nothing Then
            If String.IsNullOrEmpty(file) Then
                PresentedDevice.SaveToFile(PresentedDevice.SaveFileName)
            Else
                PresentedDevice.SaveToFile(file)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles this presentation's own event, so each tool's settings travel in the presented
    ''' object's file stream. A parent with an empty Name is skipped, and its settings are neither
    ''' written to nor read from the stream.
    ''' </summary>
    Private Sub DevicePresentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles Me.SourceObjectRaisingEvent
        If Parent.Name = "" Then
            Exit Sub
        End If
        Select Case e.EventName
            Case EventName.FileSaveCompleted, EventName.FileSaveBeforeLoadingRequired
                Exit Sub
            ' Save begin and load begin reset the __streamed flag that DevicePresentationSettings
            ' shares across instances, ready for the new operation.
            Case EventName.FileSaveBegin, EventName.FileLoadBegin
                DALDATOR.Devices.Forms.Settings.DevicePresentationSettings.__streamed = False
            Case EventName.FileStreamLoadBegin
                ToolSettings.LoadBeginFromStream(e.e)
            Case EventName.FileStreamLoading
                ToolSettings.LoadFromStream(e.e)
            ' Both the stream-save begin and each later saving step write through
            ' ToolSettings.SaveToStream with the arguments of that event.
            Case EventName.FileStreamSaveBegin
                ToolSettings.SaveToStream(e.e)
            Case EventName.FileStreamSaving
                ToolSettings.SaveToStream(e.e)
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' These four methods push stream events into the pipeline directly. Being file events, they
    ''' skip EventRaising's gates and reach ToolSettings through
    ''' DevicePresentation_SourceObjectRaisingEvent, provided the parent has a Name.
    ''' </summary>
    Public Overridable Sub LoadBeginFromStream(e As FileStreamLoadBeginEventArgs)
        RaisePresentedObjectEvent(EventName.FileStreamLoadBegin, e)
    End Sub
    Public Overridable Sub LoadFromStream(e As FileStreamLoadingEventArgs)
        RaisePresentedObjectEvent(EventName.FileStreamLoading, e)
    End Sub
    Public Overridable Sub SaveBeginToStream(e As FileStreamSaveBeginEventArgs)
        RaisePresentedObjectEvent(EventName.FileStreamSaveBegin, e)
    End Sub
    Public Overridable Sub SaveToStream(e As FileStreamSaveEventArgs)
        RaisePresentedObjectEvent(EventName.FileStreamSaving, e)
    End Sub
    ''' <summary>
    ''' The discover settings kept in the application's form settings; ToolSettings falls back to
    ''' them until a settings object has been assigned.
    ''' </summary>
    Public Overridable ReadOnly Property ToolDiscoverSettings As DevicePresentationSettings
        Get
            Return DALDATOR.MySettings.DllFormSettings.DiscoverSettings
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the assigned settings object. With none assigned it returns the discover
    ''' settings, unless one was assigned earlier, in which case it returns Nothing.
    ''' </summary>
    Public Overridable Property ToolSettings As DevicePresentationSettings
        Get
            If _toolsettings Is Nothing Then
                If _specified_settings_object_type Then
                    Return Nothing
                End If
                Return ToolDiscoverSettings
            End If
            ' Every read stamps the back-reference, so a settings object handed between
            ' presentations points at the one that read it last.
            _toolsettings.__presentation = Me
            Return _toolsettings
        End Get
        Set(value As DevicePresentationSettings)
            ' A real replacement raises ToolSettingsChanged directly and an UpdatePresentation
            ' with reason SettingsChanged through the pipeline. Once any non-Nothing settings
            ' object is assigned the fallback is off for good, so a later Nothing stays Nothing.
            If _toolsettings IsNot value Then
                Me._toolsettings = value
                Me.ToolSettings_SetParent()

                If value IsNot Nothing Then
                    _specified_settings_object_type = True
                End If
                RaiseEvent ToolSettingsChanged(Me, New ToolSettingsChangedEventArgs(value))
                RaiseSettingsChanged(New ToolSettingsChangedEventArgs(value))
            End If
        End Set
    End Property
    ''' <summary>
    ''' WithEvents, so SettingChanged on whichever settings object is current reaches
    ''' _toolsettings_SettingChanged; assigning a new object rehooks it.
    ''' </summary>
    Private WithEvents _toolsettings As DevicePresentationSettings
    Private _specified_settings_object_type As Boolean = False
    Friend Sub ToolSettings_SetParent(Optional toolnumb As Integer = 1)

        If ToolSettings IsNot Nothing Then
            ToolSettings.Parent = Parent
        End If
    End Sub
    Public Overridable Property IsContainerTool As Boolean
        Get
            Return _iscontainertool
        End Get
        Set(value As Boolean)
            _iscontainertool = value
        End Set
    End Property
    Friend _iscontainertool As Boolean
    ''' <summary>
    ''' When set, Helper_FocusParent focuses this control instead of Parent; Dispose clears it.
    ''' </summary>
    Public Property ParentParentTool As Control
        Get
            Return _parentparenttool
        End Get
        Set(value As Control)
            _parentparenttool = value
        End Set
    End Property
    Friend _parentparenttool As Control
    ''' <summary>
    ''' Shared by every presentation: EventRaising adds one for each event it passes on, and
    ''' EventRaised takes one away.
    ''' </summary>
    Friend Shared RaiseEventCounter As Integer
    Protected Overridable Sub _presented_devices_py_EventRaising(sender As Object, e As RaiseEventArgs) Handles _presenteddevs.EventRaising, _presentedpy.EventRaising
        ' The ten file events skip every gate below, so settings streaming and load progress reach
        ' the tools even when the parent is hidden, has no window yet, or this presentation is
        ' being disposed. Every other event must pass the checks in order.
        Select Case e.EventName
            Case EventName.FileLoadBegin
            Case EventName.FileLoadProgressed
            Case EventName.FileLoadCompleted
            Case EventName.FileStreamLoadBegin
            Case EventName.FileStreamLoading
            Case EventName.FileSaveBegin
            Case EventName.FileSaveCompleted
            Case EventName.FileStreamSaveBegin
            Case EventName.FileStreamSaving
            Case EventName.FileSaveBeforeLoadingRequired
            Case Else

                ' Disposal of this presentation, or of the presented object when it reports
                ' disposal, ends the event here.
                If Me.IsDisposed OrElse Me.IsDisposing Then
                    Exit Sub
                End If

                If TypeOf PresentedObject Is DALDATOR.Devices.Interfaces.IDisposable Then
                    Dim d As DALDATOR.Devices.Interfaces.IDisposable = PresentedObject
                    If d.IsDisposed OrElse d.IsDisposing Then
                        Exit Sub
                    End If
                End If

                If Parent Is Nothing OrElse Parent.IsDisposed OrElse Parent.Disposing Then
                    Exit Sub
                End If

                ' With no parent window, IsHandleCreatedEx has queued the event or dropped it as a
                ' duplicate; a queued one comes back through _parent_HandleCreated.
                If Not Me.IsHandleCreatedEx(e) Then
                    Me.SetParentVisibleFalse()
                    Exit Sub
                End If

                ' With nothing presented, a SetVisible answer of False ends the event; no answer
                ' lets it through.
                If PresentedObject Is Nothing Then
                    If Me.SetParentVisibleByIsVisibleEvent(e) = False Then
                        Exit Sub
                    End If
                End If

                If AnotherReasonIngoreUpdate Then
                    SetParentVisibleFalse()
                    Exit Sub
                End If

                ' An UpdatePresentation asks SetVisible again and stops on a False answer; other
                ' events are only offered to SetVisible after they have been raised.
                If e.EventName = EventName.UpdatePresentation Then
                    If SetParentVisibleByIsVisibleEvent(e) = False Then
                        Exit Sub
                    End If
                End If

        End Select
        Try
            ' Busy stays True while the tools handle the event, so RaisePresentedObjectEvent calls
            ' made from inside their handlers drop the filtered names. The Finally resets it to
            ' False, not to its earlier value.
            _busysourceobjectraisingevent = True
            DevicePresentation.RaiseEventCounter = DevicePresentation.RaiseEventCounter + 1
            RaiseEvent SourceObjectRaisingEvent(e)
            RaiseEvent __sourceobjectraisingEvent(e)
            ' After the handlers ran, SetVisible handlers can show or hide the parent in response
            ' to this event.
            SetParentVisibleByIsVisibleEvent(e)
        Catch ex As Exception
            ' A failing handler is reported through HandleException only while this presentation
            ' and its parent are both alive. With no parent, or a disposing one, a debugger line
            ' is written instead, and a disposing presentation swallows the exception.
            If Not MyClass.IsDisposing AndAlso Not MyClass.IsDisposed Then
                If Parent Is Nothing Then
                    DllApiDebugger.WriteLine(5, "")
                    DllApiDebugger.WriteLine(5, "Parent for {0} is null !!!", Me.GetType.Name)
                ElseIf Parent.Disposing OrElse Parent.IsDisposed Then
                    DllApiDebugger.WriteLine(5, "")
                    DllApiDebugger.WriteLine(5, "Parent for {0} is disposing !!!", Me.GetType.Name)
                Else
                    HandleException(ex)
                End If
            End If
        Finally
            _busysourceobjectraisingevent = False
        End Try
    End Sub
    ''' <summary>
    ''' Invoke runs this same method on the parent's thread and waits, so the _bbackcolor written
    ''' there is what the calling thread returns. The result compares c with the colour this helper
    ''' last applied, not with Parent.BackColor. Example: calling with Red twice gives True, then
    ''' False.
    ''' </summary>
    Public Function Helper_SetParentBackColor(c As System.Drawing.Color) As Boolean
        If Parent Is Nothing Then
            Return False
        End If
        If Parent.InvokeRequired Then
            Parent.Invoke(New WaitCallback(AddressOf Helper_SetParentBackColor), c)
        Else
            If _backcolor <> c Then
                _backcolor = c
                Parent.BackColor = c
                _bbackcolor = True
            Else
                _bbackcolor = False
            End If
        End If
        Return _bbackcolor
    End Function
    ''' <summary>
    ''' When the parent already shows c, nothing is done and the flag from the last change is
    ''' returned unchanged. Otherwise it marshals like Helper_SetParentBackColor and compares c with
    ''' the remembered _forecolor.
    ''' </summary>
    Public Function Helper_SetParentForeColor(c As System.Drawing.Color) As Boolean
        If Parent Is Nothing Then
            Return False
        End If
        If Parent.ForeColor <> c Then
            If Parent.InvokeRequired Then
                Parent.Invoke(New WaitCallback(AddressOf Helper_SetParentForeColor), c)
            Else
                If _forecolor <> c Then
                    _forecolor = c
                    Parent.ForeColor = c
                    _bforecolor = True
                Else
                    _bforecolor = False
                End If
            End If
        End If
        Return _bforecolor
    End Function
    ''' <summary>
    ''' Color.Empty differs from every named colour, so the first Helper_SetParentBackColor call
    ''' with a named colour always applies it and returns True.
    ''' </summary>
    Private _backcolor As Color = Color.Empty
    Private _bbackcolor As Boolean
    Private _forecolor As Color = Color.Empty
    Private _bforecolor As Boolean
    Private Sub _parent_GotFocus(sender As Object, e As EventArgs) Handles _parent.GotFocus
    End Sub
    Private Sub _parent_LostFocus(sender As Object, e As EventArgs) Handles _parent.LostFocus
    End Sub
    ''' <summary>
    ''' Clicking the parent selects this presentation's source object in the collection.
    ''' </summary>
    Private Sub _parent_MouseClick(sender As Object, e As MouseEventArgs) Handles _parent.MouseClick
        Focus()
    End Sub
    ''' <summary>
    ''' For a presented Py this makes the Py the collection's selected source object; for a
    ''' presented collection it writes the current selection back unchanged.
    ''' </summary>
    Public Overridable Sub Focus()
        If Me.DeviceCollection IsNot Nothing Then
            Me.DeviceCollection.SelectedSourceObject = PresentedSourceObject
        End If
    End Sub
    ''' <summary>
    ''' Marshals to the parent's thread, prefers ParentParentTool over Parent, and leaves an already
    ''' focused control alone.
    ''' </summary>
    Public Sub Helper_FocusParent()
        If Parent Is Nothing Then Exit Sub
        If Parent.InvokeRequired Then
            Parent.Invoke(New ThreadStart(AddressOf Helper_FocusParent))
        ElseIf ParentParentTool Is Nothing Then
            If Not Parent.Focused Then
                Parent.Focus()
            End If
        Else
            If Not ParentParentTool.Focused Then
                ParentParentTool.Focus()
            End If
        End If
    End Sub
    Public Overridable ReadOnly Property IsDeviceParameterPresentation As Boolean
        Get
            Return TypeOf Me Is DeviceParameterPresentation
        End Get
    End Property
    Public Overridable ReadOnly Property ToDeviceParameterPresentation As DeviceParameterPresentation
        Get
            If IsDeviceParameterPresentation Then
                Return Me
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Acts only on a ReadParameterCompleted that carries a parameter header. With
    ''' showpresentedinfo the text is "source: parameter_PROPERTY = value": source S, parameter P,
    ''' property X and value 5 give "S: P_X = 5". Without it the text is just the value. With DAQ on
    ''' in the settings " ..." is appended, and the string overload sets the text on the parent's
    ''' thread.
    ''' </summary>
    Public Overridable Sub Helper_SetParentText(e As RaiseEventArgs, presentedparameter As String, presentedparameterproperty As Parameter.Parameter.ParameterProperty, newvalue As String, toolsettings_showpresentedinfo As Boolean)
        If e.EventName <> EventName.ReadParameterCompleted Then
            Exit Sub
        End If
        Dim rargs As ReadParameterCompletedEventArgs = e.e
        If rargs.ParameterHeader Is Nothing Then
            Exit Sub
        Else
            Dim str As String
            If toolsettings_showpresentedinfo Then
                str = String.Format("{0}: {1}_{2} = {3}", rargs.SourceObject.ToString, presentedparameter, presentedparameterproperty.ToString.ToUpper, rargs.ParameterReadValue)
            Else
                str = rargs.ParameterReadValue
            End If
            If ToolSettings.[To].ToDeviceParameterSettings.DAQ Then
                str = String.Format("{0} ...", str)
            End If
            Helper_SetParentText(str)
        End If
    End Sub
    ''' <summary>
    ''' Takes the parameter and property from the tool and Masked from the settings, then queues the
    ''' read; the answer returns as a ReadParameterCompleted event.
    ''' </summary>
    Public Overridable Sub Helper_QueueReadParameterProperty(tool As IDeviceParameterPresentationTool, e As RaiseEventArgs)
        Helper_QueueReadParameterProperty(e, tool.PresentedParameter, tool.PresentedParameterProperty, ToolSettings.[To].ToDeviceParameterSettings.Masked, Nothing)
    End Sub
    ''' <summary>
    ''' An UpdatePresentation shows "..." until the read completes. masked selects
    ''' ReadParameterProperty, otherwise ReadParameterPropertyUnmasked, on the presented source
    ''' object's task queue.
    ''' </summary>
    Public Overridable Sub Helper_QueueReadParameterProperty(e As RaiseEventArgs, presentedparameter As String, presentedparameterproperty As Parameter.Parameter.ParameterProperty, masked As Boolean, newvalue As String)
        If e.EventName = EventName.UpdatePresentation Then
            Helper_SetParentText("...")
        End If
        If masked Then
            PresentedSourceObject.QueueParameterTask(DoEventQueueType.ReadParameterProperty, presentedparameter, presentedparameterproperty, newvalue, Nothing)
        Else
            PresentedSourceObject.QueueParameterTask(DoEventQueueType.ReadParameterPropertyUnmasked, presentedparameter, presentedparameterproperty, newvalue, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Highlights the tool when its source object is the collection's selection and its parameter
    ''' is the selected parameter name. A header with SelectedNumber 0 gives the header's fore
    ''' colour on transparent, any other number white on the header's BackLigthColor. The parent is
    ''' focused only when that back colour actually changed. Otherwise the tool shows the header's
    ''' fore colour on white.
    ''' </summary>
    Public Overridable Sub Helper_SetParentForeBackColor(e As RaiseEventArgs, presentedparameter As String)
        If e.EventName <> EventName.ReadParameterCompleted Then
            Exit Sub
        End If
        Dim rargs As ReadParameterCompletedEventArgs = e.e
        If rargs.ParameterHeader Is Nothing Then
            Exit Sub
        End If

        If DeviceCollection.SelectedSourceObject(False) Is rargs.SourceObject AndAlso DeviceCollection.SelectedParameterName = presentedparameter Then
            Dim forecolor As Color
            Dim backcolor As Color
            If rargs.ParameterHeader.SelectedNumber = 0 Then
                forecolor = rargs.ParameterHeader.ForeColor
                backcolor = Color.Transparent
            Else
                forecolor = Color.White
                backcolor = rargs.ParameterHeader.BackLigthColor
            End If
            Helper_SetParentForeColor(forecolor)
            If Helper_SetParentBackColor(backcolor) Then
                Helper_FocusParent()
            End If
        Else
            Helper_SetParentForeColor(rargs.ParameterHeader.ForeColor)
            Helper_SetParentBackColor(Color.White)
        End If
    End Sub
    ''' <summary>
    ''' The value part is chosen in priority order: a running discovery gives "WAIT ...", then an
    ''' unsupported parameter, then a required read, then the stored value. The description is added
    ''' on a new line only when it differs from FullName ignoring case; FullName "Temp" with
    ''' Description "temp" stays one line.
    ''' </summary>
    Public Function Helper_GetToolTipParameterNameValueText(padata As ParameterData) As String
        Dim ParameterData As ParameterData = padata
        Dim strvalue As String
        If DiscoverRunning Then
            strvalue = "WAIT ..."
        ElseIf Not ParameterData.Supported Then
            strvalue = "<not supported>"
        ElseIf ParameterData.PresentParameterRequired Then
            strvalue = "<ReadParameter required>"
        Else
            strvalue = ParameterData.Value
        End If
        Dim str = String.Format("{0} = {1}", ParameterData.FullName, strvalue)
        If ParameterData.FullName.ToLower <> ParameterData.Description.ToLower Then
            str &= String.Format("  {0}({1})", vbNewLine, ParameterData.Description)
        End If
        Return str
    End Function
    Public Function Helper_GetToolTipParameterMinMaxText(e As PresentingDataEventArgs) As String
        Return e.ParameterData.RangeText
    End Function
    ''' <summary>
    ''' These identity tests are True only when the sender is the very object presented, not merely
    ''' an equal one.
    ''' </summary>
    Public Overridable Function Helper_eValidForPresentedDeviceCollection(sender As Object, e As RaiseEventArgs) As Boolean
        If sender Is PresentedDeviceCollection Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Overridable Function Helper_eValidPresentedSourceObject(sender As Object, e As RaiseEventArgs) As Boolean
        If sender Is PresentedSourceObject Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' False while IsVisible is False. An event carrying a source object passes only for this
    ''' presentation's source object, an UpdatePresentation always passes, and anything else fails.
    ''' </summary>
    Public Overridable Function Helper_eValidForMyPresentedSourceObject(e As RaiseEventArgs) As Boolean
        If Not Me.IsVisible Then
            Return False
        ElseIf TypeOf e.e Is SourceObjectEventArgs Then
            If CType(e.e, SourceObjectEventArgs).SourceObject Is PresentedSourceObject Then
                Return True
            Else
                Return False
            End If
        ElseIf TypeOf e.e Is UpdatePresentationEventArgs Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Events that name no parameter pass, and named ones pass only for presentedparameter. A
    ''' ReadParameterCompleted also needs the same property, a header and a matching masked flag.
    ''' Right after a setting change one mismatch of the flag is let through, clearing
    ''' ToolSettings._settingchanged so the next mismatch fails.
    ''' </summary>
    Public Overridable Function Helper_eValidForMyPresentedParameter(e As RaiseEventArgs, presentedparameter As String, presentedparameterprop As Parameter.Parameter.ParameterProperty, masked As Boolean) As Boolean
        If TypeOf e.e Is ParameterNameEventArgs Then
            If CType(e.e, ParameterNameEventArgs).ParameterName = presentedparameter Then
                Dim ret As Boolean = True
                If TypeOf e.e Is ReadParameterCompletedEventArgs Then
                    Dim ee As ReadParameterCompletedEventArgs = e.e
                    If ee.ParameterProperty <> presentedparameterprop Then
                        ret = False
                    ElseIf ee.ParameterHeader Is Nothing Then
                        ret = False
                    ElseIf masked <> ee.ParameterReadValueMasked Then
                        If ToolSettings._settingchanged Then
                            ToolSettings._settingchanged = False
                            'ignore the check
                        Else
                            ret = False
                        End If
                    Else
                    End If
                End If
                Return ret
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Child tools are rebound to the new object before the update is raised, so their handlers
    ''' already see the new PresentedObject.
    ''' </summary>
    Public Overridable Sub RaisePresentedObjectChanged()
        BindControls(Parent)
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.PresentedObjectChanged)
    End Sub
    ''' <summary>
    ''' Each of these wraps an UpdatePresentation whose reason argument tells the tool handlers what
    ''' changed.
    ''' </summary>
    Public Overridable Sub RaisePresentedParameterChanged()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.PresentedParameterChanged)
    End Sub
    Public Overridable Sub RaisePresentedSourceObjectChanged()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.SourceObjectChanged)
    End Sub
    Protected Friend Overridable Sub PerformParentChanged()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.ParentChanged)
    End Sub
    Public Overridable Sub RaisePresentationChanged()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.PresentationChanged)
    End Sub
    Public Overridable Sub RaiseParentHandleCreated()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.ParentHandleCreated)
    End Sub
    Public Overridable Sub RaiseSettingChanged(e As DevicePresentationSettingChangedEventArgs)
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.SettingChanged.Sete(e))
    End Sub
    Public Overridable Sub RaiseSettingsChanged(e As ToolSettingsChangedEventArgs)
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.SettingsChanged.Sete(e))
    End Sub
    Public Overridable Sub RaisePresentedParameterPropertyChanged()
        RaisePresentedObjectEvent(EventName.UpdatePresentation, UpdatePresentationEventArgs.PresentedParameterPropertyChanged)
    End Sub
    Public Overridable Sub RaisePresentedObjectEvent(eventname As EventName, e As EventArgs)
        RaisePresentedObjectEvent(New RaiseEventArgs(eventname, e))
    End Sub
    ''' <summary>
    ''' Entry point for events that do not come from the presented object itself. While
    ''' BusySourceObjectRaisingEvent is True, anything that is not a RaiseEventArgs is dropped, as
    ''' are the names matched below: the literal values 30 to 34, 64 and 65, and
    ''' ReadParameterCompleted. Every other name is raised even re-entrantly.
    ''' </summary>
    Public Overridable Sub RaisePresentedObjectEvent(e As EventArgs)
        If Me.BusySourceObjectRaisingEvent Then
            If Not TypeOf e Is RaiseEventArgs Then
                Exit Sub
            End If
            Dim n As RaiseEventArgs = CType(e, RaiseEventArgs)
            Select Case n.EventName
                Case 30 To 34,
                     EventName.ReadParameterCompleted,
                     64, 65
                    Exit Sub
                Case Else

            End Select
        End If
        ' The sender is the presented Py when there is one, otherwise the presented collection,
        ' otherwise Nothing; the PresentedObject setter clears one field whenever it sets the
        ' other.
        Dim pyobj = Nothing
        If _presenteddevs IsNot Nothing Then
            pyobj = _presenteddevs
        End If
        If _presentedpy IsNot Nothing Then
            pyobj = _presentedpy
        End If
        ' Both halves run directly and unconditionally, mirroring the presented object's
        ' EventRaising and EventRaised pair, so the counter decrement in EventRaised happens even
        ' when EventRaising stopped at a gate.
        _presented_devices_py_EventRaising(pyobj, e)
        _presented_devices_py_EventRaised(pyobj, e)
    End Sub
    Public Overridable Property PresentedObject As Object
        Get
            If _presenteddevs IsNot Nothing Then
                Return _presenteddevs
            Else
                Return _presentedpy
            End If
        End Get
        Set(value As Object)
            ' Accepts only a DeviceCollection, a Py or Nothing; any other type throws
            ' UnknownImplementedSourceObjectTypeException. Each accepted change clears the other
            ' field, then rebinds child tools and raises UpdatePresentation with reason
            ' PresentedObjectChanged.
            If PresentedObject IsNot value Then
                If TypeOf value Is DeviceCollection Then
                    If _presenteddevs IsNot value Then
                        _presenteddevs = value
                        _presentedpy = Nothing
                        RaisePresentedObjectChanged()
                    End If
                    Exit Property
                End If
                If TypeOf value Is Py Then
                    If _presentedpy IsNot value Then
                        _presenteddevs = Nothing
                        _presentedpy = value

                        ' A Py whose collection has nothing selected becomes that collection's
                        ' selection, so tools following the collection show it at once; an
                        ' existing selection is left alone.
                        If _presentedpy.DeviceCollection IsNot Nothing AndAlso _presentedpy.DeviceCollection.SelectedSourceObject Is Nothing Then
                            _presentedpy.DeviceCollection.SelectedSourceObject = value
                        End If

                        RaisePresentedObjectChanged()
                    End If
                    Exit Property
                End If
                If value Is Nothing Then
                    If Me.PresentedObject Is Nothing Then
                        Exit Property
                    Else
                        _presenteddevs = Nothing
                        _presentedpy = Nothing
                        RaisePresentedObjectChanged()
                    End If
                    Exit Property
                End If
                Throw New UnknownImplementedSourceObjectTypeException(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' WithEvents: the EventRaising, EventRaised, UnhandledException and
    ''' SelectedSourceObjectChanged handlers follow whichever object is presented, and clearing a
    ''' field unhooks them.
    ''' </summary>
    Friend WithEvents _presenteddevs As DeviceCollection
    Friend WithEvents _presentedpy As Py
    Protected Friend Overridable Sub BindControls(parent_1 As Control)
        If parent_1 Is Nothing Then Exit Sub
        BindControls(parent_1, parent_1.Controls)
    End Sub
    Protected Friend Overridable Sub BindControls(parent_1 As Control, collection As Control.ControlCollection)
        If parent_1 Is Nothing Then Exit Sub
        ' Combines the parent's own DesignMode report with the climb through ancestors for a
        ' designer site; in design mode no binding happens.
        If Me.DesignMode(DesignMode) Then
            'dont do this in design mode
            Exit Sub
        End If
        Try
            For Each ctr As Control In collection
                If TypeOf ctr Is IDevicePresentationTool Then
                    Dim dp As IDevicePresentationTool = ctr
                    ' Tools already presenting a Py keep it, so a form can mix tools fixed on one
                    ' Py with tools that follow this presentation; every other tool, at any
                    ' nesting depth, receives this PresentedObject.
                    If Not TypeOf dp.PresentedObject Is Py Then
                        dp.PresentedObject = PresentedObject
                    End If
                End If
                BindControls(parent_1, ctr.Controls)
            Next
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
    Public Overridable Property PresentedDeviceCollection As DeviceCollection
        Get
            Return _presenteddevs
        End Get
        Set(value As DeviceCollection)
            PresentedObject = value
        End Set
    End Property
    ''' <summary>
    ''' The collection behind whatever is presented: the presented collection itself, a Py's
    ''' collection, or Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property DeviceCollection As DeviceCollection
        Get
            If _presenteddevs IsNot Nothing Then
                Return _presenteddevs
            ElseIf _presentedpy IsNot Nothing Then
                Return _presentedpy.DeviceCollection
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' With a collection presented, the source object is the collection's selection and assigning
    ''' it changes that selection. With a Py presented, assigning a different Py replaces the
    ''' presented object.
    ''' </summary>
    Public Overridable Property PresentedSourceObject As Py
        Get
            If _presenteddevs IsNot Nothing Then
                Return _presenteddevs.SelectedSourceObject
            Else
                Return _presentedpy
            End If
        End Get
        Set(value As Py)
            If PresentedSourceObject IsNot value Then

                If _presenteddevs IsNot Nothing Then
                    Me._presenteddevs.SelectedSourceObject = value
                Else
                    Me.PresentedObject = value
                End If
            End If
        End Set
    End Property
    Private Sub _devices_SelectedSourceObjectChanged(sender As Object, e As SelectedSourceObjectChangedEventArgs) Handles _presenteddevs.SelectedSourceObjectChanged
    End Sub
    ''' <summary>
    ''' This and PresentedSensor are typed views of PresentedSourceObject: Nothing when the source
    ''' object is of another type, and assignment goes through PresentedSourceObject.
    ''' </summary>
    Public Overridable Property PresentedDevice As Device
        Get
            If TypeOf PresentedSourceObject Is Device Then
                Return PresentedSourceObject
            Else
                Return Nothing
            End If
        End Get
        Set(value As Device)
            PresentedSourceObject = value
        End Set
    End Property
    Public ReadOnly Property PresentedObjectIsPy As Boolean
        Get
            Return TypeOf PresentedObject Is Py
        End Get
    End Property
    Public ReadOnly Property PresentedObjectIsDeviceCollection As Boolean
        Get
            Return TypeOf PresentedObject Is DeviceCollection
        End Get
    End Property
    Public Overridable Property PresentedSensor As Sensor
        Get
            If TypeOf PresentedSourceObject Is Sensor Then
                Return PresentedSourceObject
            Else
                Return Nothing
            End If
        End Get
        Set(value As Sensor)
            PresentedSourceObject = value
        End Set
    End Property
    ''' <summary>
    ''' Only a parent implementing IDeviceDesignModeProperty can report design mode here, and a
    ''' throwing getter counts as False; DesignMode(Boolean) below adds the designer-site climb.
    ''' </summary>
    Public ReadOnly Property DesignMode As Boolean
        Get
            If TypeOf Parent Is IDeviceDesignModeProperty Then
                Try
                    Return CType(Parent, IDeviceDesignModeProperty).DesignMode
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' True if Parent or any control above it is sited in a designer; otherwise returns the value
    ''' passed in.
    ''' </summary>
    ''' <summary>
    ''' The tools ask Presentation(DesignMode) for their design mode.
    ''' </summary>
    Default Public ReadOnly Property Item(Me_DesignMode As Boolean) As Boolean
        Get
            Return DesignMode(Me_DesignMode)
        End Get
    End Property
    ''' <summary>
    ''' Walks up from Parent through every ancestor, and any site in design mode gives True; only
    ''' when none is found is the argument returned. So a tool without a site of its own is still
    ''' caught by a sited container above it.
    ''' </summary>
    Public ReadOnly Property DesignMode(Me_DesignMode As Boolean) As Boolean
        Get
            Dim p As Control = Parent
            Do While p IsNot Nothing
                If p.Site IsNot Nothing Then
                    If p.Site.DesignMode Then
                        Return True
                    End If
                End If
                p = p.Parent
            Loop
            Return Me_DesignMode
        End Get
    End Property
    ''' <summary>
    ''' Nothing for events whose arguments carry no source object.
    ''' </summary>
    Public Function GetSourceObjectFromRaisedEvent(e As RaiseEventArgs) As Object
        If TypeOf e.e Is SourceObjectEventArgs Then
            Return CType(e.e, SourceObjectEventArgs).SourceObject
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Invoke re-enters this method on the parent's thread. The text changes only when the parent's
    ''' text differs, and then only when it also differs from the last text set here.
    ''' </summary>
    Public Sub Helper_SetParentText(s As String)
        If Me.Parent Is Nothing Then
            Exit Sub
        End If
        If Parent.Text <> s Then
            If Parent.InvokeRequired Then
                Parent.Invoke(New WaitCallback(AddressOf Helper_SetParentText), s)
            ElseIf _text <> s Then
                _text = s
                Parent.Text = s
            End If
        End If
    End Sub
    Private _text As String
    ''' <summary>
    ''' Every event counts as valid except an UpdatePresentation caused by a change of
    ''' bKeepPortOpened, which concerns only port handling.
    ''' </summary>
    Public Overridable Function Helper_eValidForChangedSettings(e As RaiseEventArgs) As Boolean
        Select Case e.EventName
            Case EventName.UpdatePresentation
                Dim ee = CType(e.e, UpdatePresentationEventArgs)
                Select Case ee.Reason
                    Case UpdatePresentationReason.SettingChanged
                        Dim s As DevicePresentationSettingChangedEventArgs = ee.e
                        Select Case s.SettingName
                            Case SettingName.bKeepPortOpened
                                'nothing to change here - its a property for open port opertions ...
                                Return False
                            Case Else
                                Return True
                        End Select
                End Select
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Collects, depth-first in Controls order, the ToolSettings of every IDevicePresentationTool
    ''' below tool, tool itself excluded, whose settings are a T_settings. Tools without a
    ''' presentation or settings are skipped, and Nothing or a control without children gives an
    ''' empty array.
    ''' </summary>
    Public Overridable Function Helper_GetSubSettings(Of T_settings)(tool As Control) As T_settings()
        Dim li As New List(Of T_settings)
        Try
            Helper_GetSubSettings_2(Of T_settings)(tool, li)
            Helper_GetSubSettings = li.ToArray
        Finally
            li = Nothing
        End Try
    End Function
    Private Sub Helper_GetSubSettings_2(Of T_settings) _
        (ByVal tool As Control,
         ByRef li As List(Of T_settings))
        If tool Is Nothing Then
            Exit Sub
        End If
        If tool.Controls.Count = 0 Then
            Exit Sub
        End If
        For Each ctr As Control In tool.Controls
            If TypeOf ctr Is IDevicePresentationTool Then
                Dim pt As IDevicePresentationTool = ctr
                If pt.Presentation IsNot Nothing Then
                    If pt.Presentation.ToolSettings IsNot Nothing Then
                        If TypeOf pt.Presentation.ToolSettings Is T_settings Then
                            li.Add(DirectCast(CObj(pt.Presentation.ToolSettings), T_settings))
                        End If
                    End If
                End If
            End If
            Helper_GetSubSettings_2(Of T_settings)(ctr, li)
        Next
    End Sub
    ''' <summary>
    ''' Works the same way for presentations: every descendant tool whose Presentation is a
    ''' T_presentation is collected, in the same depth-first order.
    ''' </summary>
    Public Overridable Function Helper_GetSubPresentations(Of T_presentation)(tool As Control) As T_presentation()
        Dim li As New List(Of T_presentation)
        Try
            Helper_GetChildsPresentations_2(Of T_presentation)(tool, li)
            Helper_GetSubPresentations = li.ToArray
        Finally
            li = Nothing
        End Try
    End Function
    Private Sub Helper_GetChildsPresentations_2(Of T_presentation) _
        (ByVal tool As Control,
         ByRef li As List(Of T_presentation))
        If tool Is Nothing Then
            Exit Sub
        End If
        If tool.Controls.Count = 0 Then
            Exit Sub
        End If
        For Each ctr As Control In tool.Controls
            If TypeOf ctr Is IDevicePresentationTool Then
                Dim pt As IDevicePresentationTool = ctr
                If pt.Presentation IsNot Nothing Then
                    If TypeOf pt.Presentation Is T_presentation Then
                        li.Add(DirectCast(CObj(pt.Presentation), T_presentation))
                    End If
                End If
            End If
            Helper_GetChildsPresentations_2(Of T_presentation)(ctr, li)
        Next
    End Sub
    ''' <summary>
    ''' Uses the same target order as SaveFileName, and does nothing when nothing is presented.
    ''' </summary>
    Public Overridable Sub Helper_SelectParameters(padt_array() As ParameterData)
        If PresentedDeviceCollection IsNot Nothing Then
            PresentedDeviceCollection.SelectParameters(padt_array)
        ElseIf DeviceCollection IsNot Nothing Then
            DeviceCollection.SelectParameters(padt_array)
        ElseIf PresentedDevice IsNot Nothing Then
            PresentedDevice.SelectParameters(padt_array)
        End If
    End Sub
    Public Overridable Sub Helper_DeselectParameters(padt_array() As ParameterData)
        If PresentedDeviceCollection IsNot Nothing Then
            PresentedDeviceCollection.DeselectParameters(padt_array)
        ElseIf DeviceCollection IsNot Nothing Then
            DeviceCollection.DeselectParameters(padt_array)
        ElseIf PresentedDevice IsNot Nothing Then
            PresentedDevice.DeselectParameters(padt_array)
        End If
    End Sub
    ''' <summary>
    ''' The running flags ask the same targets in the same order and are False when none exists.
    ''' </summary>
    Public Overridable ReadOnly Property SelectParametersRunning As Boolean
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.SelectParametersRunning
            ElseIf DeviceCollection IsNot Nothing Then
                Return DeviceCollection.SelectParametersRunning
            ElseIf PresentedDevice IsNot Nothing Then
                Return PresentedDevice.SelectParametersRunning
            Else
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property DeselectParametersRunning As Boolean
        Get
            If PresentedDeviceCollection IsNot Nothing Then
                Return PresentedDeviceCollection.DeselectParametersRunning
            ElseIf DeviceCollection IsNot Nothing Then
                Return DeviceCollection.DeselectParametersRunning
            ElseIf PresentedDevice IsNot Nothing Then
                Return PresentedDevice.DeselectParametersRunning
            Else
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Every unhandled exception is recorded in Exception, even when it is never shown. It is shown
    ''' only if the parent has a window and no earlier handler marked it handled. Marking it handled
    ''' first keeps a second presentation of the same object from showing it again, and the message
    ''' box runs on the parent's thread.
    ''' </summary>
    Private Sub _presentedpy_UnhandledException(sender As Object, e As ExceptionEventArgs) Handles _presenteddevs.UnhandledException, _presentedpy.UnhandledException
        Me.Exception = e.Exception
        If Parent Is Nothing Then Exit Sub
        If Not Parent.IsHandleCreated Then Exit Sub
        If e.Handled Then Exit Sub
        e.Handled = True

        If Parent.InvokeRequired Then
            Parent.Invoke(New WaitCallback(AddressOf ShowExceptionMessage), e.Exception)
        Else
            ShowExceptionMessage(e.Exception)
        End If
    End Sub
    Private Sub ShowExceptionMessage(ex As Exception)
        MsgBox(ex.Message, MsgBoxStyle.Critical)
    End Sub
    Public Property Exception As Exception
    ''' <summary>
    ''' True only for a parent that has a window and sits under a top-level control, the state the
    ''' wait-cursor setters need.
    ''' </summary>
    Public Overridable ReadOnly Property ParentAccessable As Boolean
        Get
            If Parent Is Nothing Then
                Return False
            ElseIf Not Parent.IsHandleCreated Then
                Return False
            ElseIf Parent.TopLevelControl Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Disables the parent while the wait cursor shows and enables it again when cleared; it does
    ''' nothing while the parent is not accessible.
    ''' </summary>
    Public Overridable Property UseWaitCursorAndDisableParent As Boolean
        Get
            Return UseWaitCursor
        End Get
        Set(value As Boolean)
            If Not ParentAccessable Then
                Return
            End If
            Parent.Enabled = Not value
            UseWaitCursor = value
        End Set
    End Property
    Private _cursor As Cursor
    Private _cursorset As Boolean
    Private _usewaitcursor, _usewaitcursor_backup As Boolean
    ''' <summary>
    ''' Sets the wait cursor on the whole top-level control, not only the parent. Assigning the
    ''' current value again does nothing, and turning it on stores the previous top-level value in
    ''' _usewaitcursor_backup.
    ''' </summary>
    Public Overridable Property UseWaitCursor As Boolean
        Get
            Return _usewaitcursor
        End Get
        Set(value As Boolean)
            If Not ParentAccessable Then
                Exit Property
            End If
            If _usewaitcursor = value Then Exit Property
            _usewaitcursor = value
            If value Then
                _usewaitcursor_backup = Parent.TopLevelControl.UseWaitCursor
            End If
            Parent.TopLevelControl.UseWaitCursor = value
        End Set
    End Property
    ''' <summary>
    ''' Starts discovery through DevicePresentationSettings.DiscoverEx with this parent and these
    ''' settings. It does so only when the top-level control is visible, a collection is presented
    ''' and it can discover; otherwise it returns False without trying.
    ''' </summary>
    Public Overridable Function DiscoverAsync() As Boolean
        If Me.IsVisibleForDiscoverRun Then
            Return DevicePresentationSettings.DiscoverEx(Parent, Me.ToolSettings)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The cancel goes straight to the presented collection once the visibility test and
    ''' CanCancelDiscover pass.
    ''' </summary>
    Public Overridable Function DiscoverCancel() As Boolean
        If Me.IsVisibleForDiscoverCancel Then
            Me.PresentedDeviceCollection.CancelDiscover()
            Return True
        Else
            Return False
        End If
    End Function
    Public Overridable Sub DiscoverSkip()
        If Me.IsVisibleForDiscoverCancel Then
            Me.PresentedDeviceCollection.SkipDiscover()
        End If
    End Sub
    ''' <summary>
    ''' False in design mode, without parent or top-level control, while the top-level control is
    ''' hidden, or without a presented collection; otherwise the collection's DiscoverAccessable
    ''' decides. A presented Py never qualifies, even with a collection of its own.
    ''' </summary>
    Public ReadOnly Property IsVisibleDiscoverAccessable As Boolean
        Get
            If DesignMode Then Return False
            If Parent Is Nothing Then Return False
            If Parent.TopLevelControl Is Nothing Then Return False
            If Not Parent.TopLevelControl.Visible Then Return False
            If Me.PresentedDeviceCollection Is Nothing Then
                Return False
            End If
            Return Me.DiscoverAccessable
        End Get
    End Property
    Public Overridable ReadOnly Property IsVisibleForDiscoverRun As Boolean
        Get
            If Not Me.IsVisibleDiscoverAccessable Then Return False
            Return Me.CanDiscover
        End Get
    End Property
    Public Overridable ReadOnly Property IsVisibleForDiscoverSkip As Boolean
        Get
            If Not IsVisibleDiscoverAccessable Then Return False
            Return CanSkipDiscover
        End Get
    End Property
    Public Overridable ReadOnly Property IsVisibleForDiscoverCancel As Boolean
        Get
            If Not IsVisibleDiscoverAccessable Then Return False
            Return CanCancelDiscover
        End Get
    End Property
    ''' <summary>
    ''' Handlers answer through the ByRef string; when several handlers write it, the last one to
    ''' run wins.
    ''' </summary>
    Public Event SetVisible(ByRef value As String, e As EventArgs)
    ''' <summary>
    ''' In design mode the answer is True, stored as the string "True". An answer that parses as a
    ''' Boolean sets the parent's visibility and is returned; no answer, or one that does not parse,
    ''' leaves the parent alone and returns True. Example: a handler writing "false" hides the
    ''' parent and the method returns False.
    ''' </summary>
    Public Function SetParentVisibleByIsVisibleEvent(ByVal e As EventArgs) As Boolean
        Dim answer As String = Nothing
        If Me.DesignMode Then
            answer = True
        Else
            RaiseEvent SetVisible(answer, e)
        End If
        Dim visible As Boolean
        If answer IsNot Nothing AndAlso Boolean.TryParse(answer, visible) Then
            SetParentVisible(visible)
            Return visible
        Else
            Return True
        End If
    End Function
    Friend Overridable Sub SetParentVisibleTrue()
        SetParentVisible(True)
    End Sub
    Friend Overridable Sub SetParentVisibleFalse()
        SetParentVisible(False)
    End Sub
    ''' <summary>
    ''' The control whose thread InvokeRequired and Invoke use for c, as .NET picks it: c, or while
    ''' it has no window the nearest control above it that has one; Nothing while none has one, or
    ''' once c is disposed (.NET leaves a disposed control no window), and the caller goes on
    ''' itself. Mono asks only c's own window and keeps the thread that made it: a worker went on
    ''' itself on the tree of a page not shown yet and could make its window there, and the UI
    ''' thread, closing the form, waited for good in Invoke on a disposed tree whose window was a
    ''' worker's (Mono only; on .NET this changes nothing).
    ''' </summary>
    Friend Shared Function Invoker(c As Control) As Control
        Do Until c Is Nothing OrElse (c.IsHandleCreated AndAlso Not c.IsDisposed)
            c = c.Parent
        Loop
        Return c
    End Function
    ''' <summary>
    ''' Does nothing unless parent and presentation are both alive and the parent has a window; off
    ''' the parent's thread it re-enters through Invoke. The change applies only when the top-level
    ''' control also has a window, and when the settings' ParentActivitateProperty is Enabled,
    ''' Enabled follows value as well.
    ''' </summary>
    Friend Overridable Sub SetParentVisible(value As Boolean)
        If Me.Parent Is Nothing Then
            Exit Sub
        End If
        If Parent.Disposing Then Exit Sub
        If Parent.IsDisposed Then Exit Sub
        If Not Parent.IsHandleCreated Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        If Me.IsDisposing Then Exit Sub
        Dim visible As Boolean = Parent.Visible
        If Parent.InvokeRequired Then
            If Parent IsNot Nothing AndAlso Parent.IsHandleCreated Then
                Parent.Invoke(New WaitCallback(AddressOf SetParentVisible), value)
            End If
        Else
            If value Then visible = Parent.Visible
            If Parent.TopLevelControl IsNot Nothing AndAlso Parent.TopLevelControl.IsHandleCreated Then
                Select Case Me.ToolSettings?.ParentActivitateProperty
                    Case DevicePresentationParentActivateProperty.Enabled
                        Parent.Enabled = value
                End Select
                Parent.Visible = value
            End If
        End If
    End Sub
    ''' <summary>
    ''' The top-level form, tracked on ParentChanged so that its Load and Shown re-ask SetVisible;
    ''' it is Nothing when the top level is not a Form.
    ''' </summary>
    Friend WithEvents _form As System.Windows.Forms.Form
    Friend Sub dispvisible()
        _form = Nothing
    End Sub
    Private Sub _parent_ParentChanged(sender As Object, e As EventArgs) Handles _parent.ParentChanged
        ' A tool hosted in a menu's overflow drop-down has that drop-down, no form, at its top.
        _form = TryCast(Parent.TopLevelControl, Form)
    End Sub
    ''' <summary>
    ''' Load and Shown re-evaluate visibility once the form is ready, because earlier events may
    ''' have arrived while it had no window.
    ''' </summary>
    Private Sub _form_Load(sender As Object, e As EventArgs) Handles _form.Load
        SetParentVisibleByIsVisibleEvent(e)
    End Sub
    Private Sub _form_Shown(sender As Object, e As EventArgs) Handles _form.Shown
        SetParentVisibleByIsVisibleEvent(e)
    End Sub
    ''' <summary>
    ''' True while a live source object is presented and this presentation is not disposed; the
    ''' parent control is not consulted.
    ''' </summary>
    Public Overridable ReadOnly Property IsVisible As Boolean
        Get
            If Me.PresentedSourceObject Is Nothing Then Return False
            If Me.PresentedSourceObject.IsDisposed Then Return False
            If Me.PresentedSourceObject.IsDisposing Then Return False
            If Me.IsDisposed Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' For a presented collection that is selected, all its devices must be connected. The source
    ''' object itself must also be connected, and no Pyr run, file load or discovery may be running.
    ''' </summary>
    Public Overridable ReadOnly Property IsVisibleForPyr As Boolean
        Get
            If Not Me.IsVisible Then Return False
            If Me.PresentedObjectIsDeviceCollection AndAlso Me.PresentedDeviceCollection.Selected AndAlso Not AllConnected Then
                Return False
            End If
            If Not Me.PresentedSourceObject.IsConnected Then Return False
            If PyrRunning Then Return False
            If LoadFromFileRunning Then Return False
            If DiscoverRunning Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Carries the settings object that replaced the old one; it is Nothing when the presentation
    ''' is disposed.
    ''' </summary>
    <DebuggerNonUserCode>
    <DebuggerDisplay("{ToString}")>
    Public Class ToolSettingsChangedEventArgs
        Inherits EventArgs

        Public Sub New(newtoolsettings As DevicePresentationSettings)
            _newtoolsettings = newtoolsettings
        End Sub
        Private _newtoolsettings As DevicePresentationSettings
        Public Overridable ReadOnly Property NewToolSettings As DevicePresentationSettings
            Get
                Return _newtoolsettings
            End Get
        End Property
    End Class
End Class
End Namespace
