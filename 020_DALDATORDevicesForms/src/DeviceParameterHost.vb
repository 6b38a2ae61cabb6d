' Hosts a device parameter presentation inside a Windows Forms user control. The constructor
' builds a DeviceParameterPresentation through CreatePresentation, then ctr lays out the designer
' components, applies default settings, claims the child presentation tools and attaches a context
' menu. Nearly every public property forwards to that presentation and returns a fixed fallback
' when none is set. Events raised by the presentation arrive through the WithEvents field and are
' re-raised with the host as sender, so listeners only need to subscribe to the control.
' CreatePresentation must run before ctr, because ctr reads both Settings and Presentation.
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.MenuStrip
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Controls.Interfaces


Namespace DALDATOR.Devices.Forms

    ''' <summary>
    ''' The debugger shows ToString, which returns the control's Name.
    ''' </summary>
    <DebuggerDisplay("{ToString}")> _
    <ToolboxBitmap(GetType(UserControl))> _
    <ToolboxItem(False)> _
    Public Class DeviceParameterHost
        Inherits UserControl
        Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDeviceParameterPresentationTool, IDevicePresentationToolSettings(Of DeviceParameterSettings)

        ''' <summary>
        ''' Returns the host itself; a derived class can override it to return another control.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl() As Control
            <DebuggerNonUserCode()> Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                If Presentation Is Nothing Then
                    Return False
                End If
                Return Presentation(Me.DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Returns the same object as Settings, widened to DevicePresentationSettings, and so is
        ''' Nothing in the same cases.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings
            <DebuggerNonUserCode()> Get
                Return Settings
            End Get
        End Property

        ''' <summary>
        ''' The getter yields Nothing when there is no presentation or when ToolSettings holds some
        ''' other settings type. The setter does nothing without a presentation and raises
        ''' PresentationSettingsChanged only when a different instance is assigned.
        ''' </summary>
        Public Overridable Property Settings() As DeviceParameterSettings Implements IDevicePresentationToolSettings(Of DeviceParameterSettings).Settings
            <DebuggerNonUserCode()> Get
                If Presentation Is Nothing Then
                    Return Nothing
                End If
                If TypeOf Presentation.ToolSettings Is DeviceParameterSettings Then
                    Return Presentation.ToolSettings
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As DeviceParameterSettings)
                If Presentation IsNot Nothing Then
                    If Presentation.ToolSettings IsNot value Then
                        Presentation.ToolSettings = value
                        RaisePresentationSettingsChanged()
                    End If
                End If
            End Set
        End Property


        ''' <summary>
        ''' Kept out of the property grid and out of designer-generated code; the constructor
        ''' creates the presentation in code.
        ''' </summary>
        <BrowsableAttribute(False)> _
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public Overridable Property Presentation() As DevicePresentation Implements IDevicePresentationTool.Presentation
            <DebuggerNonUserCode()> Get
                Return _presentation
            End Get
            Set(ByVal value As DevicePresentation)
                ' On a real change, the new presentation raises its own PresentationChanged first
                ' and the host raises PresentationChanged second; the host event also fires when
                ' the value is Nothing. The backing field is declared as
                ' DeviceParameterPresentation, so the assigned value has to be of that type.
                If _presentation IsNot value Then
                    _presentation = value
                    If _presentation IsNot Nothing Then
                        Presentation.RaisePresentationChanged()
                    End If

                    RaisePresentationChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' WithEvents lets the Handles clauses below follow whichever presentation is currently
        ''' assigned; replacing the field detaches the handlers from the old one.
        ''' </summary>
        Friend WithEvents _presentation As DeviceParameterPresentation

        Public Overridable Property PresentedObject() As Object Implements IDevicePresentationTool.PresentedObject
            <DebuggerNonUserCode()> Get
                If Presentation IsNot Nothing Then
                    Return Presentation.PresentedObject
                End If
                Return Nothing
            End Get
            Set(ByVal value As Object)
                ' Assigning the same object again raises nothing, and without a presentation the
                ' value is dropped.
                If Presentation IsNot Nothing AndAlso Presentation.PresentedObject IsNot value Then
                    Presentation.PresentedObject = value
                    RaisePresentedObjectChanged()
                End If
            End Set
        End Property


        Public Overridable Property PresentedParameter() As String Implements IDeviceParameterPresentationTool.PresentedParameter
            <DebuggerNonUserCode()> Get
                If _presentation Is Nothing Then
                    Return Nothing
                End If
                Return _presentation.PresentedParameter
            End Get
            Set(ByVal value As String)
                ' Unlike PresentedObject, this raises PresentedParameterChanged on every
                ' assignment while a presentation exists, even when the name is unchanged.
                If _presentation IsNot Nothing Then
                    _presentation.PresentedParameter = value
                    RaisePresentedParameterChanged()
                End If
            End Set
        End Property

        Public ReadOnly Property PresentedParameterHeader() As ParameterHeader
            <DebuggerNonUserCode()> Get
                If Presentation Is Nothing Then
                    Return Nothing
                End If
                Return _presentation.PresentedParameterHeader
            End Get
        End Property
        Public Overridable Property PresentedParameterProperty() As API.Parameter.Parameter.ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
            <DebuggerNonUserCode()> Get
                ' Without a presentation the getter reports READ_VALUE_PARAMETER, the same
                ' property that CreatePresentation passes to a new presentation.
                If _presentation Is Nothing Then
                    Return API.Parameter.Parameter.ParameterProperty.READ_VALUE_PARAMETER
                End If
                Return _presentation.PresentedParameterProperty
            End Get
            Set(ByVal value As API.Parameter.Parameter.ParameterProperty)
                If _presentation IsNot Nothing Then
                    _presentation.PresentedParameterProperty = value
                    RaisePresentedParameterPropertyChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shadows Visible only to hide it from the property grid, designer serialization and
        ''' IntelliSense; reads and writes go straight to the base control.
        ''' </summary>
        <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Shadows Property Visible() As Boolean
            <DebuggerNonUserCode()> Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Re-raises the presentation's source-object event with the host as sender.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationChanged(sender As System.Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged
        ''' <summary>
        ''' Two handlers are attached to ToolSettingChanged. This one re-raises it as the
        ''' interface's PresentationSettingChanged, and the one at the end of the class raises
        ''' PresentationToolSettingChanged, so each change reaches subscribers of both events.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(sender As System.Object, e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub


        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub

        Public Event PresentationSettingChanged(sender As System.Object, e As Settings.DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationSettingsChanged(sender As System.Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
        Public Overridable Sub RaisePresentedParameterChanged()
            RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedParameterChanged(sender As Object, e As EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterChanged

        Public Overridable Sub RaisePresentedParameterPropertyChanged()
            RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedParameterPropertyChanged(sender As System.Object, e As System.EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged

        ''' <summary>
        ''' The four handlers below pass the presentation's parameter events on through the
        ''' overridable Raise methods, so a derived host can intercept any one of them by overriding
        ''' its Raise method.
        ''' </summary>
        Private Sub _presentation_QueueParameterTask_2(ByVal e As Devices.RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
            RaiseQueueParameterTaskRequired(e)
        End Sub

        Private Sub _presentation_ReadParameterCompleted_2(ByVal e As Devices.RaiseEventArgs) Handles _presentation.ReadParameterCompleted
            RaiseReadParameterCompleted(e)
        End Sub

        Private Sub _presentation_PresentingData_2(ByVal e As Devices.RaiseEventArgs) Handles _presentation.PresentingData
            RaisePresentingData(e)
        End Sub

        Private Sub _presentation_ParameterValueChanged_2(ByVal e As Devices.RaiseEventArgs) Handles _presentation.ParameterValueChanged
            RaiseParameterValueChanged(e)
        End Sub

        Public Overridable Sub RaiseQueueParameterTaskRequired(ByVal e As Devices.RaiseEventArgs)
            RaiseEvent QueueParameterTaskRequired(Me, e)
        End Sub

        Public Event QueueParameterTaskRequired(sender As System.Object, e As Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.QueueParameterTaskRequired

        Public Overridable Sub RaiseReadParameterCompleted(ByVal e As Devices.RaiseEventArgs)
            RaiseEvent ReadParameterCompleted(Me, e)
        End Sub

        Public Event ReadParameterCompleted(sender As System.Object, e As Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.ReadParameterCompleted

        Public Overridable Sub RaisePresentingData(ByVal e As Devices.RaiseEventArgs)
            RaiseEvent PresentingData(Me, e)
        End Sub

        Public Event PresentingData(sender As System.Object, e As Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.PresentingData

        Public Overridable Sub RaiseParameterValueChanged(ByVal e As Devices.RaiseEventArgs)
            RaiseEvent ParameterValueChanged(Me, e)
        End Sub

        Public Event ParameterValueChanged(sender As System.Object, e As Devices.RaiseEventArgs) Implements IDeviceParameterPresentationTool.ParameterValueChanged

        Public Overrides Function ToString() As String
            ' Interpolating Name gives an empty string when Name is Nothing.
            Return $"{Name}"
        End Function
        Private Sub Button1_Click(sender As Object, e As EventArgs)
            Me.Dispose()
        End Sub

        Public Sub New()
            ' Builds a host with no source object and no parameter; CreatePresentation still runs
            ' with both values as Nothing.
            Me.New(Nothing, Nothing)
        End Sub

        Public Sub New(ByVal pahd As ParameterHeader)
            ' Takes the source object and short name from the header, so pahd must not be Nothing,
            ' since it is dereferenced before any other step.
            Me.New(pahd.SourceObject, pahd.ShortName)
        End Sub
        Public Sub New(ByVal py As Py, ByVal presentedparameter As String)

            ' CreatePresentation is overridable and called from this constructor, so an override
            ' in a derived class runs before that class's own field initializers and constructor
            ' body.
            Presentation = CreatePresentation(py, presentedparameter)
            ctr()
        End Sub

        Protected Overridable Function CreatePresentation(ByVal py As Py, ByVal presentedparameter As String) As DevicePresentation
            Return New DeviceParameterPresentation(Me, py, presentedparameter, API.Parameter.Parameter.ParameterProperty.READ_VALUE_PARAMETER)
        End Function


        Protected Overridable Sub ctr()
            ' Order matters here: InitializeComponent creates the child controls that
            ' SetParentParentTool walks afterwards. The With block needs Settings to be
            ' non-Nothing, which holds only when the new presentation's ToolSettings is a
            ' DeviceParameterSettings.
            Me.InitializeComponent()

            With Me.Settings
                .DAQ = False
                .Masked = True
                .ShowPresentedInfo = False
            End With

            SetParentParentTool()

            ' The host's menu is attached after the child tools have had their own context menus
            ' cleared by SetParentParentTool.
            Me.ContextMenuStrip = CreateContextMenuStrip()
        End Sub

        Protected Overridable Function CreateContextMenuStrip() As ContextMenuStrip
            Return New DeviceParameterMenuStripContext(Me)
        End Function

        ''' <summary>
        ''' Marks this host's presentation as the container before the child tools are marked as
        ''' non-containers.
        ''' </summary>
        Protected Sub SetParentParentTool()
            Presentation.IsContainerTool = True
            SetParentParentTool(Me.Controls)
        End Sub

        ''' <summary>
        ''' Only direct children are visited; tools nested inside panels or other containers are not
        ''' reached. Each tool gets this host as its ParentParentTool, stops acting as a container,
        ''' and loses its own context menu and text. Because c is typed Object here, c.Presentation
        ''' is resolved through late binding.
        ''' </summary>
        Private Sub SetParentParentTool(ByVal cs As Control.ControlCollection)
            For Each c In cs
                If TypeOf c Is IDevicePresentationTool Then
                    With CType(c, IDevicePresentationTool)
                        c.Presentation.ParentParentTool = Me
                        .Presentation.IsContainerTool = False
                        CType(c, Control).ContextMenuStrip = Nothing
                        CType(c, Control).Text = String.Empty
                    End With
                End If
            Next
        End Sub


        Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As EventArgs) Handles _presentation.SetVisible
            ' The event passes a String by reference, so assigning IsVisible converts the Boolean
            ' to its text, True or False.
            value = Presentation.IsVisible
        End Sub

        ''' <summary>
        ''' Raised for the same changes as PresentationSettingChanged, but this event belongs to
        ''' none of the implemented interfaces.
        ''' </summary>
        Public Event PresentationToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs)
        Private Sub _presentation_ToolSettingChanged_2(sender As Object, e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaiseEvent PresentationToolSettingChanged(Me, e)
        End Sub

    End Class

End Namespace
