' Two abstract WinForms controls, one built on Label and one on LinkLabel, each create a
' DevicePresentation in their constructor and keep it in a WithEvents field. Accesses to settings
' and to the presented object pass straight through to that presentation. The control raises its
' own change event only when a reference actually differs. Events from the presentation are
' re-raised with the control as sender, so outside code subscribes to the control rather than to
' the presentation. Assigning a new presentation moves these relays to the new instance, because
' WithEvents rebinds the Handles clauses on assignment.
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms

    ''' <summary>
    ''' The debugger shows the label through ToString, and the toolbox uses the standard Label
    ''' bitmap. The class is MustInherit, so only derived types can be placed on a form.
    ''' </summary>
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    <ToolboxBitmap(GetType(Label))> _
    Public MustInherit Class DeviceLabelBase
        Inherits Label
        Implements IDevicePresentationTool, IDeviceDesignModeProperty
        Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)

#Region "interface controls"


        ''' <summary>
        ''' Returns the control itself, so code that holds only the interface can still reach the
        ''' WinForms control, for example to add it to a container.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl As Control Implements IDevicePresentationTool.ToControl
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' A private explicit implementation, reachable only through IDeviceDesignModeProperty, so
        ''' ordinary callers still see Control.DesignMode. The result comes from Presentation
        ''' evaluated with the base control's designer flag.
        ''' </summary>
        Private ReadOnly Property DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation(MyBase.DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Yields the same value as Settings and satisfies the generic settings interface. A
        ''' derived class that overrides Settings changes this result too, unless it overrides this
        ''' property as well.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).DiscoverSettings
            Get
                Return Settings
            End Get
        End Property

        Public Overridable Property Settings As DevicePresentationSettings
            Get
                ' Returns Nothing when there is no presentation, or when its ToolSettings is not a
                ' DevicePresentationSettings (including when ToolSettings is Nothing). Callers
                ' therefore never get a settings object of another type.
                If (Presentation Is Nothing) Then Return Nothing
                If Not (TypeOf Presentation.ToolSettings Is DevicePresentationSettings) Then Return Nothing

                Return Presentation.ToolSettings
            End Get
            Set(value As DevicePresentationSettings)
                ' Uses a reference comparison. Assigning the same instance again, or assigning
                ' while no presentation exists, is ignored and raises no event.
                ' PresentationSettingsChanged fires only after the new object is stored, so
                ' handlers already read the new settings.
                If Not Presentation Is Nothing AndAlso Not Presentation.ToolSettings Is value Then
                    Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not shown in the property grid and not written into designer code; the constructor
        ''' creates the presentation in code instead.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' Only a different reference triggers work. The new presentation raises its own
                ' PresentationChanged first, then this control raises its event. Setting Nothing
                ' skips the first step but still raises the control's event.
                If Not _presentation Is value Then
                    _presentation = value

                    If Not _presentation Is Nothing Then Presentation.RaisePresentationChanged()
                    RaisePresentationChanged()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Because this field is WithEvents, assigning it detaches the Handles methods below from
        ''' the old presentation and attaches them to the new one. It is Friend, so code in the same
        ''' assembly can write it directly and bypass the events raised by the Presentation setter.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation

        ''' <summary>
        ''' Gets a instance of the presented object.
        ''' </summary>
        Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
            Get
                ' Reads through to the presentation. With no presentation the result is Nothing
                ' rather than an exception.
                If Not Presentation Is Nothing Then
                    Return Presentation.PresentedObject
                Else
                    Return Nothing
                End If
            End Get
            Set(value As Object)
                ' Same guard as Settings: with no presentation, or when the same reference is
                ' assigned again, nothing is stored and PresentedObjectChanged is not raised.
                If Not Presentation Is Nothing AndAlso Not Presentation.PresentedObject Is value Then
                    Presentation.PresentedObject = value

                    RaisePresentedObjectChanged()
                End If
            End Set
        End Property

#End Region

#Region "Visibility"
        ''' <summary>
        ''' Shadows Control.Visible only to hide it from IntelliSense, the property grid and
        ''' designer serialization. Reads and writes still go to the base property, so showing and
        ''' hiding behave as before.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Overloads Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
#End Region

#Region "interface events"
        ''' <summary>
        ''' Relays the presentation's source-object event to subscribers of this control, with the
        ''' control as sender and the original RaiseEventArgs as e. It is Overridable, so a derived
        ''' control can filter or extend the relay.
        ''' </summary>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub
        ''' <summary>Ereignis from the presentation tool </summary>
        ''' <remarks>Gets invoked, when an underlying control raises an event.<br/>
        ''' It can be used to relay equal named handlers outside the tool.	
        ''' </remarks>
        Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        ''' <summary>Ereignis wird gefeuert, sobald Presentation verändert wurde.</summary>
        Public Overridable Sub RaisePresentationChanged() Implements IDevicePresentationTool.RaisePresentationChanged
            ' Public, so any holder of the interface can trigger the event. The arguments are
            ' always EventArgs.Empty.
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Ereignis wird gefeuert, sobald Presentation verändert wurde.</summary>
        Public Event PresentationChanged(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationChanged
        ''' <summary>Ereignis wird gefeuert, sobald völlig andere Objekt präsentiert wurde.</summary>
        Public Overridable Sub RaisePresentedObjectChanged() Implements IDevicePresentationTool.RaisePresentedObjectChanged
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Ereignis wird gefeuert, sobald völlig andere Objekt präsentiert wurde.</summary>
        Public Event PresentedObjectChanged(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Passes the presentation's single-setting change through unchanged and only replaces the
        ''' sender with this control.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub
        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.RaisePresentationSettingChanged
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        ''' <summary>Ereignis wird gefeuert, sobald Setting von Presentation verändert wurde.</summary>
        Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged
        ''' <summary>
        ''' Differs from PresentationSettingChanged: this event signals that the whole settings
        ''' object was replaced, as the Settings setter does, and it carries no detail.
        ''' </summary>
        Public Overridable Sub RaisePresentationSettingsChanged() Implements IDevicePresentationTool.RaisePresentationSettingsChanged
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Ereignis wird gefeuert, sobald Settings vollkommen verändert wurden, also die ganzen Settings sind neue auf Grund von Objectänderung!</summary>
        Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region

        ''' <summary>
        ''' String interpolation turns a Nothing Text into an empty string, so the debugger display
        ''' never shows null.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"{Text}"
        End Function


        ''' <summary>
        ''' Parameterless constructor for the designer and for derived types; it passes Nothing as
        ''' py.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing)
        End Sub
        ''' <summary>
        ''' The presentation is created first, with this control as its owner. Because assignment
        ''' goes through the Presentation setter, PresentationChanged is already raised while the
        ''' constructor is still running.
        ''' </summary>
        Public Sub New(py As Py)
            Presentation = New DevicePresentation(Me, py, Nothing)

            Me.AutoSize = True
            ' At design time the Text supplied by the designer stays. At run time Text is cleared,
            ' so the label starts empty; AutoSize then shrinks it to fit.
            If Presentation.DesignMode Then
            Else
                MyBase.Text = ""
            End If
        End Sub
    End Class

  ''' <summary>
  ''' The LinkLabel counterpart of DeviceLabelBase, with the same members and behaviour. Link
  ''' handling comes from LinkLabel and is left untouched.
  ''' </summary>
  <Diagnostics.DebuggerDisplay("{ToString}")> _
  <ToolboxBitmap(GetType(LinkLabel))> _
  Public MustInherit Class DeviceLinkLabelBase
    Inherits System.Windows.Forms.LinkLabel
    Implements IDevicePresentationTool, IDeviceDesignModeProperty
    Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)

#Region "interface controls"


    Protected Overridable ReadOnly Property ToControl As Control Implements IDevicePresentationTool.ToControl
      Get
        Return Me
      End Get
    End Property
    Private ReadOnly Property DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
      Get
        ' As in the label version, the value comes from Presentation evaluated with the base
        ' designer flag, and it is reachable only through IDeviceDesignModeProperty.
        Return Presentation(MyBase.DesignMode)
      End Get
    End Property

    Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).DiscoverSettings
      Get
        Return Settings
      End Get
    End Property

    Public Overridable Property Settings As DevicePresentationSettings
      Get
        If (Presentation Is Nothing) Then Return Nothing
        ' A ToolSettings of another type, or Nothing, yields Nothing here.
        If Not (TypeOf Presentation.ToolSettings Is DevicePresentationSettings) Then Return Nothing

        Return Presentation.ToolSettings
      End Get
      Set(value As DevicePresentationSettings)
        ' Does nothing without a presentation or for the same reference. Otherwise it stores the
        ' value and then raises PresentationSettingsChanged.
        If Not Presentation Is Nothing AndAlso Not Presentation.ToolSettings Is value Then
          Presentation.ToolSettings = value
          RaisePresentationSettingsChanged()
        End If
      End Set
    End Property

      <System.ComponentModel.Browsable(False)> _
      <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
      Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
      Get
        Return _presentation
      End Get
      Set(value As DevicePresentation)
        ' The new presentation raises its own change event before this control raises
        ' PresentationChanged. Assigning Nothing raises only the control's event.
        If Not _presentation Is value Then
          _presentation = value

          If Not _presentation Is Nothing Then Presentation.RaisePresentationChanged()
          RaisePresentationChanged()
        End If
      End Set
    End Property
    ''' <summary>
    ''' Assigning this WithEvents field rewires the Handles methods below to the new presentation.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' Gets a instance of the presented object.
    ''' </summary>
    Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
      Get
        If Not Presentation Is Nothing Then
          Return Presentation.PresentedObject
        Else
          Return Nothing
        End If
      End Get
      Set(value As Object)
        ' An unchanged reference or a missing presentation leaves everything as is, and no event
        ' is raised.
        If Not Presentation Is Nothing AndAlso Not Presentation.PresentedObject Is value Then
          Presentation.PresentedObject = value

          RaisePresentedObjectChanged()
        End If
      End Set
    End Property

#End Region

#Region "Visibility"
    ''' <summary>
    ''' Hidden from designer and editor only; the value passes straight through to the base Visible.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Overloads Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
#End Region

#Region "interface events"
    ''' <summary>
    ''' Re-raises the presentation's source-object event with this link label as sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
      RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    ''' <summary>Ereignis from the presentation tool </summary>
    ''' <remarks>Gets invoked, when an underlying control raises an event.<br/>
    ''' It can be used to relay equal named handlers outside the tool.	
    ''' </remarks>
    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    ''' <summary>Ereignis wird gefeuert, sobald Presentation verändert wurde.</summary>
    Public Overridable Sub RaisePresentationChanged() Implements IDevicePresentationTool.RaisePresentationChanged
      RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    ''' <summary>Ereignis wird gefeuert, sobald Presentation verändert wurde.</summary>
    Public Event PresentationChanged(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentationChanged
    ''' <summary>Ereignis wird gefeuert, sobald völlig andere Objekt präsentiert wurde.</summary>
    Public Overridable Sub RaisePresentedObjectChanged() Implements IDevicePresentationTool.RaisePresentedObjectChanged
      RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    ''' <summary>Ereignis wird gefeuert, sobald völlig andere Objekt präsentiert wurde.</summary>
    Public Event PresentedObjectChanged(sender As Object, e As System.EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Forwards a single setting change with the control as sender.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
      RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.RaisePresentationSettingChanged
      RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    ''' <summary>Ereignis wird gefeuert, sobald Setting von Presentation verändert wurde.</summary>
    Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged
    ''' <summary>
    ''' Signals replacement of the whole settings object, not of one setting.
    ''' </summary>
    Public Overridable Sub RaisePresentationSettingsChanged() Implements IDevicePresentationTool.RaisePresentationSettingsChanged
      RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    ''' <summary>Ereignis wird gefeuert, sobald Settings vollkommen verändert wurden, also die ganzen Settings sind neue auf Grund von Objectänderung!</summary>
    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region

    Public Overrides Function ToString() As String
      ' A Nothing Text shows as an empty string.
      Return $"{Text}"
    End Function


    Public Sub New()
      Me.New(Nothing)
    End Sub
    Public Sub New(py As Py)
      ' The presentation exists before AutoSize and Text are touched, so the design-mode check
      ' below can read it.
      Presentation = New DevicePresentation(Me, py, Nothing)

      Me.AutoSize = True
      ' Keeps the designer's Text at design time and clears it at run time.
      If Presentation.DesignMode Then
      Else
        MyBase.Text = ""
      End If
    End Sub
  End Class
End Namespace
