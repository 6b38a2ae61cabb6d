' Shows one device parameter as an editable text box with auto-completion. All parameter logic
' lives in a DeviceParameterPresentationComboBox that each constructor creates and stores in the
' WithEvents field. The text box then reacts to that object's events: it clears itself while data
' is being prepared, and fills text, suggestions and enabled state when data arrives. It sends the
' typed text back when Enter is pressed. Most other members pass property reads and writes through
' to the presentation, or re-raise its events with this control as sender, so callers only ever
' deal with the control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports DALDATOR.API.Parameter
Imports DALDATOR.Devices
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
''' <summary>Kombinační pole data parametru značící celek</summary>
<ToolboxBitmap(GetType(TextBox))>
Public Class DeviceParameterTextBox
    Inherits TextBox
    Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of DevicePresentationSettings), IDeviceParameterPresentationTool

    ''' <summary>Prezentační nástroj</summary>
    Friend WithEvents _presentation As DeviceParameterPresentationComboBox
    ''' <summary>
    ''' Parameterless constructor, as the designer needs; the presentation starts with no source
    ''' object or parameter bound.
    ''' </summary>
    Sub New()
        MyBase.New
        ' Going through the Presentation setter raises PresentationChanged during construction,
        ' before ctr runs.
        Presentation = New DeviceParameterPresentationComboBox(Me)
        ctr()
    End Sub

    ''' <summary>
    ''' Binds the new presentation straight to a source object and the short name of the parameter
    ''' to show.
    ''' </summary>
    Sub New(py As Py, presentedparameter As String)
        MyBase.New
        Presentation = New DeviceParameterPresentationComboBox(Me, py, presentedparameter)
        ctr()
    End Sub

    Sub New(padata As ParameterHeader)
        ' The header must also be a SourceObjectEventArgs; otherwise DirectCast throws
        ' InvalidCastException before any presentation exists.
        Me.New(DirectCast(padata, SourceObjectEventArgs).SourceObject, padata.ShortName)
    End Sub

    ''' <summary>
    ''' Runs at the end of every constructor, after Presentation is set, so an override can rely on
    ''' it for extra setup.
    ''' </summary>
    Protected Overridable Sub ctr()
    End Sub

    Private Sub _presentation_PresentingParameterDataPreparing(e As EventArgs) Handles _presentation.PresentingParameterDataPreparing
        ' The event may come from a worker thread; Invoke runs this same handler on the UI thread
        ' and waits for it, and there InvokeRequired is False, so the Else branch runs.
        If Me.InvokeRequired Then
            Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_PresentingParameterDataPreparing), e)
        Else
            ' Clears the previous value while new data is on its way, so stale text is not shown
            ' as current.
            Text = ""
            Enabled = True
            ' Visibility during preparation comes from the shared BlockVisibleFalse setting on the
            ' presentation type, not from the parameter.
            Visible = DeviceParameterPresentationComboBox.BlockVisibleFalse.IsVisibleTrue
        End If
    End Sub

    Private Sub _presentation_PresentingDataComboBox(e As PresentingDataEventArgs) Handles _presentation.PresentingDataComboBox
        If Me.InvokeRequired Then
            ' Marshals to the UI thread in the same way as the preparing handler.
            Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_PresentingDataComboBox), e)
        Else
            ' Data is applied only when this control is the presentation's Parent; otherwise the
            ' event is ignored and the control keeps its state.
            If Me Is Presentation.Parent Then
                ' An unsupported parameter hides the control, and no text, suggestions or enabled
                ' state are touched.
                Visible = e.ParameterSupported
                If e.ParameterSupported Then

                    ' A new collection each time drops the suggestions of the previously presented
                    ' data instead of adding to them.
                    AutoCompleteCustomSource = New AutoCompleteStringCollection
                    AutoCompleteCustomSource.AddRange(e.ParameterData.Items)

                    AutoCompleteSource = AutoCompleteSource.CustomSource
                    AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Text = e.ParameterData.Text

                    ' Editable only if both flags allow it: for example, Enabled True with
                    ' ReadOnly True gives a disabled box.
                    Enabled = e.ParameterData.Enabled AndAlso Not e.ParameterData.ReadOnly

                    Dim er = e.ParameterData.EditRequired
                End If
            End If
        End If
    End Sub

    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Only Enter commits. Other keystrokes change just the local Text until Enter sends it to
        ' the presentation through Accept.
        If e.KeyCode = Keys.Enter Then
            _presentation.Accept(Text)
        End If
    End Sub


#Region "IDevicePresentationTool"

    '''<summary>Vrací sám sebe pro použití v kódu uživatele</summary>
    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Reads through Settings, so an override of Settings also changes what this returns.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
        Get
            Return Me.Settings
        End Get
    End Property

    Public Overridable Property Settings As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
        Get
            ' Returns Nothing when there is no presentation, and also when its ToolSettings is not
            ' a DevicePresentationSettings.
            If Presentation Is Nothing Then
                Return Nothing
            ElseIf Not TypeOf Presentation.ToolSettings Is DevicePresentationSettings Then
                Return Nothing
            Else
                Return Presentation.ToolSettings
            End If
        End Get
        Set(value As DevicePresentationSettings)
            ' With no presentation the value is dropped. An event is raised only when a different
            ' object reference is set, so setting the same instance again does nothing.
            If Presentation IsNot Nothing AndAlso Presentation.ToolSettings IsNot value Then
                Presentation.ToolSettings = value
                RaisePresentationSettingsChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer code, because it is created in code by the
    ''' constructors.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(value As DevicePresentation)
            If _presentation IsNot value Then
                ' Accepts Nothing; any other value must be a DeviceParameterPresentationComboBox,
                ' or DirectCast throws.
                _presentation = DirectCast(value, DeviceParameterPresentationComboBox)
                If _presentation IsNot Nothing Then
                    ' The presentation's own change notice runs first, then this control's
                    ' PresentationChanged.
                    Presentation.RaisePresentationChanged()
                End If
                RaisePresentationChanged()
            End If
        End Set
    End Property

    Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
        Get
            If Presentation IsNot Nothing Then
                Return Presentation.PresentedObject
            Else
                Return Nothing
            End If
        End Get
        Set(value As Object)
            ' Same pattern as Settings: no presentation means no effect, and the event fires only
            ' when the reference changes.
            If Presentation IsNot Nothing AndAlso Presentation.PresentedObject IsNot value Then
                Presentation.PresentedObject = value
                RaisePresentedObjectChanged()
            End If
        End Set
    End Property

    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        ' Re-raised with this control as sender, so listeners need not know the presentation
        ' object.
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent As IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    ''' <summary>Vyvoláno po nastavení <see cref="Presentation"/></summary>
    Public Overridable Sub RaisePresentationChanged()
        ' vyvolání události
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged As IDevicePresentationTool.PresentationChangedEventHandler Implements IDevicePresentationTool.PresentationChanged

    ''' <summary>Vyvoláno po nastavení <see cref="PresentedObject"/></summary>
    Public Overridable Sub RaisePresentedObjectChanged()
        ' vyvolání události
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged As IDevicePresentationTool.PresentedObjectChangedEventHandler Implements IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Passes on a change to a single setting inside the current settings object, unlike
    ''' PresentationSettingsChanged, which the Settings setter raises when the whole object is
    ''' replaced.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    ''' <summary>Vyvoláno po nastavení <see cref="ToolSettings"/></summary>
    '''<param name="e">Argumenty změny nastavení</param>
    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
        ' vyvolání události
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingChanged As IDevicePresentationTool.PresentationSettingChangedEventHandler Implements IDevicePresentationTool.PresentationSettingChanged

    ''' <summary>Vyvoláno po nastavení <see cref="ToolSettings"/></summary>
    Public Overridable Sub RaisePresentationSettingsChanged()
        ' vyvolání události
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationSettingsChanged As IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements IDevicePresentationTool.PresentationSettingsChanged

#End Region

#Region "Presented Parameter"

    ''' <summary>Podporuje verzi pro návrhový režim</summary>
    ReadOnly Property DesignMode() As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            ' Passes the base DesignMode value to the presentation's default member and returns
            ' what that gives.
            Return Presentation(MyBase.DesignMode)
        End Get
    End Property

    Public Overridable Property PresentedParameter As String Implements IDeviceParameterPresentationTool.PresentedParameter
        Get
            If _presentation Is Nothing Then
                Return Nothing
            Else
                Return _presentation.PresentedParameter
            End If
        End Get
        Set(value As String)
            ' Unlike Settings, this raises PresentedParameterChanged on every set, even when the
            ' name is the same, as long as a presentation exists.
            If _presentation IsNot Nothing Then
                _presentation.PresentedParameter = value
                RaisePresentedParameterChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property PresentedParameterHeader As ParameterHeader
        Get
            If Presentation Is Nothing Then
                Return Nothing
            Else
                Return _presentation.PresentedParameterHeader
            End If
        End Get
    End Property

    Public Overridable Property PresentedParameterProperty As DALDATOR.API.Parameter.Parameter.ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
        Get
            If _presentation Is Nothing Then
                ' Without a presentation this reports Value as the presented property, but setting
                ' it is ignored.
                Return DALDATOR.API.Parameter.Parameter.ParameterProperty.Value
            Else
                Return _presentation.PresentedParameterProperty
            End If
        End Get
        Set(value As DALDATOR.API.Parameter.Parameter.ParameterProperty)
            If _presentation IsNot Nothing Then
                _presentation.PresentedParameterProperty = value
                RaisePresentedParameterPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>Vyvoláno po nastavení <see cref="PresentedParameter"/></summary>
    Public Overridable Sub RaisePresentedParameterChanged()
        ' vyvolání události
        RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterChanged As IDeviceParameterPresentationTool.PresentedParameterChangedEventHandler Implements IDeviceParameterPresentationTool.PresentedParameterChanged

    ''' <summary>Vyvoláno po nastavení <see cref="PresentedParameterProperty"/></summary>
    Public Overridable Sub RaisePresentedParameterPropertyChanged()
        ' vyvolání události
        RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedParameterPropertyChanged As IDeviceParameterPresentationTool.PresentedParameterPropertyChangedEventHandler Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged

    ''' <summary>
    ''' These four handlers forward the presentation's task, read, presenting and value-change
    ''' events, each through an overridable Raise method, so a subclass can step in before listeners
    ''' are called.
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

    Public Event QueueParameterTaskRequired As IDeviceParameterPresentationTool.QueueParameterTaskRequiredEventHandler Implements IDeviceParameterPresentationTool.QueueParameterTaskRequired

    Public Overridable Sub RaiseReadParameterCompleted(e As RaiseEventArgs)
        RaiseEvent ReadParameterCompleted(Me, e)
    End Sub

    Public Event ReadParameterCompleted As IDeviceParameterPresentationTool.ReadParameterCompletedEventHandler Implements IDeviceParameterPresentationTool.ReadParameterCompleted

    Public Overridable Sub RaisePresentingData(e As RaiseEventArgs)
        RaiseEvent PresentingData(Me, e)
    End Sub

    Public Event PresentingData As IDeviceParameterPresentationTool.PresentingDataEventHandler Implements IDeviceParameterPresentationTool.PresentingData

    Public Overridable Sub RaiseParameterValueChanged(e As RaiseEventArgs)
        RaiseEvent ParameterValueChanged(Me, e)
    End Sub

    Public Event ParameterValueChanged As IDeviceParameterPresentationTool.ParameterValueChangedEventHandler Implements IDeviceParameterPresentationTool.ParameterValueChanged

#End Region

    ''' <summary>
    ''' Shadowed only to hide Visible from the designer and serialization, since the presentation
    ''' handlers set it at run time; reads and writes go straight to the base property.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
End Class
End Namespace
