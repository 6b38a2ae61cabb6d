' A PictureBox-derived control that hosts a DevicePresentation, which holds the presented object
' (a device, a sensor, a Py or a device collection) together with its DeviceControlSettings. When
' its parent changes, it walks the parent's control tree and hands its presented object to nested
' presentation tools. It also hooks the top-level form: on Load it opens the configuration file,
' and on FormClosing it stops discovery or saves and starts disposal, then closes the form again
' when DiscoverCompleted or Disposed arrives, using the _closeme flag. Window location, size and
' state are kept in My.Settings, and presentation events are re-raised with this control as
' sender.
Imports System.ComponentModel
Imports DALDATOR.APN
Imports DALDATOR.MyLogger
Imports System.Threading
Imports System.IO
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
    <Serializable()>
    <Description("Engine")>
    <DebuggerDisplay("{ToString}")>
    Public Class DeviceControl
        Inherits PictureBox
        Implements Interfaces.IDeviceDesignModeProperty
        Implements Interfaces.IDevicePresentationTool
        Implements Interfaces.IDevicePresentationToolSettings(Of DeviceControlSettings)

#Region "Ctors"

        ''' <summary>
        ''' The Device and Sensor overloads cast to Py and forward to the Py constructor, so all
        ''' three share one initialisation path.
        ''' </summary>
        Public Sub New(dev As Device)
            Me.New(DirectCast(dev, DALDATOR.Devices.Py))
        End Sub
        Public Sub New(sen As Sensor)
            Me.New(DirectCast(sen, DALDATOR.Devices.Py))
        End Sub


        ''' <summary>
        ''' At construction _form is still Nothing, so LoadSettingsFromMySettings returns at once
        ''' here; the call from HandleCreated, after _form is found, is the one that restores the
        ''' window.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Presentation = New DevicePresentation(Me, New DeviceControlSettings)
            LoadSettingsFromMySettings()
        End Sub

        Public Sub New(devices As DeviceControl)
            MyBase.New()
            Presentation = New DevicePresentation(Me, New DeviceControlSettings)
            ' Going through the PresentedObject setter also refreshes _devices and raises
            ' PresentedObjectChanged; BindControls does nothing yet because there is no parent.
            PresentedObject = devices
            LoadSettingsFromMySettings()
        End Sub

        Public Sub New(py As DALDATOR.Devices.Py)
            MyBase.New()
            Presentation = New DevicePresentation(Me, py, New DeviceControlSettings)
            PresentedObject = py
            LoadSettingsFromMySettings()
        End Sub
#End Region

#Region "Common"

        ''' <summary>
        ''' Rebinding on every ControlAdded lets tools that are added to the parent later still
        ''' receive the presented object.
        ''' </summary>
        Private Sub _parent_ControlAdded(sender As Object, e As ControlEventArgs) Handles _parent.ControlAdded
            BindControls()
        End Sub

        Protected Overridable Sub BindControls()
            If Not _parent Is Nothing Then
                BindControls(_parent.Controls)
            End If
        End Sub

        ''' <summary>
        ''' Depth-first walk over the whole tree, skipped in design mode as the presentation judges
        ''' it. Tools already showing a Py keep it, and all others get this control's presented
        ''' object. This control is in the parent's collection too, but its own setter returns at
        ''' once because the value is the same object.
        ''' </summary>
        Protected Overridable Sub BindControls(collection As Control.ControlCollection)
            If _parent Is Nothing Then Return
            If Not Presentation.DesignMode(Me.DesignMode) Then
                Try
                    For Each control As Control In collection
                        If TypeOf control Is Interfaces.IDevicePresentationTool Then
                            With DirectCast(control, Interfaces.IDevicePresentationTool)
                                If Not (TypeOf .PresentedObject Is DALDATOR.Devices.Py) Then
                                    .PresentedObject = Presentation.PresentedObject
                                End If
                            End With
                        End If
                        ' Recursion runs for every control, not only tools, so tools nested inside
                        ' panels or group boxes are reached as well.
                        BindControls(control.Controls)
                    Next
                Catch ex As Exception
                    ' An exception stops the rest of the walk and goes to the presentation's
                    ' handler rather than out of the event.
                    Presentation.HandleException(ex)
                End Try
            End If
        End Sub

        Private Sub DeviceControl_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
            ' The form is only filled in here if ParentChanged has not set it already;
            ' LoadSettingsFromMySettings can then restore the stored bounds.
            If _form Is Nothing Then _form = TryCast(TopLevelControl, Form)
            LoadSettingsFromMySettings()
        End Sub

        Private Sub DeviceControl_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        End Sub

        Private Sub DeviceControl_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
            ' _parent and _form are WithEvents fields, so assigning them moves the ControlAdded,
            ' Load and FormClosing subscriptions to the new parent and form.
            _parent = Parent
            _form = TryCast(TopLevelControl, Form)
            BindControls()
        End Sub

        Private WithEvents _parent As Control
        Private WithEvents _form As Form

        ''' <summary>
        ''' Set when a close was cancelled to wait for discovery or disposal; the DiscoverCompleted
        ''' and Disposed handlers clear it and close the form themselves.
        ''' </summary>
        Private _closeme As Boolean
        Private Sub SetFormEnabledFalse()
            _form.Enabled = False
        End Sub
        ''' <summary>
        ''' FormClosing disabled the form, and Mono closes no disabled form (.NET does).
        ''' </summary>
        Private Sub CloseForm()
            _form.Enabled = True
            _form.Close()
        End Sub

        ''' <summary>
        ''' Closing runs in two passes: the first cancels and waits, and the second, started by
        ''' CloseForm, finds the object already disposing or disposed and lets the close go through.
        ''' </summary>
        Private Sub _form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles _form.FormClosing
            Try
                DllApiDebugger.WriteLine(DllApiDebugger.Filter.General, "TopLevelControl_FormClosing ...")

                ' Another FormClosing handler has already cancelled, so nothing is saved or
                ' disposed.
                If e.Cancel Then Return

                If Presentation Is Nothing Then Return
                ' When discovery is running and being cancelled, the close is postponed and the
                ' form disabled; _devices_DiscoverCompleted then closes it.
                If Presentation.CancelDisocver() Then
                    e.Cancel = True
                    _closeme = True
                    Me.Invoke(New ThreadStart(AddressOf SetFormEnabledFalse))
                    Return
                End If

                If Not PresentedObject Is Nothing Then
                    ' The presented object must implement the device IDisposable interface; any
                    ' other type throws here and ends up in the Catch below.
                    With DirectCast(PresentedObject, DALDATOR.Devices.Interfaces.IDisposable)
                        ' On the second pass, after CloseForm, this check returns early so the
                        ' form really closes.
                        If .IsDisposing Or .IsDisposed Then Return

                        ' Settings are written before disposal starts, while the device collection
                        ' is still intact.
                        Call SaveSettingsToFile()
                        _form.Enabled = False
                        ' True means disposal is still pending, so the close is cancelled and the
                        ' Disposed handler finishes it; on False the form closes now, still
                        ' disabled.
                        If .DisposeAsync() Then
                            DllApiDebugger.WriteLine(DllApiDebugger.Filter.General, "TopLevelControl_FormClosing, Pending ...")
                            e.Cancel = True
                            _closeme = True
                        End If
                    End With
                Else
                    With Presentation.PresentedSourceObject
                    End With
                End If
            Catch ex As Exception
                Presentation.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Finishes the close postponed by CancelDisocver; Invoke moves CloseForm onto the UI
        ''' thread when the event comes from a worker thread.
        ''' </summary>
        Private Sub _devices_DiscoverCompleted(sender As Object, e As DiscoverCompletedEventArgs) Handles _devices.DiscoverCompleted
            If _closeme Then
                _closeme = False
                Me.Invoke(New ThreadStart(AddressOf CloseForm))
            End If
        End Sub
        Private Sub _devices_Disposed(sender As Object, e As EventArgs) Handles _devices.Disposed
            ' Read on the UI thread: the collection may be gone before the FormClosing that
            ' disposed it has set _closeme.
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf _devices_Disposed), sender, e)
                Return
            End If
            If _closeme Then
                _closeme = False
                Me.Invoke(New ThreadStart(AddressOf CloseForm))
            End If
        End Sub

#End Region

#Region "Interfaces.IDevicePresentationTool"

        Protected Overridable ReadOnly Property ToControl() As Control
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' The interface's DesignMode combines the WinForms DesignMode flag with the presentation's
        ''' own decision, the same test BindControls uses.
        ''' </summary>
        Private ReadOnly Property DeviceDesignMode As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation.DesignMode(Me.DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Returns the same object as Settings, typed as the base settings class.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
            Get
                Return Settings
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when there is no presentation or when its tool settings are of another
        ''' type.
        ''' </summary>
        Public Overridable Property Settings As DeviceControlSettings Implements Interfaces.IDevicePresentationToolSettings(Of DeviceControlSettings).Settings
            Get
                If Presentation Is Nothing Then Return Nothing
                If Not TypeOf Presentation.ToolSettings Is DeviceControlSettings Then Return Nothing
                Return CType(Presentation.ToolSettings, DeviceControlSettings)
            End Get
            Set(value As DeviceControlSettings)

            End Set
        End Property

        Friend WithEvents _presentation As DevicePresentation

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Overridable Property Presentation As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' The identity check avoids duplicate events; on a real change the new
                ' presentation raises its own event first, then this control raises
                ' PresentationChanged, even when value is Nothing.
                If _presentation Is value Then Return
                _presentation = value
                If Not _presentation Is Nothing Then
                    _presentation.RaisePresentationChanged()
                End If
                RaisePresentationChanged()
            End Set
        End Property

        <Browsable(False)>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Overridable Property PresentedObject As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
            Get
                If Not Presentation Is Nothing Then Return Presentation.PresentedObject
                Return Nothing
            End Get
            Set(value As Object)
                ' Order matters: the presentation takes the object first, then _devices follows
                ' its collection so the WithEvents handlers watch the new one, then children are
                ' rebound, then the change event fires.
                If Not Presentation Is Nothing AndAlso Not (Presentation.PresentedObject Is value) Then
                    Presentation.PresentedObject = value
                    _devices = Presentation.PresentedDeviceCollection
                    BindControls()
                    RaisePresentedObjectChanged()
                End If
            End Set
        End Property

        Friend WithEvents _devices As DeviceCollection

        <Browsable(False)>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Shadows Property Visible As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            ' Re-raised with this control as sender;
            ' DeviceControl1_PresentationSourceObjectRaiseEvent in this class handles it too.
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        Public Event PresentationSourceObjectRaiseEvent As Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationChanged As Interfaces.IDevicePresentationTool.PresentationChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedObjectChanged As Interfaces.IDevicePresentationTool.PresentedObjectChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged


        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub

        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub

        Public Event PresentationSettingChanged As Interfaces.IDevicePresentationTool.PresentationSettingChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged

        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationSettingsChanged As Interfaces.IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

        ''' <summary>
        ''' When an empty file is being loaded, settings are backed up at FileLoadBegin and restored
        ''' at FileLoadCompleted, so the empty load cannot replace them. Then, with
        ''' bForceDiscoverForNullLoadedDeviceCount on (the default), a completed load that leaves a
        ''' device collection with 0 devices starts discovery through DiscoverEx.
        ''' </summary>
        Private Sub DeviceControl1_PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent
            Select Case e.EventName
                Case Enums.EventName.FileLoadBegin, Enums.EventName.FileLoadCompleted
                    If DeviceCollection.LoadEmptyFileRunning Then
                        Select Case e.EventName
                            Case Enums.EventName.FileLoadBegin
                                _backup = Settings.CreateBackup()
                            Case Enums.EventName.FileLoadCompleted
                                If Not _backup Is Nothing Then
                                    Settings.Copy(_backup)
                                    _backup = Nothing
                                End If
                        End Select
                    End If

                    If Settings.bForceDiscoverForNullLoadedDeviceCount Then
                        Select Case e.EventName
                            Case Enums.EventName.FileLoadBegin

                            Case Enums.EventName.FileLoadCompleted
                                If Presentation.PresentedObjectIsDeviceCollection Then
                                    If Presentation.DeviceCollection.Devices.Count = 0 Then
                                        Call DevicePresentationSettings.DiscoverEx(Me, Settings)
                                    End If
                                End If
                        End Select
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Holds the settings copy between FileLoadBegin and FileLoadCompleted; cleared after the
        ''' restore so a later load starts clean.
        ''' </summary>
        Dim _backup As DevicePresentationSettings

        ''' <summary>
        ''' The device file is loaded when the form loads, so the form's handle and layout exist
        ''' before devices arrive.
        ''' </summary>
        Private Sub _form_Load(sender As Object, e As System.EventArgs) Handles _form.Load
            LoadSettingsFromFile()
        End Sub

        ''' <summary>
        ''' Skipped without a presentation or in design mode. An existing CfgFile is loaded
        ''' asynchronously, honouring bKeepPortOpened; otherwise STANDARD.CFG is loaded as an empty
        ''' file, which the handler above brackets with a settings backup.
        ''' </summary>
        Public Sub LoadSettingsFromFile()
            If Me.Presentation Is Nothing Then Return
            If Me.DesignMode Then Return
            Dim cfg = Settings.CfgFile

            If System.IO.File.Exists(cfg) Then
                DeviceCollection.LoadFromFileAsync(cfg, Settings.bKeepPortOpened)
                Return
            End If

            DeviceCollection.LoadEmptyFile("STANDARD.CFG")
        End Sub

#End Region

#Region "Interfaces.IDevicePresentationToolSettings"

        ''' <summary>
        ''' FileSaveBeforeLoadingRequired writes the current configuration before another load
        ''' replaces it; DeviceCollectionCreated swaps in the newly created collection.
        ''' </summary>
        Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            Select Case e.EventName
                Case Enums.EventName.FileSaveBeforeLoadingRequired
                    SaveSettingsToFile()
                Case Enums.EventName.DeviceCollectionCreated
                    _presentation_DeviceCollectionCreated(e.e)
            End Select
        End Sub

        ''' <summary>
        ''' The old object is kept before PresentedObject switches to the new collection. Its
        ''' Disposed handler is attached before DisposeAsync so completion cannot be missed, and
        ''' when DisposeAsync returns False the handler is called directly to finish the disposal
        ''' now.
        ''' </summary>
        Private Sub _presentation_DeviceCollectionCreated(e As DeviceCollectionCreatedEventArgs)
            Dim obj = CType(PresentedObject, DALDATOR.Devices.Interfaces.IDisposable)
            PresentedObject = e.DeviceCollection
            If Not obj Is Nothing Then
                If TypeOf obj Is DeviceCollection Then
                    AddHandler CType(obj, DeviceCollection).Disposed, AddressOf presen_obj_Disposed
                ElseIf TypeOf obj Is Device Then
                    AddHandler CType(obj, Device).Disposed, AddressOf presen_obj_Disposed
                End If
                If Not obj.DisposeAsync Then
                    presen_obj_Disposed(obj, EventArgs.Empty)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Detaches itself first so the same object cannot re-enter, then calls the synchronous
        ''' Dispose on the sender.
        ''' </summary>
        Friend Sub presen_obj_Disposed(sender As Object, e As EventArgs)
            If TypeOf sender Is DeviceCollection Then
                RemoveHandler CType(sender, DeviceCollection).Disposed, AddressOf presen_obj_Disposed
            ElseIf TypeOf sender Is Device Then
                RemoveHandler CType(sender, Device).Disposed, AddressOf presen_obj_Disposed
            End If

            DirectCast(sender, DALDATOR.Devices.Interfaces.IDisposable).Dispose()
        End Sub

        Public Sub SaveSettingsToFile()
            If Me.Presentation Is Nothing Then Return
            If Presentation.DeviceCollection Is Nothing Then Return

            ' SaveFileName becomes the new CfgFile unless it is empty or STANDARD.CFG, compared
            ' case-insensitively. Example: SaveFileName "plant.cfg" with CfgFile "STANDARD.CFG"
            ' stores plant.cfg in My.Settings.LoadFileName, so the next LoadSettingsFromFile opens
            ' it; "standard.cfg" leaves CfgFile unchanged.
            If Not String.IsNullOrEmpty(Me.Presentation.SaveFileName) AndAlso String.Compare(Me.Presentation.SaveFileName, "STANDARD.CFG", True) <> 0 Then
                If String.Compare(Me.Presentation.SaveFileName, Settings.CfgFile, True) <> 0 Then
                    Settings.CfgFile = Presentation.SaveFileName
                End If
            End If
            Presentation.DeviceCollection.SaveToFile(Settings.CfgFile)

            ' Window bounds are stored only when a form is known; Global.My.Settings.Save runs in either
            ' case.
            If Not _form Is Nothing Then Global.My.Settings.LOC = _form.Location
            If Not _form Is Nothing Then Global.My.Settings.SIZ = _form.Size
            If Not _form Is Nothing Then Global.My.Settings.WS = _form.WindowState
            Global.My.Settings.Save()
        End Sub

        ''' <summary>
        ''' Returns without a form, or when both the stored location and size are zero. Example:
        ''' location (0,0) with size (0,0) is skipped, while location (0,0) with size (800,600) is
        ''' restored with the stored window state.
        ''' </summary>
        Public Sub LoadSettingsFromMySettings()
            If _form Is Nothing Then Return
            Dim loc = Global.My.Settings.LOC
            Dim siz = Global.My.Settings.SIZ
            Dim ws = Global.My.Settings.WS
            If loc = New Point(0, 0) AndAlso siz = New Size(0, 0) Then Return
            DALDATOR.Core.Classes.FormEx.LoadFromSettings(New DALDATOR.Core.Classes.ToolFormRestoreData(_form), loc, siz, ws)
        End Sub

#End Region

        <DebuggerDisplay("{ToString}")>
        <TypeConverter(GetType(ExpandableObjectConverter))>
        Public Class DeviceControlSettings
            Inherits DevicePresentationSettings


            ''' <summary>
            ''' Turns forced discovery on by default; CfgFile has no field of its own, so this
            ''' assignment goes to My.Settings.LoadFileName.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                bForceDiscoverForNullLoadedDeviceCount = True
                CfgFile = "STANDARD.CFG"
            End Sub

            Public Sub New(settings As DevicePresentationSettings)
                MyBase.New(settings)
            End Sub

            ''' <summary>
            ''' The argument is cast to DeviceControlSettings to copy the flag; any other settings
            ''' type throws here.
            ''' </summary>
            Public Overrides Sub Copy(settings As DevicePresentationSettings)
                MyBase.Copy(settings)
                bForceDiscoverForNullLoadedDeviceCount = CType(settings, DeviceControlSettings).bForceDiscoverForNullLoadedDeviceCount
            End Sub

            Public Overrides Function CreateBackup() As DevicePresentationSettings
                Return MyBase.CreateBackup()
            End Function

            Private _bforcediscoverfornullloadeddevicecount As Boolean
            Public Overridable Property bForceDiscoverForNullLoadedDeviceCount As Boolean
                Get
                    Return _bforcediscoverfornullloadeddevicecount
                End Get
                Set(value As Boolean)
                    ' Raises SettingChanged only on a real change, passing the setting name and
                    ' the new value.
                    If _bforcediscoverfornullloadeddevicecount <> value Then
                        _bforcediscoverfornullloadeddevicecount = value
                        RaiseSettingChanged(SettingName.bForceDiscoverForNullLoadedDeviceCount, value, False)
                    End If
                End Set
            End Property


            ''' <summary>
            ''' Backed by My.Settings.LoadFileName; a null or empty stored name reads as
            ''' STANDARD.CFG, so the getter never returns an empty name, and the setter writes only
            ''' when the value differs.
            ''' </summary>
            Public Overridable Property CfgFile As String
                Get
                    If String.IsNullOrEmpty(Global.My.Settings.LoadFileName) Then
                        Return "STANDARD.CFG"
                    End If
                    Return Global.My.Settings.LoadFileName
                End Get
                Set(value As String)
                    If Global.My.Settings.LoadFileName <> value Then
                        Global.My.Settings.LoadFileName = value
                    End If
                End Set
            End Property

        End Class


    End Class


End Namespace
