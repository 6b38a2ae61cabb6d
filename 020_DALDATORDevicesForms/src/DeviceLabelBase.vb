' Wraps a DevicePresentation in an abstract Windows Forms label and exposes it through the device
' presentation interfaces. The constructor creates the presentation with this label as owner.
' Because the backing field is declared WithEvents, each assignment moves the Handles wiring to
' the new instance, whose source-object and setting-change events are then re-raised with the
' label as sender. Settings and PresentedObject are read and written through the presentation.
' They return Nothing or do nothing when it is absent, and raise their own change events only when
' a different reference is stored.
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Interfaces

Namespace DALDATOR.Devices.Forms
<DebuggerDisplay("{ToString}")>
<ToolboxBitmap(GetType(Label))>
Public MustInherit Class DeviceLabelBase : Inherits Label : Implements IDeviceDesignModeProperty : Implements IDevicePresentationTool : Implements IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings)

#Region "General"

    Public Overrides Function ToString() As String
        Return String.Format("{0}", MyBase.Text)
    End Function


#End Region

#Region "Properties"


    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Assigning Presentation goes through its setter, so the WithEvents handlers are attached and
    ''' both PresentationChanged events fire during construction, before any outside code can have
    ''' subscribed to this label.
    ''' </summary>
    Public Sub New(py As Py)

        'handle control Presentation - all devices controls PyrTasks should reflect to this Define the PyrTask for button, The Settings, Main Device  
        Me.Presentation = New DevicePresentation(Me, py, Nothing)

        Me.AutoSize = True

        ' The text is cleared only when the presentation reports it is not in design mode, so at
        ' run time the label starts empty while the designer keeps its text.
        If Me.Presentation.DesignMode = False Then
            Me.Text = ""
        End If

    End Sub

    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property


#Region "IDeviceDesignModeProperty"
    ''' <summary>
    ''' Passes the base control's DesignMode flag to the presentation's default member and returns
    ''' that result, so Presentation must not be Nothing when this is read.
    ''' </summary>
    Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            Return Me.Presentation(MyBase.DesignMode)
        End Get
    End Property
#End Region

#End Region


#Region "Settings"


    Public Overridable ReadOnly Property DiscoverSettings As Settings.DevicePresentationSettings
        Get
            Return Me.Settings
        End Get
    End Property

    ''' <summary>
    ''' The getter yields Nothing when there is no presentation or when ToolSettings is not a
    ''' DevicePresentationSettings, a Nothing value included. The setter does nothing without a
    ''' presentation and raises PresentationSettingsChanged only when a different reference is
    ''' stored, so reassigning the same object is silent.
    ''' </summary>
    Public Overridable Property Settings As Settings.DevicePresentationSettings Implements IDevicePresentationToolSettings(Of Settings.DevicePresentationSettings).Settings
        Get
            If Me.Presentation Is Nothing Then Return Nothing
            If TypeOf Me.Presentation.ToolSettings Is Settings.DevicePresentationSettings = False Then Return Nothing
            Return Me.Presentation.ToolSettings
        End Get
        Set(value As Settings.DevicePresentationSettings)
            If Me.Presentation Is Nothing = False Then
                If Me.Presentation.ToolSettings Is value = False Then

                    Me.Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()

                End If
            End If
        End Set
    End Property

#End Region

#Region "Properties"

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, so the constructor, not form
    ''' code, supplies it. The setter ignores the same reference; a new non-Nothing instance first
    ''' raises its own change event, then this label raises PresentationChanged, also when set to
    ''' Nothing.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(value As DevicePresentation)
            If Me._presentation Is value = False Then
                Me._presentation = value
                If Me._presentation Is Nothing = False Then Me.Presentation.RaisePresentationChanged()
                RaisePresentationChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning this WithEvents field moves the Handles methods below from the old instance to the
    ''' new one; writing it directly skips the events raised by the Presentation setter.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation


    ''' <summary>
    ''' The value lives on the presentation, not the label: without a presentation the getter
    ''' returns Nothing and the setter discards the value, and PresentedObjectChanged follows only
    ''' after a different reference is stored.
    ''' </summary>
    Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
        Get
            If Me.Presentation Is Nothing Then Return Nothing
            Return Me.Presentation.PresentedObject
        End Get
        Set(value As Object)
            If Me.Presentation Is Nothing = False AndAlso Me.Presentation.PresentedObject IsNot value Then
                Me.Presentation.PresentedObject = value
                RaisePresentedObjectChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Since it shadows instead of overriding, callers holding a Label or Control reference reach
    ''' the base member directly, with the same effect.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#End Region

#Region "Control IDevicePresentationTool"
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

#Region "Presentation"
    Public Event PresentationSourceObjectRaiseEvent As IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged As IDevicePresentationTool.PresentationChangedEventHandler Implements IDevicePresentationTool.PresentationChanged

#End Region


#Region "PresentationObject"

    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged As IDevicePresentationTool.PresentedObjectChangedEventHandler Implements IDevicePresentationTool.PresentedObjectChanged

#End Region

#Region "DevicePresentationSetting"


    ''' <summary>
    ''' Forwards a change of a single setting inside the presentation, keeping its event arguments
    ''' but making this label the sender.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        Me.RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(e As Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged As IDevicePresentationTool.PresentationSettingChangedEventHandler Implements IDevicePresentationTool.PresentationSettingChanged

#End Region

#Region "DevicePresentationSettings"


    ''' <summary>
    ''' Signals that the whole settings object was replaced, as the Settings setter does, unlike
    ''' PresentationSettingChanged, which carries per-setting arguments.
    ''' </summary>
    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged As IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements IDevicePresentationTool.PresentationSettingsChanged

#End Region

#End Region

End Class
End Namespace
