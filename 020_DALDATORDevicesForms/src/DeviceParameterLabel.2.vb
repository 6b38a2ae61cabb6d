Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.API.Parameter
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
    ''' <summary>
    ''' Label that shows one parameter of the presented object. Reading, text and colours come from
    ''' its DeviceParameterPresentation, and the presentation's events are raised again with this
    ''' label as sender.
    ''' </summary>
    <Global.System.Drawing.ToolboxBitmap(GetType(Global.System.Windows.Forms.Label))> <System.Diagnostics.DebuggerDisplay("{ToString}")> Public Class DeviceParameterLabel
        Inherits Global.System.Windows.Forms.Label
        Implements iDeviceDesignModeProperty, iDevicePresentationTool, iDevicePresentationToolSettings(Of DeviceParameterSettings), iDeviceParameterPresentationTool
        ''' <summary>
        ''' Defines a Cast to make the implemented interfaces available
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl() As Global.System.Windows.Forms.Control
            Get
                Return Me
            End Get
        End Property
        Private ReadOnly Property DesignMode1() As Boolean Implements iDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation(DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Returns the settings object to use with the DiscoverSettings() method
        ''' </summary>
        ''' <remarks>
        ''' This enables multiple settings 
        ''' </remarks>
        Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings Implements iDevicePresentationToolSettings(Of DeviceParameterSettings).DiscoverSettings
            Get
                Return Settings
            End Get
        End Property

        ''' <summary>
        ''' Enables strogly typed access to the presentation settings
        ''' </summary>
        ''' <remarks>
        ''' The Settings in DevicePresentation can hold only one Objcet a a time. That is a default programming for that kind of objects and can't be modified. To provide stroing multiple setings use the DiscoverSettings() method, implement an own Interface for your Settings and cast it in the aproppriate way.
        ''' </remarks>
        Public Overridable Property Settings() As DeviceParameterSettings Implements iDevicePresentationToolSettings(Of DeviceParameterSettings).Settings
            Get
                ' Returns Nothing instead of throwing when there is no presentation or its
                ' settings are of another type. Callers must handle Nothing.
                If IsNothing(Presentation) Then Return Nothing
                If Not TypeOf Presentation.ToolSettings Is DeviceParameterSettings Then Return Nothing
                Return CType(Presentation.ToolSettings, DeviceParameterSettings)
            End Get
            Set(value As DeviceParameterSettings)
                ' Without a presentation the value is dropped silently and no event is raised.
                If IsNothing(Presentation) Then Exit Property
                ' Compared by reference. A different instance with equal content still replaces
                ' the settings and raises PresentationSettingsChanged.
                If Not Presentation.ToolSettings Is value Then
                    Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If

            End Set
        End Property
        ''' <summary>
        ''' This Presentation  will be assiged automatically to the control by code
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False), Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Overridable Property Presentation As DevicePresentation Implements iDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' Compared by reference, so assigning the same instance again raises no events.
                If Not _presentation Is value Then
                    _presentation = value
                    If _presentation IsNot Nothing Then
                        ' The presentation raises its own PresentationChanged before this control
                        ' does, so its listeners are notified first.
                        Presentation.RaisePresentationChanged()
                    End If
                    Me.RaisePresentationChanged()
                End If

            End Set
        End Property
#Region "Strogly typed access to the Presentation object"
        ''' <summary>
        ''' Declared as DeviceParameterPresentation, so the Presentation setter accepts only that
        ''' type or Nothing. Any other DevicePresentation fails the narrowing conversion with an
        ''' InvalidCastException.
        ''' </summary>
        Friend WithEvents _presentation As DeviceParameterPresentation
        ''' <summary>
        ''' Enables access to the contained Py
        ''' </summary>
        ''' <value>A Py object or derived type</value>
        ''' <returns>A Py object or derived type</returns>
        Public Overridable Property PresentedObject As Object Implements iDevicePresentationTool.PresentedObject
            Get
                If Presentation IsNot Nothing Then Return Presentation.PresentedObject
                Return Nothing
            End Get
            Set(value As Object)
                ' With no presentation the assignment is ignored. The event is raised only when a
                ' different instance is stored.
                If Not Presentation Is Nothing Then
                    If Presentation.PresentedObject IsNot value Then
                        Presentation.PresentedObject = value
                        Me.RaisePresentedObjectChanged()
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Enables access to the presentedparameter property
        ''' </summary>
        Public Overridable Property PresentedParameter As String Implements iDeviceParameterPresentationTool.PresentedParameter
            Get
                If _presentation Is Nothing Then Return Nothing
                Return _presentation.PresentedParameter
            End Get
            Set(value As String)
                ' Unlike PresentedObject, this raises PresentedParameterChanged on every
                ' assignment, even when the name is unchanged.
                If _presentation IsNot Nothing Then
                    _presentation.PresentedParameter = value
                    RaisePresentedParameterChanged()
                End If

            End Set
        End Property
        ''' <summary>
        ''' Enables access to the presentedparameterheader property
        ''' </summary>
        Public ReadOnly Property PresentedParameterHeader As ParameterHeader Implements iDeviceParameterPresentationTool.PresentedParameterHeader
            Get
                If IsNothing(Presentation) = True Then Return Nothing
                Return _presentation.PresentedParameterHeader
            End Get
        End Property
        ''' <summary>
        ''' Enables access to the presentedparameter.property
        ''' </summary>
        Public Overridable Property PresentedParameterProperty As Parameter.ParameterProperty Implements iDeviceParameterPresentationTool.PresentedParameterProperty
            Get
                ' With no presentation this reports Value, the same default the constructors use.
                If _presentation Is Nothing Then Return Parameter.ParameterProperty.Value
                Return _presentation.PresentedParameterProperty
            End Get
            Set(value As Parameter.ParameterProperty)
                If _presentation IsNot Nothing Then
                    _presentation.PresentedParameterProperty = value
                    RaisePresentedParameterPropertyChanged()
                End If

            End Set
        End Property
#End Region
#Region "Hide Visible behaviour for this Label because Visibile don't work if set in  designer code"
        ''' <summary>
        ''' gets the value if the control isvisible or not
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False), Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never), Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Shadows Property Visible As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
#End Region
        ''' <summary>
        ''' Is raised trough a Call from the Presentation CHild
        ''' </summary>
        ''' <remarks>
        ''' Enables to change the way a raising event will be handled in a co tainer
        ''' </remarks>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            ' Forwarded with this label as sender, so containers can handle it as if the label
            ' raised it.
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        ''' <summary>
        ''' Raised before the Source Objectr here will raised Event from the Presentation.
        ''' </summary>
        ''' <remarks>
        ''' Has to be substituded in container Tools to handle with Events and change the Presentation of the Event args. This is nessesary to guaranty the tool to perform the same on Handling the raised events as without restriction the source object will do. 
        ''' </remarks>
        Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements iDevicePresentationTool.PresentationSourceObjectRaiseEvent
#Region "bindable events preset design help"
        ''' <summary>
        ''' Raises PresentationChanged when the Presentation is assigned
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Overridable Sub RaisePresentationChanged() Implements iDevicePresentationTool.RaisePresentationChanged
            RaiseEvent PresentationChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the Presentation changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Event PresentationChanged(sender As Object, e As Global.System.EventArgs) Implements iDevicePresentationTool.PresentationChanged

        ''' <summary>
        ''' Is Raised when the value of PresentedObject changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Overridable Sub RaisePresentedObjectChanged() Implements iDevicePresentationTool.RaisePresentedObjectChanged
            RaiseEvent PresentedObjectChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the value of PresentedObject changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Event PresentedObjectChanged(sender As Object, e As Global.System.EventArgs) Implements iDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Raised if Settings in the Presentation changed
        ''' </summary>
        ''' <remarks>Is not Bubbling up to the parent Tool, need to be handled on the parent Tool manually</remarks>
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            ' Forwarded only to this label's own listeners. A parent tool has to subscribe itself.
            RaisePresentationSettingChanged(e)
        End Sub
        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs) Implements iDevicePresentationTool.RaisePresentationSettingChanged
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements iDevicePresentationTool.PresentationSettingChanged
        Public Overridable Sub RaisePresentationSettingsChanged() Implements iDevicePresentationTool.RaisePresentationSettingsChanged
            RaiseEvent PresentationSettingsChanged(Me, System.EventArgs.Empty)
        End Sub
        Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements iDevicePresentationTool.PresentationSettingsChanged


        ''' <summary>
        ''' Is Raised when the value of PresentedParameter changes
        ''' </summary>
        Public Overridable Sub RaisePresentedParameterChanged() Implements iDeviceParameterPresentationTool.RaisePresentedParameterChanged
            RaiseEvent PresentedParameterChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the value of PresentedParameter changes
        ''' </summary>
        Public Event PresentedParameterChanged(sender As Object, e As EventArgs) Implements iDeviceParameterPresentationTool.PresentedParameterChanged
        ''' <summary>
        ''' Is Raised when the value of PresentedParameterProperty changes
        ''' </summary>
        Public Overridable Sub RaisePresentedParameterPropertyChanged() Implements iDeviceParameterPresentationTool.RaisePresentedParameterPropertyChanged
            RaiseEvent PresentedParameterPropertyChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the value of PresentedParameterProperty changes
        ''' </summary>
        Public Event PresentedParameterPropertyChanged(sender As Object, e As EventArgs) Implements iDeviceParameterPresentationTool.PresentedParameterPropertyChanged

#End Region
        ''' <summary>
        ''' These four handlers re-raise the presentation's events with this label as sender.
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
        Public Overridable Sub RaiseQueueParameterTaskRequired(e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.RaiseQueueParameterTaskRequired
            RaiseEvent QueueParameterTaskRequired(Me, e)
        End Sub
        Public Event QueueParameterTaskRequired(sender As Object, e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.QueueParameterTaskRequired
        Public Overridable Sub RaiseReadParameterCompleted(e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.RaiseReadParameterCompleted
            RaiseEvent ReadParameterCompleted(Me, e)
        End Sub
        Public Event ReadParameterCompleted(sender As Object, e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.ReadParameterCompleted
        Public Overridable Sub RaisePresentingData(e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.RaisePresentingData
            RaiseEvent PresentingData(Me, e)
        End Sub
        Public Event PresentingData(sender As Object, e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.PresentingData
        Public Overridable Sub RaiseParameterValueChanged(e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.RaiseParameterValueChanged
            RaiseEvent ParameterValueChanged(Me, e)
        End Sub
        Public Event ParameterValueChanged(sender As Object, e As RaiseEventArgs) Implements iDeviceParameterPresentationTool.ParameterValueChanged

        ''' <summary>
        ''' Used by DebuggerDisplay. Empty until the control has a Name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}", Me.Name)
        End Function
        ''' <summary>
        ''' Parameterless constructor for the designer, with no presented object and no parameter.
        ''' </summary>
        Public Sub New()
            ' The typed Nothing values pick the (Py, String) overload. A bare Nothing would not
            ' decide between the two-argument constructors.
            Me.New(CType(Nothing, Py), CType(Nothing, String))
        End Sub
        Public Sub New(pahd As ParameterHeader)
            Me.New(pahd, Parameter.ParameterProperty.Value)
        End Sub
        Public Sub New(pahd As ParameterHeader, presentedparameterproperty As Parameter.ParameterProperty)
            ' pahd must not be Nothing, because its members are read here before the label exists.
            Me.New(pahd.SourceObject, pahd.ShortName, presentedparameterproperty)
        End Sub
        Public Sub New(py As Py, presentedparameter As String)
            Me.New(py, presentedparameter, Parameter.ParameterProperty.Value)
        End Sub
        ''' <summary>
        ''' PresentationChanged is raised from here, during construction, before any outside handler
        ''' can be attached. Overrides of the Raise methods run before a derived class's constructor
        ''' body.
        ''' </summary>
        Public Sub New(py As Py, presentedparameter As String, presentedparameterproperty As Parameter.ParameterProperty)
            MyBase.New()
            ' The presentation is assigned before the context menu is built, and the menu receives
            ' this label.
            Presentation = CreatePresention(py, presentedparameter, presentedparameterproperty)
            Me.ContextMenuStrip = CreateDeviceParameterMenuStripContext()
            ' AutoSize lets the label grow to fit whatever text the presentation writes.
            Me.AutoSize = True
        End Sub

        ''' <summary>
        ''' Is called on initializing process to create the Presentation for the tool
        ''' </summary>
        ''' <remarks>Overwrite this method if you need to create your own settings  object and configire it.
        ''' You can change the parametrisation and provide overloads with your own settings. To provide the desired
        ''' behaviour override the presentation</remarks>
        Protected Overridable Function CreatePresention(py As Py, presentedparameter As String, presentedparameterproperty As Parameter.ParameterProperty) As DevicePresentation
            ' Override to supply a different presentation or settings. Each call builds a new
            ' settings object, so labels never share settings.
            Return New DeviceParameterPresentation(Me, py, New DeviceParameterSettings(presentedparameter, presentedparameterproperty, False, True, False))
        End Function
        Protected Overridable Function CreateDeviceParameterMenuStripContext() As MenuStrip.DeviceParameterMenuStripContext
            Return New MenuStrip.DeviceParameterMenuStripContext(Me)
        End Function


        ''' <summary>
        ''' A second handler on the same event: it queues the read of the presented parameter
        ''' property through the presentation.
        ''' </summary>
        Private Sub _presentation_QueueParameterTaskRequired(e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
            Presentation.Helper_QueueReadParameterProperty(Me, e)
        End Sub
        ''' <summary>
        ''' Once the read completes, the label text and colours are set from the result.
        ''' </summary>
        Private Sub _presentation_ReadParameterCompleted(e As RaiseEventArgs) Handles _presentation.ReadParameterCompleted
            ' ShowPresentedInfo from the current settings decides whether extra information is
            ' added to the text.
            Presentation.Helper_SetParentText(e, Me.PresentedParameter, Me.PresentedParameterProperty, Nothing, Presentation.ToolSettings.To().ToDeviceParameterSettings.ShowPresentedInfo)
            Presentation.Helper_SetParentForeBackColor(e, Me.PresentedParameter)
        End Sub
    End Class
End Namespace
