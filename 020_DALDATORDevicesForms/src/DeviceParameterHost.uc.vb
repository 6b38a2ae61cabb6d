' Hosts a device parameter presentation inside a user control and relays its state and events
' outward. Each constructor builds a DeviceParameterPresentation through the overridable
' CreatePresentation, then ctr loads the designer components, writes default settings, links child
' presentation tools to this host and attaches the context menu. Settings, PresentedObject,
' PresentedParameter and PresentedParameterProperty delegate to the presentation held in
' _presentation and raise this control's change events when they are set. Events from the
' presentation arrive through WithEvents handlers and are raised again with this control as
' sender, so subscribers see the host rather than the inner presentation. The presentation must
' exist before ctr runs, because ctr writes through Settings.
Imports DALDATOR.Devices.Forms.Interfaces
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DALDATOR.Devices.Forms
<DebuggerDisplay("{ToString}"), ToolboxBitmap(GetType(UserControl)), ToolboxItem(False)> _
Partial Public Class DeviceParameterHost
    Inherits UserControl
    Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of Settings.DeviceParameterSettings), IDeviceParameterPresentationTool

    ''' <summary>
    ''' Used by the DebuggerDisplay attribute, so the debugger shows the control's Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}", Name)
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Passes Nothing for both arguments, so the presentation is built with no source object and no
    ''' parameter name.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal pahd As ParameterHeader)
        ' The DirectCast compiles only because ParameterHeader derives from SourceObjectEventArgs;
        ' the header's source object and ShortName become the presented object and parameter name.
        Me.New(DirectCast(pahd, SourceObjectEventArgs).SourceObject, pahd.ShortName)
    End Sub

    Public Sub New(ByVal py As Py, ByVal presentedparameter As String)
        ' Assigned before ctr because ctr writes Settings, whose getter returns Nothing without a
        ' presentation, and the default assignments would then fail with a NullReferenceException.
        Me.Presentation = Me.CreatePresentation(py, presentedparameter)
        ctr()
    End Sub

    ''' <summary>
    ''' A subclass may return its own presentation, but the Presentation setter stores the result in
    ''' a field typed DeviceParameterPresentation, so it must be of that type; the default presents
    ''' the parameter's Value property.
    ''' </summary>
    Protected Overridable Function CreatePresentation(py As Py, presentedparameter As String) As DevicePresentation
        Return New DeviceParameterPresentation(Me, py, presentedparameter, API.Parameter.Parameter.ParameterProperty.Value)
    End Function

    ''' <summary>
    ''' The defaults below change the presentation's own settings object, so the presentation's
    ''' ToolSettings must already be a DeviceParameterSettings or the Settings getter returns
    ''' Nothing.
    ''' </summary>
    Protected Overridable Sub ctr()
        InitializeComponent()
        'Default settings
        Settings.DAQ = False
        Settings.Masked = True
        Settings.ShowPresentedInfo = False

        ' Runs after InitializeComponent so that the child controls added by the designer are
        ' already in Controls.
        SetParentParentTool()
        ' Attached after the children's menus are cleared, which leaves the host's menu as the
        ' only assigned one.
        Me.ContextMenuStrip = CreateContextMenuStrip()
    End Sub

    Protected Overridable Function CreateContextMenuStrip() As ContextMenuStrip
        Return New MenuStrip.DeviceParameterMenuStripContext(Me)
    End Function

    Protected Sub SetParentParentTool()
        'HACK: Hide children contextmenu
        Presentation.IsContainerTool = True
        ' Marks this presentation as the container before the children are marked as
        ' non-containers.
        SetParentParentTool(Me.Controls)
    End Sub

    Private Sub SetParentParentTool(cs As Control.ControlCollection)
        ' Only direct children are visited; nested controls and children that do not implement
        ' IDevicePresentationTool are left unchanged.
        For Each c In cs
            If TypeOf c Is IDevicePresentationTool Then
                Dim pres = DirectCast(c, IDevicePresentationTool)
                ' Gives each child presentation a reference back to this host.
                c.Presentation.ParentParentTool = Me
                pres.Presentation.IsContainerTool = False
                Dim d = DirectCast(c, Control)
                d.ContextMenuStrip = Nothing
                d.Text = ""
            End If
        Next
    End Sub


#Region "Presentation"
    ''' <summary>
    ''' Declared WithEvents, so each assignment moves every Handles handler in this class to the new
    ''' presentation.
    ''' </summary>
    Friend WithEvents _presentation As DeviceParameterPresentation


    ' Event hooks - passes it up to the caller
    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        ' Answers the presentation's SetVisible query through the ByRef argument with the
        ' presentation's own IsVisible value.
        value = Presentation.IsVisible
    End Sub


    ''' <summary>
    ''' Raised by the ToolSettingChanged handler below; a second handler for the same source event
    ''' raises PresentationSettingChanged, so both events fire for each change.
    ''' </summary>
    Public Event PresentationToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs)

    Private Sub _presentation_ToolSettingChanged_2(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaiseEvent PresentationToolSettingChanged(Me, e)
    End Sub

#End Region

#Region "Device Control Interface"

    ''' <summary>
    ''' Overridable so a subclass can expose a different control than the host itself.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl() As Control
        <DebuggerNonUserCode()> Get
            Return Me
        End Get
    End Property


#End Region


#Region "Device Control Design Mode Property Interface"

    Private ReadOnly Property _DesignModeProperty() As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            ' Reports False while no presentation is assigned.
            If Presentation Is Nothing Then
                Return False
            End If
            Return Presentation(DesignMode)
        End Get
    End Property

    Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings
        <DebuggerNonUserCode()> Get
            ' Returns the same object as Settings, typed as the base settings class.
            Return Settings
        End Get
    End Property


#End Region


    Public Overridable Property Settings() As Settings.DeviceParameterSettings Implements IDevicePresentationToolSettings(Of Settings.DeviceParameterSettings).Settings
        <DebuggerNonUserCode()> Get
            ' Returns Nothing both when there is no presentation and when its ToolSettings is of
            ' another type.
            If Presentation Is Nothing Then Return Nothing
            Dim tb = Presentation.ToolSettings
            If TypeOf tb Is Settings.DeviceParameterSettings = False Then Return Nothing
            Return DirectCast(tb, Settings.DeviceParameterSettings)
        End Get
        Set(ByVal value As Settings.DeviceParameterSettings)
            If Presentation Is Nothing Then Exit Property
            ' A reference check only: editing members of the current settings object does not
            ' raise PresentationSettingsChanged, only assigning a different object does.
            If Presentation.ToolSettings Is value Then Exit Property
            Presentation.ToolSettings = value
            RaisePresentationSettingsChanged()
        End Set
    End Property


#Region "Presentation"


    ''' <summary>
    ''' gets or sets the presentation that allows the tool to access its tool state
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Presentation() As DevicePresentation Implements IDevicePresentationTool.Presentation
        <DebuggerNonUserCode()> Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' Assigning the current presentation again is a no-op and raises nothing.
            If _presentation Is value Then Exit Property
            _presentation = value
            ' The presentation's own change notice fires first, then the host's; assigning Nothing
            ' skips the first and still raises the host's event.
            If _presentation IsNot Nothing Then Presentation.RaisePresentationChanged()
            RaisePresentationChanged()
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the presented object of the presentation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property PresentedObject() As Object Implements IDevicePresentationTool.PresentedObject
        <DebuggerNonUserCode()> Get
            If Presentation IsNot Nothing Then Return Presentation.PresentedObject
            Return Nothing
        End Get
        Set(ByVal value As Object)
            ' Skips both without a presentation and when the same instance is assigned again,
            ' compared by reference.
            If Presentation Is Nothing OrElse Presentation.PresentedObject Is value Then Exit Property
            Presentation.PresentedObject = value
            RaisePresentedObjectChanged()
        End Set
    End Property

#End Region


#Region "PresentationParameterTool"

    '''' <summary>
    '''' Gets or sets the presented parameter of the presentation
    '''' </summary>
    '''' <value></value>
    '''' <returns></returns>
    '''' <remarks></remarks>
    Public Overridable Property PresentedParameter() As String Implements IDeviceParameterPresentationTool.PresentedParameter
        <DebuggerNonUserCode()> Get
            If _presentation Is Nothing Then Return Nothing
            Return _presentation.PresentedParameter
        End Get
        Set(ByVal value As String)
            If _presentation Is Nothing Then Exit Property
            ' Unlike PresentedObject, there is no equality check, so assigning the current name
            ' still raises PresentedParameterChanged.
            _presentation.PresentedParameter = value
            RaisePresentedParameterChanged()
        End Set
    End Property

    '''' <summary>
    '''' Returns the parameterheader of the presented parameter
    '''' </summary>
    '''' <value></value>
    '''' <returns></returns>
    '''' <remarks></remarks>
    Public ReadOnly Property PresentedParameterHeader() As ParameterHeader
        <DebuggerNonUserCode()> Get
            If Presentation Is Nothing Then Return Nothing
            Return _presentation.PresentedParameterHeader
        End Get
    End Property

    '''' <summary>
    '''' Gets or sets the presented parameter property of the presentation
    '''' </summary>
    '''' <value></value>
    '''' <returns></returns>
    '''' <remarks></remarks>
    Public Overridable Property PresentedParameterProperty() As API.Parameter.Parameter.ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
        <DebuggerNonUserCode()> Get
            ' Falls back to Value, the same property CreatePresentation chooses by default.
            If _presentation Is Nothing Then Return API.Parameter.Parameter.ParameterProperty.Value
            Return _presentation.PresentedParameterProperty
        End Get
        Set(ByVal value As API.Parameter.Parameter.ParameterProperty)
            If _presentation Is Nothing Then Exit Property
            ' No equality check, so every assignment raises PresentedParameterPropertyChanged.
            _presentation.PresentedParameterProperty = value
            RaisePresentedParameterPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Shadows Visible to hide it from the property grid, IntelliSense and designer serialization,
    ''' while reads and writes still go to the base control.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible() As Boolean
        <DebuggerNonUserCode()> Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#End Region

    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        ' Relays the presentation's source object event with this host as sender.
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    ''' <summary>
    ''' Raised whenever the presentation has reported a change
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationChanged()
        ' Overridable, so a subclass can add work around the notice or suppress it.
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationChanged

    ''' <summary>
    ''' Raised whenever the presented object of the presentation has changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged


    Private Sub _presentation_ToolSettingChanged(sender As Object, e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        ' Goes through the overridable raiser so a subclass can intercept setting changes before
        ' subscribers see them.
        RaisePresentationSettingChanged(e)
    End Sub

    ''' <summary>
    ''' Raised whenever a presentation tool setting has changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingChanged(sender As Object, e As Settings.DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

    ''' <summary>
    ''' Raised whenever a presentation toolsetting has been set (use it when the objects changes otherwise rather call RaisePresentationSettingChanged)
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationSettingsChanged()
        ' Called from the Settings setter when a different settings object is assigned.
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged


#Region "DeviceParameterPresentationTool"

    Public Overridable Sub RaisePresentedParameterChanged()
        ' Called from the PresentedParameter setter after the new name is stored.
        RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterChanged(sender As Object, e As EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterChanged

    Public Overridable Sub RaisePresentedParameterPropertyChanged()
        RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterPropertyChanged(sender As Object, e As EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged

    Private Sub _presentation_QueueParameterTask_2(ByVal e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
        ' This and the three handlers below pass the presentation's parameter events through
        ' overridable Raise methods, keeping the same arguments but changing the sender to this
        ' host.
        RaiseQueueParameterTaskRequired(e)
    End Sub

    Private Sub _presentation_ReadParameterCompleted_2(ByVal e As RaiseEventArgs) Handles _presentation.ReadParameterCompleted
        RaiseReadParameterCompleted(e)
    End Sub

    Private Sub _presentation_PresentingData_2(ByVal e As RaiseEventArgs) Handles _presentation.PresentingData
        RaisePresentingData(e)
    End Sub

    Private Sub _presentation_ParameterValueChanged_2(ByVal e As RaiseEventArgs) Handles _presentation.ParameterValueChanged
        RaiseParameterValueChanged(e)
    End Sub

    Public Overridable Sub RaiseQueueParameterTaskRequired(ByVal e As RaiseEventArgs)
        ' Subscribers receive the presentation's RaiseEventArgs unchanged.
        RaiseEvent QueueParameterTaskRequired(Me, e)
    End Sub

    Public Event QueueParameterTaskRequired(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.QueueParameterTaskRequired

    Public Overridable Sub RaiseReadParameterCompleted(ByVal e As RaiseEventArgs)
        RaiseEvent ReadParameterCompleted(Me, e)
    End Sub

    Public Event ReadParameterCompleted(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.ReadParameterCompleted

    Public Overridable Sub RaisePresentingData(ByVal e As RaiseEventArgs)
        ' Raised when the presentation reports PresentingData.
        RaiseEvent PresentingData(Me, e)
    End Sub

    Public Event PresentingData(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.PresentingData

    Public Overridable Sub RaiseParameterValueChanged(ByVal e As RaiseEventArgs)
        ' Raised when the presentation reports ParameterValueChanged.
        RaiseEvent ParameterValueChanged(Me, e)
    End Sub

    Public Event ParameterValueChanged(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.ParameterValueChanged


#End Region

End Class
End Namespace
