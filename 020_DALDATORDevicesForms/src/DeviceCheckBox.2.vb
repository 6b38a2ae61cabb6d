' Hosts a WinForms CheckBox on top of a DevicePresentation in the same way DeviceButton does: the
' control's settings, presented object and presentation live in that object and are reached
' through it. The presentation's events arrive through a WithEvents field and are raised again
' from the checkbox. Here the work runs whenever the checked state changes, not on a click. Busy
' handling is left to the presentation's UseWaitCursorAndDisableParent flag instead of being done
' on the control itself. Construction must create the presentation before setting its activation
' mode.
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Interfaces


Namespace DALDATOR.Devices.Forms


    ''' <summary>
    ''' Every DirectCast to DevicePresentationSettings below needs Tsettings to be that class or a
    ''' subclass at run time; otherwise Settings, DiscoverSettings and the constructor throw
    ''' InvalidCastException.
    ''' </summary>
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.CheckBox))> _
    Public MustInherit Class DeviceCheckBox(Of Tsettings)
        Inherits CheckBox
        Implements Interfaces.IDeviceDesignModeProperty, Interfaces.IDevicePresentationTool, Interfaces.IDevicePresentationToolSettings(Of Tsettings)


#Region " Properties "


        ''' <summary>
        ''' Returns the checkbox itself unless a subclass overrides it.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl() As System.Windows.Forms.Control
            Get
                Return Me
            End Get
        End Property


        Private ReadOnly Property Presentation_DesignMode() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation(Me.DesignMode)
            End Get
        End Property


        ''' <summary>
        ''' Reads through Settings, so it is Nothing when there is no presentation and must not be
        ''' used before the constructor has set Presentation.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of Tsettings).DiscoverSettings
            Get
                Return DirectCast(CObj(Me.Settings), DevicePresentationSettings)
            End Get
        End Property


        Public Overridable Property Settings() As Tsettings Implements Interfaces.IDevicePresentationToolSettings(Of Tsettings).Settings
            Get
                If Presentation Is Nothing Then
                    Return Nothing
                End If
                Return CType(CObj(Presentation.ToolSettings), Tsettings)
            End Get
            Set(ByVal value As Tsettings)
                ' Compares references as Object, so reassigning the current settings instance
                ' raises nothing, and without a presentation the value is thrown away.
                If Not Presentation Is Nothing AndAlso CObj(Presentation.ToolSettings) IsNot CObj(value) Then
                    Presentation.ToolSettings = DirectCast(CObj(value), DevicePresentationSettings)
                    Me.RaisePresentationSettingsChanged()
                End If
            End Set
        End Property


        ''' <summary>
        ''' WithEvents means the Handles clauses on this class follow whichever presentation is
        ''' stored here, moving to it each time the field is reassigned.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation
        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.ComponentModel.Browsable(False), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
     Public Overridable Property Presentation() As DALDATOR.Devices.Forms.DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(ByVal value As DALDATOR.Devices.Forms.DevicePresentation)
                ' The presentation is notified before the checkbox's own PresentationChanged
                ' fires; clearing the field to Nothing raises only the checkbox event.
                If value IsNot _presentation Then
                    _presentation = value
                    If Not _presentation Is Nothing Then
                        Presentation.RaisePresentationChanged()
                    End If
                    Me.RaisePresentationChanged()
                End If
            End Set
        End Property


        Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
            Get
                If Not Presentation Is Nothing Then
                    Return Presentation.PresentedObject
                End If
                Return Nothing
            End Get
            Set(ByVal value As Object)
                ' The assignment is ignored without a presentation, and the event fires only when
                ' the reference actually differs.
                If Not Presentation Is Nothing AndAlso Presentation.PresentedObject IsNot value Then
                    Presentation.PresentedObject = value
                    Me.RaisePresentedObjectChanged()
                End If
            End Set
        End Property


        ''' <summary>
        ''' Hidden from designers and the editor but still the base Visible underneath; the Visible
        ''' branch of the SetVisible handler goes through this property.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
        System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
        System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        Public Shadows Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property


#End Region


#Region " Events "


        ''' <summary>
        ''' Gives listeners the checkbox as sender for events coming from the presentation's source
        ''' object.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub
        Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent


        Public Overridable Sub RaisePresentationChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentationChanged
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationChanged


        Public Overridable Sub RaisePresentedObjectChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentedObjectChanged
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged


        ''' <summary>
        ''' The event args are passed on unchanged, so the name of the changed setting reaches
        ''' checkbox subscribers.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            Me.RaisePresentationSettingChanged(e)
        End Sub
        Overridable Sub RaisePresentationSettingChanged(ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.RaisePresentationSettingChanged
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        Event PresentationSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged


        Overridable Sub RaisePresentationSettingsChanged() Implements Interfaces.IDevicePresentationTool.RaisePresentationSettingsChanged
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub
        Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged


#End Region


#Region " Metody "


        ''' <summary>
        ''' Every overload ends in the two-argument constructor with Nothing for the missing
        ''' argument.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, Nothing)
        End Sub
        Public Sub New(ByVal toolSettings As Tsettings)
            Me.New(Nothing, toolSettings)
        End Sub
        Public Sub New(ByVal pyInstance As Py)
            Me.New(pyInstance, Nothing)
        End Sub
        Public Sub New(ByVal pyInstance As Py, ByVal toolSettings As Tsettings)
            ' The presentation must exist before the next line, since DiscoverSettings is read
            ' through it.
            Me.Presentation = New DevicePresentation(Me, pyInstance, DirectCast(CObj(toolSettings), DevicePresentationSettings))
            ' Defaults the SetVisible handling to toggling Enabled.
            Me.DiscoverSettings.ParentActivitateProperty = DevicePresentationParentActivateProperty.Enabled
            ctr()
        End Sub


        ''' <summary>
        ''' Sets only the hand cursor; unlike the button version, it leaves the text and image
        ''' layout alone.
        ''' </summary>
        Protected Overridable Sub ctr()
            Me.Cursor = Cursors.Hand
        End Sub


        ''' <summary>
        ''' CheckedChanged is raised for changes made in code as well as by the user, so setting
        ''' Checked from code also starts RunFunction. The base call lets subscribers see the change
        ''' first.
        ''' </summary>
        Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
            MyBase.OnCheckedChanged(e)
            ' The flag is switched on for the length of RunFunction and off in Finally, so it is
            ' cleared even when an exception goes to HandleException.
            Me.Presentation.UseWaitCursorAndDisableParent = True
            Try
                RunFunction(DirectCast(CObj(Me.Settings), DevicePresentationSettings))
            Catch ex As Exception
                Me.Presentation.HandleException(ex)
            Finally
                Me.Presentation.UseWaitCursorAndDisableParent = False
            End Try

        End Sub


        ''' <summary>
        ''' When called off the UI thread, the handler is marshalled synchronously with Invoke; if
        ''' no handle has been created yet, nothing happens.
        ''' </summary>
        Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
            If Me.InvokeRequired Then
                If Me.IsHandleCreated Then
                    Me.Invoke(New System.Threading.ThreadStart(AddressOf _presentation_SetVisible_handler))
                End If
            Else
                _presentation_SetVisible_handler()
            End If
        End Sub
        ''' <summary>
        ''' Enabled mode sets Enabled from IsEnabled and Visible mode sets Visible from it; other
        ''' modes are ignored.
        ''' </summary>
        Friend Sub _presentation_SetVisible_handler()
            With Me.DiscoverSettings
                Select Case .ParentActivitateProperty
                    Case DevicePresentationParentActivateProperty.Enabled
                        Me.Enabled = IsEnabled
                    Case DevicePresentationParentActivateProperty.Visible
                        Me.Visible = IsEnabled
                End Select
            End With
        End Sub


#End Region

    End Class

End Namespace
