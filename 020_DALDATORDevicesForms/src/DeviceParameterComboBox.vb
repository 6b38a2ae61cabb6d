' Shows one device parameter in a WinForms combo box and sends the user's choice back to the
' device through a DeviceParameterPresentationComboBox. Each constructor creates that presentation
' object and then calls the overridable ctr hook. The presentation raises events, possibly from a
' worker thread, and the control marshals each one to the UI thread. The control then clears or
' fills its items and sets its text, enabled state and drop-down style. A selection or the Enter
' key passes the current text to the presentation's Accept method. The _presenting flag stops the
' control's own item changes from being sent back as user input, and the other presentation events
' are raised again with this control as the sender.
Imports System.ComponentModel
Imports DALDATOR.API.Parameter.Parameter
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Imports System.Threading
Imports DALDATOR.Framework.Core.Signals
Imports DALDATOR.Framework.Core.Base
Imports DALDATOR.Devices

Namespace DALDATOR.Devices.Forms
    ''' <summary>
    ''' A ComboBox for DALDATOR-pyControl Parameters
    ''' </summary>
    <DebuggerDisplay("{ToString}"), System.Drawing.ToolboxBitmap(GetType(ComboBox))>
    Public Class DeviceParameterComboBox
        Inherits ComboBox
        Implements IDeviceDesignModeProperty
        Implements IDevicePresentationTool
        Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)
        Implements IDeviceParameterPresentationTool

        ''' <summary>
        ''' Gives the control name, followed by the presentation's text if there is a presentation,
        ''' so the DebuggerDisplay attribute shows which parameter this box is bound to.
        ''' </summary>
        Overrides Function ToString() As String
            Return String.Format("{0} {1}", Me.Name, If(Presentation Is Nothing, "", Presentation.ToString()))
        End Function

#Region "Constructors"

        ''' <summary>
        ''' Initialize a Control for an DALDATOR-pyControl-Parameter
        ''' </summary>
        Public Sub New()
            ' Creates a presentation with no device or parameter, so the control can be built by
            ' the designer and bound later through PresentedObject and PresentedParameter.
            Presentation = New DeviceParameterPresentationComboBox(Me)
            ctr()
        End Sub
        ''' <summary>
        ''' Initialize a Control for an DALDATOR-pyControl-Parameter
        ''' </summary>
        ''' <param name="py">The DALDATOR-pyControl-Device that provides the Parameter</param>
        ''' <param name="presentedparameter">The Parameter to be displayed</param>
        Public Sub New(py As Py, presentedparameter As String)
            ' The presentation is created before ctr runs, so an override of ctr can already reach
            ' Presentation.
            Presentation = New DeviceParameterPresentationComboBox(Me, py, presentedparameter)
            ctr()
        End Sub

        ''' <summary>
        ''' Initialize a Control for an DALDATOR-pyControl-Parameter
        ''' </summary>
        ''' <param name="padt">The Parameter to be displayed</param>
        Public Sub New(padt As ParameterHeader)
            ' Chains to the device-and-name constructor using the header's SourceObject and
            ' ShortName, so ctr is reached through that constructor as well.
            Me.New(padt.SourceObject, padt.ShortName)
        End Sub

#End Region

        ''' <summary>
        ''' Lets a derived class hand out a different control to stand for this tool; here it is the
        ''' combo box itself.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl As Control
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                ' Passes the control's own DesignMode to the presentation's default member and
                ' returns its result. IsVisible makes the same call.
                Return Presentation(Me.DesignMode)
            End Get
        End Property

        Public Overridable Shadows Property Settings As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
            Get
                ' Returns Nothing when there is no presentation, or when the presentation's
                ' ToolSettings is not a DevicePresentationSettings, so callers never get settings
                ' of another type.
                If Presentation Is Nothing Then
                    Return Nothing
                ElseIf (TypeOf (Presentation.ToolSettings) Is DevicePresentationSettings) = False Then
                    Return Nothing
                End If
                Return Presentation.ToolSettings
            End Get
            Set(ByVal value As DevicePresentationSettings)
                If Not Presentation Is Nothing Then
                    ' The check is by reference. Assigning the same settings object again raises
                    ' no PresentationSettingsChanged event, and with no presentation the value is
                    ' dropped silently.
                    If Not Presentation.ToolSettings Is value Then
                        Presentation.ToolSettings = value
                        Me.RaisePresentationSettingsChanged()
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Overridable read-only access to the current Settings; by default it returns exactly what
        ''' Settings returns.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
            Get
                Return Settings
            End Get
        End Property

#Region "Presentation Support"
        ''' <summary>
        ''' Declared WithEvents, so assigning a new presentation through the Presentation setter
        ''' moves all the Handles-bound handlers below to the new object.
        ''' </summary>
        Friend WithEvents _presentation As DeviceParameterPresentationComboBox
        Private Sub _presentation_PresentingParameterDataPreparing(e As EventArgs) Handles _presentation.PresentingParameterDataPreparing
            ' The presentation may raise this from a non-UI thread. Invoke reruns the handler
            ' synchronously on the control's thread, and Exit Sub keeps the original call from
            ' touching the control a second time.
            If Me.InvokeRequired Then
                Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_PresentingParameterDataPreparing), e)
                Exit Sub
            End If
            ' Clearing the items and resetting Text can raise SelectedIndexChanged; while the flag
            ' is set, that handler skips Accept, so this reset is not sent to the device as a user
            ' choice.
            _presenting = True
            Me.Text = ""
            Me.Items.Clear()
            Me.Enabled = True
            ' While the source device is connecting, or when there is none, visibility comes from
            ' the shared BlockVisibleFalse value; otherwise it comes from IsVisible, which falls
            ' back to the last known support state.
            If Me.Presentation.PresentedSourceObject IsNot Nothing Then
                If Me.Presentation.PresentedSourceObject.Connecting Then
                    Me.Visible = DeviceParameterPresentationComboBox.BlockVisibleFalse.IsVisibleTrue
                Else
                    Me.Visible = Me.IsVisible
                End If
            Else
                Me.Visible = DeviceParameterPresentationComboBox.BlockVisibleFalse.IsVisibleTrue
            End If
            ' DropDown style is needed so the placeholder text can be shown at all, because in
            ' DropDownList style Text can only show an existing item and the list was just
            ' cleared.
            Me.DropDownStyle = ComboBoxStyle.DropDown
            Me.Text = "WAIT ..."
            _presenting = False
        End Sub

        ''' <summary>
        ''' Delegate for an event that occurs after data has been prepared by the presentation
        ''' </summary>
        Public Delegate Sub AfterPresentingDataDelegate(e As PresentingDataEventArgs)
        ''' <summary>
        ''' Occurs after data has been prepared by the presentation
        ''' </summary>
        Public AfterPresentingData As AfterPresentingDataDelegate
        ''' <summary>
        ''' Last ParameterSupported value received from the presentation; IsVisible returns it
        ''' outside the cases where the presentation reports True.
        ''' </summary>
        Private _paramsupported As Boolean
        ''' <summary>
        ''' True while this control changes its own items or text, so SelectedIndexChanged does not
        ''' treat those changes as user input.
        ''' </summary>
        Private _presenting As Boolean
        Private Sub _presentation_PresentingDataComboBox(e As PresentingDataEventArgs) Handles _presentation.PresentingDataComboBox
            If Me.InvokeRequired Then
                Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_PresentingDataComboBox), e)
                Exit Sub
            End If
            ' Events for a presentation whose Parent is another control are ignored entirely,
            ' including the AfterPresentingData callback.
            If Me Is Me.Presentation.Parent Then
                Me.Visible = e.ParameterSupported
                _paramsupported = e.ParameterSupported
                If e.ParameterSupported Then
                    Dim si As String() = Nothing
                    'Hack for tab target position values
                    Select Case e.ParameterName
                        ' For these two parameter names, the items are copied into a new array and
                        ' reversed, leaving the presentation's own array in its order. For
                        ' example, items 1, 2, 3 appear in the list as 3, 2, 1.
                        Case "start", "end"
                            Array.Resize(Of String)(si, e.ParameterData.Items.Length)
                            Array.Copy(e.ParameterData.Items, si, e.ParameterData.Items.Length)
                            Array.Reverse(si)
                        Case Else
                            si = e.ParameterData.Items
                    End Select
                    ' Set only around the item and text updates, so later selections made by the
                    ' user are accepted again.
                    _presenting = True
                    Me.Items.Clear()
                    Me.Items.AddRange(si)
                    Me.Text = e.ParameterData.Text
                    ' The box accepts input only when the data is enabled and not read-only;
                    ' either flag alone disables it.
                    Me.Enabled = e.ParameterData.Enabled AndAlso Not e.ParameterData.ReadOnly
                    ' An editable box (DropDown) lets the user type a value and confirm it with
                    ' Enter; otherwise DropDownList limits the choice to the listed items.
                    If e.ParameterData.EditRequired Then Me.DropDownStyle = ComboBoxStyle.DropDown Else Me.DropDownStyle = ComboBoxStyle.DropDownList
                    _presenting = False
                    ' Moves the focus forward in tab order among the top-level control's tab
                    ' stops, wrapping around, once the box is usable.
                    If Me.Enabled AndAlso Not Me.TopLevelControl Is Nothing Then Me.TopLevelControl.SelectNextControl(Me.TopLevelControl, True, True, True, True)
                End If
                ' Called whether or not the parameter is supported, so a subscriber also learns
                ' when the box has been hidden.
                If Not Me.AfterPresentingData Is Nothing Then Me.AfterPresentingData.Invoke(e)
            End If
        End Sub

        Private Sub DeviceParameterSingleComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            ' Enter sends whatever text is in the box, which is the only way a typed value reaches
            ' the presentation in DropDown style.
            If e.KeyCode = Keys.Enter Then _presentation.Accept(Me.Text)
        End Sub

        Private Sub DeviceParameterSingleComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Me.SelectedIndexChanged
            ' Ignores index changes caused by the control's own refills; see _presenting.
            If _presenting Then Exit Sub
            _presentation.Accept(Me.Text)
        End Sub

        Private Sub DeviceParameterElementComboBox_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged
        End Sub

        Private Sub DeviceParameterElementComboBox_TextUpdate(sender As Object, e As EventArgs) Handles Me.TextUpdate
        End Sub
#End Region

#Region "Presentation"
        ''' <summary>
        ''' Hidden from the designer and not serialized, because the presentation is created in code
        ''' by the constructors.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Overridable Overloads Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
            Get
                Return Me._presentation
            End Get
            Set(ByVal value As DevicePresentation)
                ' Assigning the same instance does nothing. The value is stored in a field typed
                ' DeviceParameterPresentationComboBox, so it must be of that type or Nothing.
                If Me._presentation Is value Then Exit Property
                Me._presentation = value
                ' The new presentation raises its own change event first, then this control raises
                ' PresentationChanged; the control's event is raised even when the new value is
                ' Nothing.
                If Me._presentation IsNot Nothing Then Me.Presentation.RaisePresentationChanged()
                Me.RaisePresentationChanged()
            End Set
        End Property
#End Region

        Public Overridable Overloads Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
            Get
                If Not Me.Presentation Is Nothing Then
                    Return Me.Presentation.PresentedObject
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Object)
                ' Only a different object is passed on and announced; without a presentation, the
                ' value is dropped silently.
                If Not Me.Presentation Is Nothing AndAlso Not Me.Presentation.PresentedObject Is value Then
                    Me.Presentation.PresentedObject = value
                    Me.RaisePresentedObjectChanged()
                End If
            End Set
        End Property

#Region "Parameter Support"
        Public Overridable Overloads Property PresentedParameter As String Implements IDeviceParameterPresentationTool.PresentedParameter
            Get
                If Me._presentation Is Nothing Then
                    Return Nothing
                Else
                    Return Me._presentation.PresentedParameter
                End If
            End Get
            Set(ByVal value As String)
                If Me._presentation IsNot Nothing Then
                    ' Unlike PresentedObject, this setter raises PresentedParameterChanged even
                    ' when the name is unchanged, as long as a presentation exists.
                    Me._presentation.PresentedParameter = value
                    Me.RaisePresentedParameterChanged()
                End If
            End Set
        End Property

        Public ReadOnly Property PresentedParameterHeader As ParameterHeader
            Get
                If Me.Presentation Is Nothing Then
                    Return Nothing
                Else
                    Return Me._presentation.PresentedParameterHeader
                End If
            End Get
        End Property

        Public Overridable Overloads Property PresentedParameterProperty As ParameterProperty Implements IDeviceParameterPresentationTool.PresentedParameterProperty
            Get
                If Me._presentation Is Nothing Then
                    ' With no presentation, the Value property is reported as the one presented.
                    Return ParameterProperty.Value
                Else
                    Return Me._presentation.PresentedParameterProperty
                End If
            End Get
            Set(ByVal value As ParameterProperty)
                If Me._presentation IsNot Nothing Then
                    Me._presentation.PresentedParameterProperty = value
                    Me.RaisePresentedParameterPropertyChanged()
                End If
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Shadowing the Base-Property Visible
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
        Overloads Property Visible As Boolean
            Get
                ' Shadows the base property only to hide it from the designer and the editor;
                ' reads and writes go straight to the base control.
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Forwards the source-object event with this control as sender, so subscribers see the
        ''' tool rather than its presentation.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub
        Public Event PresentationSourceObjectRaiseEvent As IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        ''' <summary>
        ''' Each Raise method below is overridable, so a derived control can add work before or
        ''' after the event is raised.
        ''' </summary>
        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentationChanged As IDevicePresentationTool.PresentationChangedEventHandler Implements IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentedObjectChanged As IDevicePresentationTool.PresentedObjectChangedEventHandler Implements IDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Setting changes inside the presentation are passed on unchanged; replacing the whole
        ''' Settings object raises PresentationSettingsChanged instead.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            Me.RaisePresentationSettingChanged(e)
        End Sub
        Public Overridable Sub RaisePresentationSettingChanged(ByVal e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        Public Event PresentationSettingChanged As IDevicePresentationTool.PresentationSettingChangedEventHandler Implements IDevicePresentationTool.PresentationSettingChanged

        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentationSettingsChanged As IDevicePresentationTool.PresentationSettingsChangedEventHandler Implements IDevicePresentationTool.PresentationSettingsChanged

        ''' <summary>
        ''' Ereignis des Parameter-Presentations "Wunsch zum Lesen des Parameters"
        ''' auslösen
        ''' </summary>
        Public Overridable Sub RaisePresentedParameterChanged()
            RaiseEvent PresentedParameterChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Ereignis des Parameter-Presentations "Wunsch zum Lesen des Parameters"
        ''' </summary>
        Public Event PresentedParameterChanged As IDeviceParameterPresentationTool.PresentedParameterChangedEventHandler Implements IDeviceParameterPresentationTool.PresentedParameterChanged

        Public Overridable Sub RaisePresentedParameterPropertyChanged()
            RaiseEvent PresentedParameterPropertyChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Ereignis des Presentations "Ändern der zu prästentierenden
        ''' Eigenschaft eines Parameters"
        ''' </summary>
        Public Event PresentedParameterPropertyChanged As IDeviceParameterPresentationTool.PresentedParameterPropertyChangedEventHandler Implements IDeviceParameterPresentationTool.PresentedParameterPropertyChanged

        ''' <summary>
        ''' These four handlers relay the presentation's parameter events through the matching Raise
        ''' methods, so overrides of those methods also see events that start in the presentation.
        ''' </summary>
        Private Sub _presentation_QueueParameterTask_2(e As RaiseEventArgs) Handles _presentation.QueueParameterTaskRequired
            Me.RaiseQueueParameterTaskRequired(e)
        End Sub
        Private Sub _presentation_ReadParameterCompleted_2(e As RaiseEventArgs) Handles _presentation.ReadParameterCompleted
            Me.RaiseReadParameterCompleted(e)
        End Sub
        Private Sub _presentation_PresentingData_2(e As RaiseEventArgs) Handles _presentation.PresentingData
            Me.RaisePresentingData(e)
        End Sub
        Private Sub _presentation_ParameterValueChanged_2(e As RaiseEventArgs) Handles _presentation.ParameterValueChanged
            Me.RaiseParameterValueChanged(e)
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

        ''' <summary>
        ''' Empty hook called at the end of every constructor, after Presentation has been assigned.
        ''' </summary>
        Protected Overridable Sub ctr()

        End Sub

        Public ReadOnly Overridable Property IsVisible As Boolean
            Get
                ' Always True when the presentation reports True for the current DesignMode;
                ' otherwise the box is visible only if the last presented parameter was supported.
                If Me.Presentation(Me.DesignMode) Then Return True
                Return _paramsupported
            End Get
        End Property
    End Class

End Namespace
