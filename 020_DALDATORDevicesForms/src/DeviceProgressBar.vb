' Progress bars that follow a device presentation and show connect, load, discover or Pyr
' save/load progress. Each bar owns a DevicePresentation created in its constructor. Events raised
' by the presented source objects arrive through the WithEvents field, are marshalled onto the UI
' thread and are routed to UpdatePresentation or UpdatePresentation4Pyr. Those methods copy the
' range and value and record whether the tool should stay shown. Visibility and the overlaid text
' are then computed on demand from the remembered source object, the presentation's running flags
' and that recorded flag. The remaining Presentation, settings and event members pass changes
' through and re-raise them with the bar as sender.
Namespace DALDATOR.Devices.Forms
''' <summary>
''' Shown only while the remembered source object is connecting, or when the design-mode check on
''' the presentation is true, because IsVisible is narrowed to IsVisible4Connect.
''' </summary>
Public Class DeviceProgressBarConnect
    Inherits DeviceProgressBar
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(py As DALDATOR.Devices.Py)
        MyBase.New(py)
    End Sub
    Protected Overrides ReadOnly Property IsVisible As Boolean
        Get
            Return IsVisible4Connect
        End Get
    End Property

End Class


''' <summary>
''' Shown only while discovery runs and no load from file runs, through IsVisible4Discover. It is
''' none of the Connect, Load or Pyr types, so with a device collection presented it takes the
''' DiscoverProgressed and LoadProgressed branch of the event handler.
''' </summary>
Public Class DeviceProgressBarDiscover
    Inherits DeviceProgressBar
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(py As DALDATOR.Devices.Py)
        MyBase.New(py)
    End Sub
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides ReadOnly Property IsVisible As Boolean
        Get
            Return IsVisible4Discover
        End Get
    End Property

End Class

''' <summary>
''' Base for the bars: it holds the presentation, remembers the device that last raised an event,
''' and keeps the recorded visible flag that every activity check reads.
''' </summary>
<Drawing.ToolboxBitmap(GetType(System.Windows.Forms.ProgressBar))>
Public MustInherit Class DeviceProgressBar
    Inherits DeviceProgressBarText
    Implements DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty
    Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool
    Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationSettings
    Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationToolSettings(Of DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)

    ''' <summary>
    ''' Builds a presentation bound to this bar alone. Assigning through Presentation raises the
    ''' change events, and ctr runs only afterwards, so an override can rely on Presentation being
    ''' set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Presentation = New DevicePresentation(Me)
        ctr()
    End Sub
    ''' <summary>
    ''' Binds the presentation to the given device as well, with the third argument passed as
    ''' Nothing.
    ''' </summary>
    Public Sub New(py As DALDATOR.Devices.Py)
        MyBase.New()
        Me.Presentation = New DevicePresentation(Me, py, Nothing)
        ctr()
    End Sub

    ''' <summary>
    ''' Hook run at the end of both constructors and empty here. Because the base constructor calls
    ''' it, an override runs before a derived class's own field initializers and constructor body.
    ''' </summary>
    Protected Overridable Sub ctr()

    End Sub
    ''' <summary>
    ''' Invoke is synchronous, so the thread raising the event waits until the bar has updated. The
    ''' Connect, Load and Pyr bars always go through UpdateProgressStateBySourceObject. Any other
    ''' bar, such as the Discover bar, reacts only to DiscoverProgressed and LoadProgressed, and only while a
    ''' device collection is presented.
    ''' </summary>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        If Me.InvokeRequired Then
            ' Mono: a bar whose menu closed lost its window, and Invoke finds nothing to run on.
            If Me.IsHandleCreated Then Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), e)
        Else
            ' With a collection presented, the bar's own type decides the route. Otherwise a
            ' single presented source object always goes through
            ' UpdateProgressStateBySourceObject, and with neither presented the event is dropped.
            If Presentation.PresentedDeviceCollection IsNot Nothing Then
                If TypeOf Me Is DeviceProgressBarConnect Then
                    UpdateProgressStateBySourceObject(e)
                ElseIf TypeOf Me Is DeviceProgressBarLoad Then
                    UpdateProgressStateBySourceObject(e)
                ElseIf TypeOf Me Is DevicePyrProgressBar Then
                    UpdateProgressStateBySourceObject(e)
                Else
                    Select Case e.EventName
                        Case Enums.EventName.DiscoverProgressed, Enums.EventName.LoadProgressed
                            UpdatePresentation(e.e)
                    End Select
                End If
            ElseIf Presentation.PresentedSourceObject IsNot Nothing Then
                UpdateProgressStateBySourceObject(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remembers which device raised the event, then picks the update by event name.
    ''' ConnectingProgressed and LoadProgressed copy progress, and PyrSaveLoad goes to the Pyr
    ''' update. Any other name only changes the remembered device.
    ''' </summary>
    Public Sub UpdateProgressStateBySourceObject(e As DALDATOR.Devices.RaiseEventArgs)
        ' This assignment drives IsVisible4Connect, IsVisible4Load, IsVisible4Pyr and the prefix
        ' chosen in ProgressText2.
        _connecting_sourceobject = Presentation.GetSourceObjectFromRaisedEvent(e)
        Select Case e.EventName
            Case Enums.EventName.ConnectingProgressed, Enums.EventName.LoadProgressed
                UpdatePresentation(e.e)
            Case Enums.EventName.PyrSaveLoad
                UpdatePresentation4Pyr(e.e)
        End Select
    End Sub

    ''' <summary>
    ''' Last Pyr save/load arguments received, reachable from the rest of the assembly.
    ''' </summary>
    Friend _epyr As DALDATOR.Devices.PyrSaveLoadEventArgs
    ''' <summary>
    ''' Set by both update methods and read by IsVisibleCommon. It starts True so a bar is not
    ''' hidden before its first event.
    ''' </summary>
    Friend _e_tool_visible As Boolean = True
    Protected _connecting_sourceobject As DALDATOR.Devices.Py
    ''' <summary>
    ''' Marshals onto the UI thread with a blocking Invoke. It copies the range only when the
    ''' arguments say progress moved, then recomputes the visible flag.
    ''' </summary>
    Protected Overridable Sub UpdatePresentation4Pyr(e As DALDATOR.Devices.PyrSaveLoadEventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New Threading.WaitCallback(AddressOf UpdatePresentation4Pyr), e)
        Else
            If e.epyr.bprogressed Then
                Me.Maximum = e.ProgressMaximum
                Me.Minimum = e.ProgressMinimum
                Me.Value = e.ProgressValue
            End If
            _epyr = e
            _e_tool_visible = True
            ' The flag drops to False when the run has completed and is no longer running. It also
            ' drops when the run completed on the last sensor of the very device and sensor this
            ' bar presents. Example: sencnt 4 and senno 3 give 3 + 1 = 4, so if the presented Py
            ' has that device number and sensor number 3, the bar hides.
            If e.epyr.bcompleted Then
                If Not e.epyr.brunning Then
                    _e_tool_visible = False
                Else
                    If e.epyr.senno + 1 = e.epyr.sencnt AndAlso Presentation.PresentedObjectIsPy Then
                        If Presentation.PresentedSourceObject.DeviceNumber = e.epyr.devno Then
                            If Presentation.PresentedSourceObject.SensorNumber = e.epyr.senno Then
                                _e_tool_visible = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called from the event handler after it has marshalled, so it has no Invoke of its own. Value
    ''' is set last so it is taken against the new bounds, and the arguments decide the visible flag
    ''' directly.
    ''' </summary>
    Protected Overridable Sub UpdatePresentation(e As DALDATOR.Devices.ProgressedEventArgs)
        Me.Maximum = e.ProgressMaximum
        Me.Minimum = e.ProgressMinimum
        Me.Value = e.ProgressValue
        _e_tool_visible = e.ToolVisible
    End Sub

    ''' <summary>
    ''' Overridable entry point used by the SetVisible handler, so a subclass can change the answer
    ''' without touching IsVisible.
    ''' </summary>
    Protected Overridable Function GetIsVisible() As Boolean
        Return Me.IsVisible
    End Function
    ''' <summary>
    ''' Shown when any one activity check passes. The Connect and Discover subclasses replace this
    ''' with a single check each.
    ''' </summary>
    Protected Overridable ReadOnly Property IsVisible() As Boolean
        Get
            If Me.Presentation(Me.DesignMode) Then
                Return True
            ElseIf Me.IsVisible4Connect Then
                Return True
            ElseIf Me.IsVisible4Load Then
                Return True
            ElseIf Me.IsVisible4Discover Then
                Return True
            ElseIf Me.IsVisible4Pyr Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gate shared by the four activity checks. Without a presentation it falls back to the
    ''' control's Visible; otherwise it uses the flag recorded by the last update.
    ''' </summary>
    Protected ReadOnly Property IsVisibleCommon() As Boolean
        Get
            If Me.Presentation Is Nothing Then
                Return Me.Visible
            ElseIf Me.Presentation(Me.DesignMode) Then
                Return True
            Else
                Return Me._e_tool_visible
            End If
        End Get
    End Property
    ''' <summary>
    ''' A running load from file hides the discover bar even while discovery runs.
    ''' </summary>
    Protected ReadOnly Property IsVisible4Discover() As Boolean
        Get
            If Me.Presentation(Me.DesignMode) Then
                Return True
            ElseIf Not Me.IsVisibleCommon Then
                Return False
            ElseIf Me.Presentation.LoadFromFileRunning Then
                Return False
            Else
                Return Me.Presentation.DiscoverRunning
            End If
        End Get
    End Property
    Protected ReadOnly Property IsVisible4Connect() As Boolean
        Get
            If Me.Presentation(Me.DesignMode) Then
                Return True
            ElseIf Not Me.IsVisibleCommon Then
                Return False
            ElseIf Me._connecting_sourceobject IsNot Nothing Then
                Return Me._connecting_sourceobject.Connecting
            Else
                Return False
            End If
        End Get
    End Property
    Protected ReadOnly Property IsVisible4Load() As Boolean
        Get
            If Me.Presentation(Me.DesignMode) Then
                Return True
            ElseIf Not Me.IsVisibleCommon Then
                Return False
            ElseIf Me._connecting_sourceobject IsNot Nothing Then
                Return Me._connecting_sourceobject.LoadRunning
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads PyrRunning on the remembered device; when no device is remembered the bar counts as
    ''' hidden.
    ''' </summary>
    Protected ReadOnly Property IsVisible4Pyr() As Boolean
        Get
            If Me.Presentation(Me.DesignMode) Then
                Return True
            ElseIf Not Me.IsVisibleCommon Then
                Return False
            ElseIf Me._connecting_sourceobject IsNot Nothing Then
                Return Me._connecting_sourceobject.PyrRunning
            Else
                Return False
            End If
        End Get
    End Property

    Private _showtext As Boolean = True
    ''' <summary>
    ''' When False, ProgressText returns an empty string whatever the progress state.
    ''' </summary>
    Public Overridable Property ShowText As Boolean
        Get
            Return _showtext
        End Get
        Set(value As Boolean)
            _showtext = value
        End Set
    End Property

    ''' <summary>
    ''' Text stays empty unless it is enabled, a presentation exists, the bar counts as visible and
    ''' the design-mode check on the presentation is false. Only then is the formatted text built.
    ''' </summary>
    Protected Overrides Function ProgressText() As String
        If Not Me.ShowText Then
            Return ""
        ElseIf Me.Presentation Is Nothing Then
            Return ""
        ElseIf Not Me.IsVisible Then
            Return ""
        ElseIf Me.Presentation(Me.DesignMode) Then
            Return ""
        Else
            Return Me.ProgressText2
        End If
    End Function

    Protected Overridable Function ProgressText2() As String

        Dim s As String = ""
        Dim s2 As String = ""

        ' A remembered device gives a device prefix. Without one the text is for discovery and
        ' lists only the discover settings that differ from their defaults.
        If _connecting_sourceobject IsNot Nothing Then
            ' If the device is neither connecting nor loading, the prefix stays empty and only the
            ' number is shown.
            If _connecting_sourceobject.Connecting Then
                s = String.Format("{0}, CONNECTING ", _connecting_sourceobject.HeaderName)
            ElseIf _connecting_sourceobject.LoadRunning Then
                s = String.Format("{0}, LOADING ", _connecting_sourceobject.HeaderName)
            End If
        Else
            s = String.Format("{0} ", "DISCOVER")
            ' Always true for this class because it implements IDevicePresentationSettings. The
            ' settings come through DiscoverSettings, which returns Settings.
            If TypeOf Me Is DALDATOR.Devices.Forms.Interfaces.IDevicePresentationSettings Then
                With CType(Me, Forms.Interfaces.IDevicePresentationSettings)
                    If .DiscoverSettings.DiscDevMax <> API.Cons.Cons.DISC_DEVMAX Then
                        ' A part is joined with a comma only when something is already collected,
                        ' and the whole list is wrapped in parentheses at the end, giving for
                        ' example " (port=COM3, adr=5)".
                        If Not String.IsNullOrEmpty(s2) Then
                            s2 += ", "
                        End If
                        s2 += String.Format("max={0}", .DiscoverSettings.DiscDevMax)
                    End If
                    If .DiscoverSettings.DiscPort <> "" Then
                        If Not String.IsNullOrEmpty(s2) Then
                            s2 += ", "
                        End If
                        s2 += String.Format("port={0}", .DiscoverSettings.DiscPort)
                    End If
                    If .DiscoverSettings.DiscBaud <> API.Cons.Cons.DISC_BAUD_ALL Then
                        If Not String.IsNullOrEmpty(s2) Then
                            s2 += ", "
                        End If
                        s2 += String.Format("baud={0}", .DiscoverSettings.DiscBaud)
                    End If
                    If .DiscoverSettings.DiscAdr <> API.Cons.Cons.DISC_ADR_BROADCAST_STR Then
                        If Not String.IsNullOrEmpty(s2) Then
                            s2 += ", "
                        End If
                        s2 += String.Format("adr={0}", .DiscoverSettings.DiscAdr)
                    End If
                    If Not String.IsNullOrEmpty(s2) Then
                        s2 = String.Format(" ({0})", s2)
                    End If
                End With
            End If
        End If
        ' A maximum of exactly 100 is read as a percentage. Example: device "Rig" connecting at
        ' Value 42 gives "Rig, CONNECTING 42%". Discovery with Maximum 20, Value 5 and only the
        ' port set to COM3 gives "DISCOVER 5-20 (port=COM3)".
        If Me.Maximum = 100 Then
            s = String.Format("{0}{1}%{2}", s, Me.Value, s2)
        Else
            s = String.Format("{0}{1}-{2}{3}", s, Me.Value, Me.Maximum, s2)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Raises the bar above its sibling controls each time it becomes visible, so it is not drawn
    ''' underneath them.
    ''' </summary>
    Private Sub DeviceProgressBar_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.BringToFront()
        End If
    End Sub


    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Passes the base design-mode state through as the interface's DesignMode.
    ''' </summary>
    Public Overrides ReadOnly Property DesignModeEx As Boolean Implements DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            Return MyBase.DesignModeEx
        End Get
    End Property

    ''' <summary>
    ''' The discover settings are the same object as Settings.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationSettings.DiscoverSettings
        Get
            Return Me.Settings
        End Get
    End Property

    ''' <summary>
    ''' Reads as Nothing when there is no presentation or its tool settings are of another type.
    ''' </summary>
    Public Overridable Property Settings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationToolSettings(Of DALDATOR.Devices.Forms.Settings.DevicePresentationSettings).Settings
        Get
            If Me.Presentation Is Nothing Then Return Nothing
            If Not TypeOf Me.Presentation.ToolSettings Is DALDATOR.Devices.Forms.Settings.DevicePresentationSettings Then Return Nothing
            Return Me.Presentation.ToolSettings
        End Get
        Set(value As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
            If Me.Presentation Is Nothing Then Exit Property

            ' Only a different reference is stored and announced, so assigning the same settings
            ' again raises nothing.
            If Me.Presentation.ToolSettings IsNot value Then
                Me.Presentation.ToolSettings = value
                Me.RaisePresentationSettingsChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and never serialized by the designer, since the constructors
    ''' create the presentation.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overridable Property Presentation As DevicePresentation Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(value As DevicePresentation)
            ' Assigning the WithEvents field moves the Handles handlers to the new presentation.
            ' The new presentation announces the change first, then the bar does. Assigning
            ' Nothing raises only the bar's event.
            If Me._presentation IsNot value Then
                Me._presentation = value
                If Me._presentation IsNot Nothing Then
                    Me.Presentation.RaisePresentationChanged()
                End If
                Me.RaisePresentationChanged()
            End If
        End Set
    End Property

    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' Delegates to the presentation. With no presentation it reads Nothing and any value set is
    ''' ignored.
    ''' </summary>
    Public Overridable Property PresentedObject As Object Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentedObject
        Get
            If Presentation IsNot Nothing Then
                Return Presentation.PresentedObject
            Else
                Return Nothing
            End If
        End Get
        Set(value As Object)
            If Presentation Is Nothing Then Return
            ' PresentedObjectChanged is raised only when the reference actually changes.
            If Presentation.PresentedObject IsNot value Then
                Presentation.PresentedObject = value
                Me.RaisePresentedObjectChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Re-raises the presentation's event with this bar as sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As DALDATOR.Devices.RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As DALDATOR.Devices.RaiseEventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    ''' <summary>
    ''' Hides Visible from the designer and code completion and keeps it out of serialized code,
    ''' while still passing reads and writes to the base control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentedObjectChanged
    ''' <summary>
    ''' Per-setting changes on the presentation are re-raised with the bar as sender.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As Forms.Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(e As Forms.Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged(sender As Object, e As Forms.Settings.DevicePresentationSettingChangedEventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingChanged
    ''' <summary>
    ''' Raised when the whole settings object is replaced through Settings.
    ''' </summary>
    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingsChanged
    ''' <summary>
    ''' Answers the presentation's SetVisible request through the ByRef value. Then, if the window
    ''' exists, it blocks on Invoke to run ResetValue on the UI thread.
    ''' </summary>
    Private Sub _presentation_IsVisible(ByRef value As String, e As EventArgs) Handles _presentation.SetVisible
        value = GetIsVisible()
        If Me.IsHandleCreated Then Me.Invoke(New Threading.WaitCallback(AddressOf ResetValue), value)
    End Sub
    ''' <summary>
    ''' A hidden bar drops back to Minimum so it does not show stale progress the next time it
    ''' appears.
    ''' </summary>
    Private Sub ResetValue(bvisible As Boolean)
        If bvisible = False Then
            Me.Value = Me.Minimum
        End If
    End Sub
End Class
End Namespace
