' Hosts a device-discovery and file-loading panel and exposes it as a presentation tool that wraps
' one attached presentation object. The constructor adds status-strip items and docks the child
' controls. Most properties read from or write to the attached `_presentation`, and they return
' defaults when it is Nothing. Events raised by `_presentation` are raised again by this control
' with itself as sender, so listeners only need to subscribe here. Setters that change the
' presentation, settings, object, parameter or property also raise the matching change event on
' this control.
Imports DALDATOR.Framework.TrackbarDoubleControl.DigitalKnob
Imports DALDATOR.APN.Forms.Devices.Settings
Imports DALDATOR.Framework.CarSystemControl.Win
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms
Partial Public Class DevicePyrApp
    Implements IDeviceDesignModeProperty
    Implements IDevicePresentationTool
    Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)
    Implements IDeviceParameterPresentationTool


    ''' <summary>
    ''' Builds the status strip in a fixed order: a checkbox host, a separator, then a fixed-size,
    ''' left-aligned label host. Each host gets the form's font so the hosted controls match the
    ''' rest of the strip.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        StatusStrip1.Items.Add(
            New ToolStripControlHost(New DevicePyrShowDialogCheckBox(False)) With {
                .Font = Font,
                .Text = "Path (manual)"})
        StatusStrip1.Items.Add(New ToolStripSeparator)
        StatusStrip1.Items.Add(
            New ToolStripControlHost(
                New DevicePyrLastUsedFileLabel With {
                    .Font = Font,
                    .AutoSize = False,
                    .TextAlign = ContentAlignment.MiddleLeft}) With {
                .Font = Font})

        ' The Run button is set to auto-select its source object. The Cancel button takes its
        ' parent-activation behaviour from the Visible state.
        DeviceButtonRunDiscover1.Settings.bAutoSelectSourceObject = True
        DeviceButtonCancelDiscover1.Settings.ParentActivitateProperty = _
                DevicePresentationParentActivateProperty.Visible

        Panel1.Dock = DockStyle.Fill
        Panel1.Margin = New Padding(0, 1, 4, 1)
        ' The combo item height is computed once from the panel's current height, leaving a
        ' 6-pixel margin. For example, a 30-pixel panel gives 24-pixel items. Later resizes of the
        ' panel do not update this value.
        DeviceListComboBox1.ItemHeight = Panel1.Height - 6 'Magic numbers :p
        DeviceListComboBox1.Dock = DockStyle.Fill
        DeviceProgressBarDiscover1.Dock = DockStyle.Fill
        DeviceProgressBarFileLoad1.Dock = DockStyle.Fill

        DeviceButtonRunDiscover1.Dock = DockStyle.Fill
        DeviceButtonCancelDiscover1.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' The two progress bars are raised in z-order at load time, so they draw over the controls
    ''' they overlap. The file-load bar is raised second and therefore ends up above the discover
    ''' bar.
    ''' </summary>
    Private Sub DevicePyrApp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DeviceProgressBarDiscover1.BringToFront()
        DeviceProgressBarFileLoad1.BringToFront()
    End Sub

    ''' <summary>
    ''' After any of these four buttons is clicked, keyboard focus goes back to the device list
    ''' combo box instead of staying on the button.
    ''' </summary>
    Private Sub Focus_Click(sender As Object, e As EventArgs) Handles DeviceButtonRunDiscover1.Click, DeviceButtonCancelDiscover1.Click, DevicePyrPrintBackupAutoButton1.Click, DevicePyrDeleteBackupAutoButton1.Click
        DeviceListComboBox1.Focus()
    End Sub


#Region "Contract.IDeviceDesignModeProperty"

    ''' <summary>
    ''' Returns this control itself, for callers that need the tool as a plain Windows Forms
    ''' control.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl() As System.Windows.Forms.Control
        Get
            Return Me
        End Get
    End Property
    Private ReadOnly Property DesignMode() As Boolean Implements [Interfaces].IDeviceDesignModeProperty.DesignMode
        Get
            Return Presentation(MyBase.DesignMode)
        End Get
    End Property
#End Region

#Region "Contract.IDevicePresentationToolSettings(Of DiscoverSettings)"

    ''' <summary>
    ''' Another name for `Settings`. It returns exactly what `Settings` returns, including Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings() _
        As DevicePresentationSettings
        Get
            Return Settings
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Nothing in two cases: when no presentation is attached, and when the
    ''' presentation's tool settings are not of type `DevicePresentationSettings`.
    ''' </summary>
    Public Overridable Property Settings() As DevicePresentationSettings Implements [Interfaces].IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
        Get
            If (Presentation Is Nothing) Then
                Return Nothing
            ElseIf Not TypeOf Presentation.ToolSettings _
              Is DevicePresentationSettings Then
                Return Nothing
            End If

            Return Presentation.ToolSettings
        End Get
        Set(ByVal Value As DevicePresentationSettings)
            ' The setter does nothing when no presentation is attached. It also does nothing when
            ' the same settings instance is assigned again. Only a real reference change raises
            ' `PresentationSettingsChanged`.
            If Not (Presentation Is Nothing) _
              AndAlso Presentation.ToolSettings IsNot Value Then
                Presentation.ToolSettings = Value
                RaisePresentationSettingsChanged()
            End If
        End Set
    End Property
#End Region


#Region "Contract.IDevicePresentationTool"
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Presentation() As DevicePresentation Implements [Interfaces].IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(ByVal Value As DevicePresentation)
            ' Reassigning the same presentation is ignored. On a real change, the new presentation
            ' raises its own change event first, and then this control raises its event. When the
            ' presentation is cleared to Nothing, only this control's event is raised.
            If Not _presentation Is Value Then
                _presentation = Value
                If Not _presentation Is Nothing Then Presentation.RaisePresentationChanged()
                RaisePresentationChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever object is currently
    ''' assigned. Replacing it detaches the handlers from the old object and attaches them to the
    ''' new one.
    ''' </summary>
    Friend WithEvents _presentation As DeviceParameterPresentationComboBox
    ''' <summary>
    ''' The getter returns Nothing when no presentation is attached. The setter is ignored without a
    ''' presentation, and it is also ignored for the same reference. Otherwise it passes the object
    ''' to the presentation and raises `PresentedObjectChanged`.
    ''' </summary>
    Public Overridable Property PresentedObject() As Object Implements [Interfaces].IDevicePresentationTool.PresentedObject
        Get
            If Not (Presentation Is Nothing) Then
                Return Presentation.PresentedObject
            End If
            Return Nothing
        End Get

        Set(ByVal Value As Object)
            If Not (Presentation Is Nothing) _
              AndAlso Presentation.PresentedObject IsNot Value Then
                Presentation.PresentedObject = Value
                RaisePresentedObjectChanged()
            End If
        End Set

    End Property
    Public Event PresentationSourceObjectRaiseEvent(
        ByVal sender As System.Object, e As RaiseEventArgs _
        ) Implements [Interfaces].IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    ''' <summary>
    ''' Re-raises the presentation's source-object event with this control as sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged(
        ByVal sender As System.Object, e As System.EventArgs _
        ) Implements [Interfaces].IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(
        ByVal sender As System.Object, e As System.EventArgs _
        ) Implements [Interfaces].IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' A change to a single setting inside the presentation is forwarded with its original event
    ''' args. This is separate from `PresentationSettingsChanged`, which only fires when the whole
    ''' settings object is replaced.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(source As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged(
        ByVal sender As System.Object, e As DevicePresentationSettingChangedEventArgs _
        ) Implements [Interfaces].IDevicePresentationTool.PresentationSettingChanged
    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged(
        ByVal sender As System.Object, e As System.EventArgs _
        ) Implements [Interfaces].IDevicePresentationTool.PresentationSettingsChanged
#End Region

#Region "Contract.IDeviceParameterPresentationTool"
    ''' <summary>
    ''' Shadows the base `Visible` property only to hide it from the property grid, the editor and
    ''' designer serialization. Reading and writing still go straight to the base control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overridable Sub RaisePresentedParameterChanged()
        RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedParameterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDeviceParameterPresentationTool.PresentedParameterChanged
    Public Overridable Sub RaisePresentedParameterPropertyChanged()
        RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDeviceParameterPresentationTool.PresentedParameterPropertyChanged
    ''' <summary>
    ''' Returns Nothing when no presentation is attached. Unlike `PresentedObject`, the setter does
    ''' not compare values, so every assignment made while a presentation is attached raises
    ''' `PresentedParameterChanged`.
    ''' </summary>
    Public Overridable Property PresentedParameter() As String Implements Interfaces.IDeviceParameterPresentationTool.PresentedParameter
        Get
            If Me._presentation Is Nothing _
              Then Return Nothing

            Return Me._presentation.PresentedParameter
        End Get
        Set(ByVal Value As String)
            If Not Me._presentation Is Nothing Then
                Me._presentation.PresentedParameter = Value
                Me.RaisePresentedParameterChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of the header for the presented parameter. It is Nothing when no presentation
    ''' is attached.
    ''' </summary>
    Public ReadOnly Property PresentedParameterHeader() As ParameterHeader
        Get
            If Presentation Is Nothing Then Return Nothing
            Return Me._presentation.PresentedParameterHeader
        End Get
    End Property
    Public Event ReadParameterCompleted(
        ByVal sender As System.Object, e As RaiseEventArgs _
        ) Implements Interfaces.IDeviceParameterPresentationTool.ReadParameterCompleted

    Public Event PresentingData(
        ByVal sender As System.Object, e As RaiseEventArgs _
        ) Implements Interfaces.IDeviceParameterPresentationTool.PresentingData


    ''' <summary>
    ''' These four handlers forward the presentation's queue-task, read-completed, presenting-data
    ''' and value-changed notifications. Each passes the same `RaiseEventArgs` to the matching Raise
    ''' method, which raises this control's event with Me as sender.
    ''' </summary>
    Private Sub _presentation_QueueParameterTask_2(e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
        RaiseQueueParameterTaskRequired(e)
    End Sub
    Private Sub _presentation_ReadParameterCompleted_2(e As RaiseEventArgs) Handles _presentation.ReadParameterCompleted
        RaiseReadParameterCompleted(e)
    End Sub
    Private Sub _presentation_PresentingData_2(e As RaiseEventArgs) Handles _presentation.PresentingData
        RaisePresentingData(e)
    End Sub
    Private Sub _presentation_ParameterValueChanged_2(e As RaiseEventArgs) Handles _presentation.ParameterValueChanged
        RaiseParameterValueChanged(e)
    End Sub


    Public Overridable Sub RaiseQueueParameterTaskRequired(e As RaiseEventArgs)
        RaiseEvent QueueParameterTaskRequired(Me, e)
    End Sub
    Public Event QueueParameterTaskRequired(
        ByVal sender As System.Object, e As RaiseEventArgs _
        ) Implements [Interfaces].IDeviceParameterPresentationTool.QueueParameterTaskRequired

    Public Overridable Sub RaiseReadParameterCompleted(e As RaiseEventArgs)
        RaiseEvent ReadParameterCompleted(Me, e)
    End Sub
    Public Overridable Sub RaisePresentingData(e As RaiseEventArgs)
        RaiseEvent PresentingData(Me, e)
    End Sub

    ''' <summary>
    ''' Without a presentation the getter falls back to `ParameterProperty.Value`, so callers never
    ''' receive an empty value. The setter has no effect in that case. With a presentation attached,
    ''' the setter raises `PresentedParameterPropertyChanged` on every assignment, even when the
    ''' value is unchanged.
    ''' </summary>
    Public Overridable Property PresentedParameterProperty() As API.Parameter.Parameter.ParameterProperty Implements [Interfaces].IDeviceParameterPresentationTool.PresentedParameterProperty
        Get
            If Me._presentation Is Nothing Then Return API.Parameter.Parameter.ParameterProperty.Value
            Return Me._presentation.PresentedParameterProperty
        End Get
        Set(ByVal value As API.Parameter.Parameter.ParameterProperty)
            If Not Me._presentation Is Nothing Then
                Me._presentation.PresentedParameterProperty = value
                Me.RaisePresentedParameterPropertyChanged()
            End If
        End Set
    End Property


    Public Event ParameterValueChanged(
        ByVal sender As System.Object, e As RaiseEventArgs _
        ) Implements Interfaces.IDeviceParameterPresentationTool.ParameterValueChanged

    ''' <summary>
    ''' Raise methods are Overridable, so a derived tool can intercept or add to a forwarded
    ''' notification before listeners see it.
    ''' </summary>
    Public Overridable Sub RaiseParameterValueChanged(e As RaiseEventArgs)
        RaiseEvent ParameterValueChanged(Me, e)
    End Sub


#End Region


End Class
End Namespace
