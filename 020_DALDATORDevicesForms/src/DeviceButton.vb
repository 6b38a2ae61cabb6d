Namespace DALDATOR.Devices.Forms
''' <summary>
''' Provides a Windows button control.
''' </summary>
''' <typeparam name="Tsettings">This class inherits from a non generic class and can also be created as a non generic class.</typeparam>
''' <remarks>PresentationSourceObject must be a publisher of the device commands, see IDevice.RunAsync</remarks>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
Partial Public MustInherit Class DeviceButton(Of Tsettings)
    Inherits System.Windows.Forms.Button
    Implements DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty
    Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool
    Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationToolSettings(Of Tsettings)

    ''' <summary>
    ''' Generic return of me.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable ReadOnly Property ToControl As System.Windows.Forms.Control
        Get
            ' Derived classes can override this to hand out a different control than the button
            ' itself.
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' If true we are in design mode.
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            Return Me.Presentation(Me.DesignMode)
        End Get
    End Property

    ''' <summary>
    ''' Settings of the presentation of this device.
    ''' </summary>
    ''' <remarks>Settings of the presentation.</remarks> 
    Public Overridable ReadOnly Property DiscoverSettings() As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings
        Get
            ' The round trip through Object is needed because a generic Tsettings cannot be cast
            ' straight to a concrete class. It throws InvalidCastException when the settings are
            ' not DevicePresentationSettings.
            Return DirectCast(CObj(Me.Settings), DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
        End Get
    End Property

    ''' <summary>
    ''' Nice version of tool settings of this presentation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Settings() As Tsettings Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationToolSettings(Of Tsettings).Settings
        Get
            ' Without a presentation there are no settings, and the getter yields Nothing or the
            ' default of Tsettings.
            If Presentation Is Nothing Then
                Return Nothing
            Else
                Return CType(CObj(Presentation.ToolSettings), Tsettings)
            End If
        End Get
        Set(ByVal value As Tsettings)
            ' Without a presentation the assignment is silently dropped. Assigning the instance
            ' already held raises no event.
            If Not Presentation Is Nothing Then
                If Not Presentation.ToolSettings Is CObj(value) Then
                    Presentation.ToolSettings = DirectCast(CObj(value), DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
                    RaisePresentationSettingsChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the common methods of a Device control.
    ''' </summary>
    ''' <remarks>Holds the common methods of a Device control.</remarks> 
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Presentation() As DevicePresentation Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' The presentation is told first and the control's subscribers second. Setting Nothing
            ' still raises the control's PresentationChanged.
            If Not _presentation Is value Then
                _presentation = value
                If Not _presentation Is Nothing Then
                    Presentation.RaisePresentationChanged()
                End If
                RaisePresentationChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Provides an encapsulation for the Presentation property.
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' Encapsulates the setting of the PresentedSourceObject.
    ''' From <see cref="IDevicePresentationTool.PresentedObject"/>.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property PresentedObject() As Object Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentedObject
        Get
            If Not Presentation Is Nothing Then
                Return Presentation.PresentedObject
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            ' The value is ignored until a Presentation exists, so set Presentation before
            ' PresentedObject.
            If Not Presentation Is Nothing Then
                If Not Presentation.PresentedObject Is value Then
                    Presentation.PresentedObject = value
                    RaisePresentedObjectChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only by using it.
    ''' Just the base class, not used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible() As Boolean
        Get
            ' Shadows hides Visible from the designer and from serialization only. Code that holds
            ' this button as a Control reaches the base property directly.
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' The presentation's SourceObject has raised an event.
    ''' This event is equal to the event IDevice.EventRaised.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        ' The event is re-raised with the button as sender rather than the presentation.
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    ''' <summary>
    ''' <see cref="Devices.IDevice.EventRaised"/>.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent


    ''' <summary>
    ''' Raises the PresentationChanged event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raised when the Presentation has changed.
    ''' <see cref="IDevicePresentationTool.Presentation"/>.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PresentationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationChanged


    ''' <summary>
    ''' Raises the PresenteObjectChanged event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raised when the PresentedObject has changed.
    ''' See <see cref="IDevicePresentationTool.PresentedObject"/>.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentedObjectChanged


    ''' <summary>
    ''' The setting of the presentation has changed.
    ''' This event is raised from the ToolSettingChanged event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    ''' <summary>
    ''' Raises the PresentationSettingChanged event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Raised when a setting of the presentation has changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PresentationSettingChanged(ByVal sender As Object, _
                                            ByVal e As DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingChanged


    ''' <summary>
    ''' Raises the PresentationSettingsChanged event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raised when the DiscoverSettings property has changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingsChanged


    ''' <summary>
    ''' Creation of the anonymous non generic PresentationSettings.
    ''' Which type of settings is used by the device.
    ''' </summary>
    ''' <remarks>Only for the designer.</remarks>
    Public Sub New()
        ' All constructors chain into the (py, settings) overload, so setup lives in one place.
        Me.New(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' For creation of the anonymous non generic PresentationSettings.
    ''' Which type of settings is used by the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal settings As Tsettings)
        Me.New(Nothing, settings)
    End Sub

    ''' <summary>
    ''' For creation of the anonymous non generic PresentationSettings.
    ''' Which type of settings is used by the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal py As Py)
        Me.New(py, Nothing)
    End Sub

    ''' <summary>
    ''' For creation of the anonymous non generic PresentationSettings.
    ''' Which type of settings is used by the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal py As Py, ByVal settings As Tsettings)
        ' This must come first because DiscoverSettings, used on the next line, reads through
        ' Presentation.
        Me.Presentation = New DevicePresentation(Me, py, DirectCast(CObj(settings), DALDATOR.Devices.Forms.Settings.DevicePresentationSettings))
        ' By default the presentation's activation state drives Enabled, not Visible (see
        ' _presentation_SetVisible_handler).
        Me.DiscoverSettings.ParentActivitateProperty = DALDATOR.Devices.Forms.Settings.DevicePresentationParentActivateProperty.Enabled
        ' ctr runs last so that overrides can already use Presentation and Settings.
        ctr()
    End Sub

    ''' <summary>
    ''' Is called from all constructors.
    ''' Overrideable for derived classes.
    ''' Overrided for creation of the DevicePresentationSettings.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub ctr()
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    End Sub


    ''' <summary>
    ''' The work of the control on click, run with its settings.
    ''' </summary>
    Protected MustOverride Sub RunFunction(settings As DALDATOR.Devices.Forms.Settings.DevicePresentationSettings)
    ''' <summary>
    ''' Whether the control can run its function now; drives Enabled or Visible.
    ''' </summary>
    Protected MustOverride ReadOnly Property IsEnabled As Boolean
    ''' <summary>
    ''' Runs the function of the device if the button is clicked.
    ''' The button is disabled and the wait cursor is shown while the function runs.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Click handlers run before the device function and before the button is disabled.
        MyBase.OnClick(e)

        ' The button stays disabled for the whole run; Finally re-enables it even when the
        ' function throws.
        Me.Enabled = False
        ' The previous wait-cursor state is remembered and restored, so a form that already showed
        ' the wait cursor keeps it. A button not yet on a form changes no cursor.
        Dim UseWaitCursor As Boolean
        Try
            If Not Me.TopLevelControl Is Nothing Then
                UseWaitCursor = Me.TopLevelControl.UseWaitCursor
                Me.TopLevelControl.UseWaitCursor = True
            End If
            ' When Settings is Nothing this throws inside the Try, so HandleException receives the
            ' failure instead of RunFunction getting Nothing.
            Me.Settings.ToString()
            RunFunction(DirectCast(CObj(Me.Settings), DALDATOR.Devices.Forms.Settings.DevicePresentationSettings))
        Catch ex As Exception
            ' Exceptions are not rethrown; the presentation decides how to report them.
            Me.Presentation.HandleException(ex)
        Finally
            Me.Enabled = True
            If Not Me.TopLevelControl Is Nothing Then
                Me.TopLevelControl.UseWaitCursor = UseWaitCursor
            End If
        End Try
    End Sub


    ''' <summary>
    ''' If visible is false the tool is informed top set this device visible or invisible.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        ' The event can arrive on a worker thread. Invoke needs a window handle, so without one
        ' the change is skipped.
        If Me.InvokeRequired Then
            If Me.IsHandleCreated Then
                Me.Invoke(New System.Threading.ThreadStart(AddressOf _presentation_SetVisible_handler))
            End If
        Else
            _presentation_SetVisible_handler()
        End If
    End Sub

    ''' <summary>
    ''' If visible is false the tool is informed top set this device visible or invisible.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub _presentation_SetVisible_handler()
        ' ParentActivitateProperty selects whether IsEnabled drives Visible or Enabled. Any other
        ' value leaves the button unchanged.
        Select Case Me.DiscoverSettings.ParentActivitateProperty
            Case DALDATOR.Devices.Forms.Settings.DevicePresentationParentActivateProperty.Visible
                Visible = Me.IsEnabled
            Case DALDATOR.Devices.Forms.Settings.DevicePresentationParentActivateProperty.Enabled
                Me.Enabled = Me.IsEnabled
            Case Else
        End Select
    End Sub

End Class
End Namespace
