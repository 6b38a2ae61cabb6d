' Hosts a WinForms Button on top of a DevicePresentation object, which holds the presented object
' and the tool settings. The button's Settings, PresentedObject and Presentation properties read
' and write through that object. Each setter raises its change event only when the stored
' reference really changes. Events that come from the presentation are caught through the
' WithEvents field and raised again with the button as sender. Every constructor ends in the
' two-argument one, which must create the presentation before anything reads DiscoverSettings. A
' click disables the button and shows the wait cursor on the form while RunFunction runs with the
' current settings, and both are put back in Finally.
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Interfaces


Namespace DALDATOR.Devices.Forms


    ''' <summary>
    ''' Tsettings is cast to DevicePresentationSettings with DirectCast in several places, so at run
    ''' time it must be that type or derive from it, or those casts throw InvalidCastException; a
    ''' Nothing value passes the cast.
    ''' </summary>
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
Public MustInherit Class DeviceButton(Of Tsettings)
        Inherits Button
        Implements Interfaces.IDeviceDesignModeProperty, Interfaces.IDevicePresentationTool, Interfaces.IDevicePresentationToolSettings(Of Tsettings)


#Region " Properties "


        ''' <summary>
        ''' Returns the button itself; a derived class may override it to hand back a different
        ''' control.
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
        ''' Gives the same object as Settings, typed as the base settings class, so the shared code
        ''' can read members such as ParentActivitateProperty; it is Nothing while Presentation is
        ''' Nothing.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings Implements Interfaces.IDevicePresentationToolSettings(Of Tsettings).DiscoverSettings
            Get
                Return DirectCast(CObj(Me.Settings), DevicePresentationSettings)
            End Get
        End Property


        Public Overridable Property Settings() As Tsettings Implements Interfaces.IDevicePresentationToolSettings(Of Tsettings).Settings
            Get
                ' With no presentation there is nowhere to read settings from, so the default of
                ' Tsettings is returned.
                If Presentation Is Nothing Then
                    Return Nothing
                End If
                Return CType(CObj(Presentation.ToolSettings), Tsettings)
            End Get
            Set(ByVal value As Tsettings)
                ' Assigning while no presentation exists, or assigning the instance already
                ' stored, changes nothing and raises no PresentationSettingsChanged.
                If Not Presentation Is Nothing AndAlso CObj(Presentation.ToolSettings) IsNot CObj(value) Then
                    Presentation.ToolSettings = DirectCast(CObj(value), DevicePresentationSettings)
                    Me.RaisePresentationSettingsChanged()
                End If
            End Set
        End Property


        ''' <summary>
        ''' Because the field is declared WithEvents, assigning a new presentation detaches the
        ''' Handles methods below from the old object and attaches them to the new one.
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
                ' The check is on reference identity. When a new non-null presentation is set, it
                ' raises its own change notice first and then the button raises
                ' PresentationChanged; setting Nothing raises only the button's event.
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
                ' Like Settings, this is a no-op without a presentation or when the same object is
                ' assigned again, so PresentedObjectChanged fires only on a real change.
                If Not Presentation Is Nothing AndAlso Presentation.PresentedObject IsNot value Then
                    Presentation.PresentedObject = value
                    Me.RaisePresentedObjectChanged()
                End If
            End Set
        End Property


        ''' <summary>
        ''' Shadows the base property only to hide it from the property grid, serialization and
        ''' IntelliSense; reads and writes still go to the base Visible, which the SetVisible
        ''' handler uses in Visible mode.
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
        ''' Re-raises the presentation's event so that subscribers see the button, not the
        ''' presentation, as sender.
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
        ''' Forwards a change to a single setting inside the current settings object; replacing the
        ''' whole object through Settings raises PresentationSettingsChanged instead.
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
        ''' All constructor overloads pass Nothing for whatever they lack and chain to the
        ''' two-argument constructor.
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
            ' The button passes itself as owner. At this point no outside handlers are attached
            ' yet, so the change events raised by the Presentation setter reach no one outside.
            Me.Presentation = New DevicePresentation(Me, pyInstance, DirectCast(CObj(toolSettings), DevicePresentationSettings))
            ' This must follow the line above because DiscoverSettings reads through Presentation.
            ' It makes Enabled the default mode, so SetVisible toggles Enabled rather than
            ' Visible.
            Me.DiscoverSettings.ParentActivitateProperty = DevicePresentationParentActivateProperty.Enabled
            ' Runs last, after the presentation exists; an override in a derived class runs before
            ' that class's own constructor body.
            ctr()
        End Sub


        Protected Overridable Sub ctr()
            Me.Cursor = Cursors.Hand
            Me.TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub


        ''' <summary>
        ''' The base call comes first, so Click subscribers run before RunFunction does. Disabling
        ''' the button stops a second click from starting another run.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MyBase.OnClick(e)
            Me.Enabled = False
            Dim parentCurrentCursor As Boolean
            Try
                ' The form's earlier UseWaitCursor value is saved so it can be restored
                ' afterwards. A button with no top-level control skips the cursor change.
                If Me.TopLevelControl IsNot Nothing Then
                    parentCurrentCursor = Me.TopLevelControl.UseWaitCursor
                    Me.TopLevelControl.UseWaitCursor = True
                End If
                ' If Settings is Nothing this call throws, and the exception reaches
                ' HandleException in the same way as one from RunFunction.
                Dim settingsText As String = Me.Settings.ToString()
                RunFunction(DirectCast(CObj(Me.Settings), DevicePresentationSettings))
            Catch ex As Exception
                Me.Presentation.HandleException(ex)
            Finally
                ' Finally re-enables the button and restores the saved cursor state whether
                ' RunFunction succeeded or threw.
                Me.Enabled = True
                If Me.TopLevelControl IsNot Nothing Then
                    Me.TopLevelControl.UseWaitCursor = parentCurrentCursor
                End If
            End Try
        End Sub


        ''' <summary>
        ''' SetVisible may be raised off the UI thread. Invoke runs the handler synchronously on the
        ''' control's thread, and when no window handle exists yet the request is dropped.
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
        ''' Picks what to toggle from ParentActivitateProperty: Enabled mode sets Enabled and
        ''' Visible mode sets Visible, both from IsEnabled; any other value leaves the button as it
        ''' is.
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
