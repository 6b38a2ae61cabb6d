' Displays one device parameter in a WinForms label by handing all of its state to a
' DeviceParameterPresentation held in a WithEvents field. The constructors build that presentation
' from a source object, a parameter name and a ParameterProperty (ActValue unless one is given),
' then attach a context menu and turn on AutoSize. Property setters write through to the
' presentation, ignore unchanged values or a missing presentation, and raise the matching change
' event on the label. Events from the presentation are re-raised with the label as sender. Two of
' them also act on the label: task requests queue a read, and completed reads update the label's
' text and colors.
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.API.Parameter.Parameter

Namespace DALDATOR.Devices.Forms
''' <summary>
''' The debugger shows ToString, which is the control's Name.
''' </summary>
<DebuggerDisplay("{ToString}")>
<ToolboxBitmap(GetType(Label))>
Public Class DeviceParameterLabel
    Inherits Label
    Implements IDeviceDesignModeProperty
    Implements IDevicePresentationTool
    Implements IDevicePresentationToolSettings(Of DeviceParameterSettings)
    Implements IDeviceParameterPresentationTool

    ''' <summary>
    ''' Returns the label itself; derived classes can override it to hand back a different control.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl As Control
        <DebuggerNonUserCode> Get
            Return Me
        End Get
    End Property

#Region "IDeviceDesignModeProperty"

    Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
        <DebuggerNonUserCode> Get
            Return Presentation(Me.DesignMode)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Exposes Settings through the base settings type, so it is Nothing whenever Settings is
    ''' Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
        <DebuggerNonUserCode> Get
            Return Settings
        End Get
    End Property

    Public Overridable Property Settings As DeviceParameterSettings Implements IDevicePresentationToolSettings(Of DeviceParameterSettings).Settings
        <DebuggerNonUserCode> Get
            ' Yields the presentation's ToolSettings only when they are DeviceParameterSettings or
            ' a derived type. Any other settings type gives Nothing, just as a missing
            ' presentation does.
            Return If(Presentation Is Nothing,
                               Nothing,
                               If(TypeOf Presentation.ToolSettings Is DeviceParameterSettings,
                               Presentation.ToolSettings,
                               Nothing
                               ))
        End Get
        Set(value As DeviceParameterSettings)
            ' With no presentation the assignment is silently dropped, and re-assigning the same
            ' instance (a reference comparison) raises nothing. Otherwise the settings are stored
            ' on the presentation and PresentationSettingsChanged fires.
            If Presentation Is Nothing OrElse
                Presentation.ToolSettings Is value Then Exit Property
            Presentation.ToolSettings = value
            RaisePresentationSettingsChanged()
        End Set
    End Property

    ''' <summary>
    ''' Kept out of the property grid and designer serialization; the constructor creates the
    ''' presentation instead of designer code.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
        <DebuggerNonUserCode> Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' Because of DirectCast, any DevicePresentation that is not a
            ' DeviceParameterPresentation throws InvalidCastException here. Nothing is accepted
            ' and clears the field.
            If Me._presentation Is value Then Exit Property
            _presentation = DirectCast(value, DeviceParameterPresentation)
            ' The new presentation raises its own change first and the label's PresentationChanged
            ' follows. Clearing to Nothing raises only the label's event.
            If _presentation IsNot Nothing Then Me.Presentation.RaisePresentationChanged()
            Me.RaisePresentationChanged()
        End Set
    End Property

#Region "WithEvents Presentation"

    ''' <summary>
    ''' Assigning a new object moves every Handles _presentation handler in this class from the old
    ''' presentation to the new one, so a replaced presentation no longer reaches the label.
    ''' </summary>
    Friend WithEvents _presentation As DeviceParameterPresentation

#Region "WithEvents _presentation"

    ''' <summary>
    ''' Re-raised with the label as sender, so subscribers never need a reference to the
    ''' presentation.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

#End Region

    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationChanged

    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

#Region "WithEvents _presentation ToolSettingChanged"

    ''' <summary>
    ''' Reports one setting changing inside the presentation. This is separate from
    ''' PresentationSettingsChanged, which fires only when the whole settings object is replaced
    ''' through Settings.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

#End Region

    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged

    Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
        <DebuggerNonUserCode> Get
            If Presentation Is Nothing Then Return Nothing
            Return Me.Presentation.PresentedObject
        End Get
        Set(ByVal value As Object)
            ' The comparison is by reference: setting the same object again raises nothing, and
            ' without a presentation the value is dropped.
            If Me.Presentation Is Nothing OrElse
               Me.Presentation.PresentedObject Is value Then Exit Property

            Me.Presentation.PresentedObject = value
            Me.RaisePresentedObjectChanged()
        End Set
    End Property

#End Region

#Region "IIMPACDeviceParameterPresentationTool Presentation"

#Region "IDeviceParameterPresentationTool Parameter"

    Public Overridable Property PresentedParameter As String Implements IDeviceParameterPresentationTool.PresentedParameter
        <DebuggerNonUserCode> Get
            If _presentation Is Nothing Then Return Nothing
            Return _presentation.PresentedParameter
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and "" as equal, so switching between them is a
            ' no-op that raises no PresentedParameterChanged.
            If _presentation Is Nothing OrElse
               _presentation.PresentedParameter = value Then Exit Property
            _presentation.PresentedParameter = value
            Me.RaisePresentedParameterChanged()
        End Set
    End Property

    ''' <summary>
    ''' Not part of any implemented interface; it is Nothing when no presentation is attached.
    ''' </summary>
    Public ReadOnly Property PresentedParameterHeader As ParameterHeader
        <DebuggerNonUserCode> Get
            If Me.Presentation Is Nothing Then Return Nothing
            Return _presentation.PresentedParameterHeader
        End Get
    End Property

    Public Overridable Property PresentedParameterProperty As ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
        <DebuggerNonUserCode> Get
            ' Without a presentation this reports ActValue, the same default the constructors use,
            ' instead of throwing.
            If _presentation Is Nothing Then Return ParameterProperty.ActValue
            Return _presentation.PresentedParameterProperty
        End Get
        Set(value As ParameterProperty)
            If _presentation Is Nothing OrElse
               _presentation.PresentedParameterProperty = value Then Exit Property
            _presentation.PresentedParameterProperty = value
            Me.RaisePresentedParameterPropertyChanged()
        End Set
    End Property

#End Region

#End Region

#Region "Overloads Property Visible"

    ''' <summary>
    ''' Shadows Control.Visible only to hide it from IntelliSense, the property grid and designer
    ''' serialization. Reads and writes pass straight to the base property, so behavior is
    ''' unchanged.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Visible As Boolean
        <DebuggerNonUserCode>
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#End Region

#Region "IDeviceParameterPresentationTool Events"

    Public Overridable Sub RaisePresentedParameterChanged()
        RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterChanged(sender As Object, e As EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterChanged

    Public Overridable Sub RaisePresentedParameterPropertyChanged()
        RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterPropertyChanged(sender As Object, e As EventArgs) Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged

    ''' <summary>
    ''' QueueParameterTaskRequired and ReadParameterCompleted each have two handlers in this class:
    ''' these forward the event outward, and the handlers at the end of the class act on the label.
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

    Public Event QueueParameterTaskRequired(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.QueueParameterTaskRequired

    Public Overridable Sub RaiseReadParameterCompleted(e As RaiseEventArgs)
        RaiseEvent ReadParameterCompleted(Me, e)
    End Sub

    Public Event ReadParameterCompleted(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.ReadParameterCompleted

    Public Overridable Sub RaisePresentingData(e As RaiseEventArgs)
        RaiseEvent PresentingData(Me, e)
    End Sub

    Public Event PresentingData(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.PresentingData

    Public Overridable Sub RaiseParameterValueChanged(e As RaiseEventArgs)
        RaiseEvent ParameterValueChanged(Me, e)
    End Sub

    Public Event ParameterValueChanged(sender As Object, e As RaiseEventArgs) Implements IDeviceParameterPresentationTool.ParameterValueChanged

#End Region

    Public Overrides Function ToString() As String
        Return $"{Name}"
    End Function

    Public Sub New()
        ' The designer needs a parameterless constructor. It creates a presentation with no source
        ' object and no parameter name, so the label starts unbound but never has a Nothing
        ' presentation.
        Me.New(CType(Nothing, Py), CType(Nothing, String))
    End Sub

    Public Sub New(ByVal pahd As ParameterHeader)
        Me.New(pahd, ParameterProperty.ActValue)
    End Sub

    Public Sub New(pahd As ParameterHeader, presentedparameterproperty As ParameterProperty)
        ' pahd must not be Nothing, because its SourceObject and ShortName are read at once.
        Me.New(pahd.SourceObject, pahd.ShortName, presentedparameterproperty)
    End Sub

    Public Sub New(py As Py, presentedparameter As String)
        Me.New(py, presentedparameter, ParameterProperty.ActValue)
    End Sub

    Public Sub New(py As Py, presentedparameter As String, presentedparameterproperty As ParameterProperty)
        ' CreatePresention is overridable and is called during construction, so a derived override
        ' runs before the derived constructor's body. The presentation exists before the context
        ' menu is built around Me.
        Me.Presentation = CreatePresention(py, presentedparameter, presentedparameterproperty)

        ContextMenuStrip = CreateDeviceParameterMenuStripContext()
        AutoSize = True
    End Sub

    Protected Overridable Function CreatePresention(py As Py, presentedparameter As String, presentedparameterproperty As ParameterProperty) As DevicePresentation
        ' The presentation receives the label as its owner, the source object, and new
        ' DeviceParameterSettings that carry the name, the property and three fixed flags.
        Return New DeviceParameterPresentation(Me, py, New DeviceParameterSettings(presentedparameter, presentedparameterproperty, False, True, False))
    End Function

    Protected Overridable Function CreateDeviceParameterMenuStripContext() As MenuStrip.DeviceParameterMenuStripContext
        Return New MenuStrip.DeviceParameterMenuStripContext(Me)
    End Function

#Region "Presentation WithEvents"

    Private Sub _presentation_QueueParameterTaskRequired(e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
        ' Has the presentation queue a read of the presented parameter property on behalf of this
        ' label.
        Presentation.Helper_QueueReadParameterProperty(Me, e)
    End Sub

    Private Sub _presentation_ReadParameterCompleted(e As RaiseEventArgs) Handles _presentation.ReadParameterCompleted
        ' Writes the read result as text using the current parameter name, property and
        ' ShowPresentedInfo setting. Presentation and its ToolSettings must be non-Nothing here,
        ' as both are dereferenced.
        Presentation.Helper_SetParentText(e, PresentedParameter, PresentedParameterProperty, Nothing, Presentation.ToolSettings.To().ToDeviceParameterSettings.ShowPresentedInfo)
        ' Colors are set from the same completed read, after the text.
        Presentation.Helper_SetParentForeBackColor(e, PresentedParameter)
    End Sub

#End Region

End Class
End Namespace
