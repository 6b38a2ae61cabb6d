' Hosts a tree view and a progress bar that monitor a device state object, and keeps them in step
' with a shared DevicePresentation. The presentation owns both the presented object and the tool
' settings. The control's PresentedObject and Settings properties read and write through it, and
' raise change events only when the reference actually changes. A new presented object is pushed
' on to both child views, while the presentation and settings go to the tree view only. Events
' from the presentation are re-raised with the control as sender, and the expand/collapse menu
' items mirror the tree view's bExpandTheList setting in both directions.
Imports DALDATOR.Devices
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices.Forms.Interfaces

Namespace DALDATOR.Devices.Forms

''' <summary>
''' gui tool control to show a device monitor module
''' for telemetric and status informations of DevicePyr
''' </summary>
''' <remarks></remarks>
<ToolboxBitmap(GetType(UserControl))> _
Public Class DevicePyrControl
    Implements IDeviceDesignModeProperty
    Implements IDevicePresentationTool
    Implements IDevicePresentationToolSettings(Of DevicePyrSettings)


    ''' <summary>
    ''' The parameterless constructor presents nothing yet, with default pyr settings (the pyr
    ''' form writes its dialog settings through them).
    ''' </summary>
    Sub New()
        Me.New(Nothing, New DevicePyrSettings)
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first, because the Presentation setter hands the new
    ''' presentation to DevicePyrTreeView1. The handlers are attached before Presentation is
    ''' assigned. py is passed unchanged into the new DevicePresentation together with the settings.
    ''' </summary>
    Sub New(ByVal py As Py, ByVal settings As DevicePyrSettings)
        InitializeComponent()
        AddHandler PresentedObjectChanged, AddressOf DevicePyrControl_PresentedObjectChanged
        AddHandler DevicePyrTreeView1.PresentationSettingChanged, AddressOf DevicePyrTreeView1_PresentationSettingChanged
        Presentation = New DevicePresentation(Me, py, settings)
    End Sub

    ''' <summary>
    ''' Both menu items share this handler and tell themselves apart by sender. The Finally block
    ''' re-syncs the checked states from the setting whatever happened, so after an exception the
    ''' menu still shows the setting's current value. The exception itself is only shown in a
    ''' message box.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_expand.Click, MenuItem_collapse.Click
        Try

            If sender Is MenuItem_expand Then
                Me.DevicePyrTreeView1.Settings.bExpandTheList = True

            ElseIf sender Is MenuItem_collapse Then
                Me.DevicePyrTreeView1.Settings.bExpandTheList = False

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            setStateMenueExpandCollapse()
        End Try
 
    End Sub

    ''' <summary>
    ''' Keeps the menu in step when bExpandTheList is changed other than through the menu. Any other
    ''' setting name is ignored here.
    ''' </summary>
    Private Sub DevicePyrTreeView1_PresentationSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs)
        Select Case e.SettingName
            Case SettingName.bExpandTheList
                setStateMenueExpandCollapse()
        End Select
    End Sub

    Private Sub setStateMenueExpandCollapse()
        ' The two items are always set opposite to each other, so exactly one appears checked:
        ' True checks expand, False checks collapse.
        Me.MenuItem_expand.Checked = Me.DevicePyrTreeView1.Settings.bExpandTheList
        Me.MenuItem_collapse.Checked = Not Me.DevicePyrTreeView1.Settings.bExpandTheList

        setStateMenueExpandCollapseBackcolor(Me.MenuItem_expand)
        setStateMenueExpandCollapseBackcolor(Me.MenuItem_collapse)
    End Sub
    ''' <summary>
    ''' sender is late bound, so any object with Checked and BackColor members works. A checked item
    ''' is highlighted light blue, and an unchecked one takes the menu strip's background so it
    ''' blends back in.
    ''' </summary>
    Private Sub setStateMenueExpandCollapseBackcolor(ByVal sender As Object)
        If sender.Checked Then
            sender.BackColor = Color.LightBlue
        Else
            sender.BackColor = Me.MenuStrip1.BackColor
        End If

    End Sub

    Private Sub DevicePyrControl_PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  
        ' Runs after the PresentedObject setter has stored a different reference. Both child views
        ' get the same object, including Nothing.
        Me.DevicePyrTreeView1.PresentedObject = Me.PresentedObject
        Me.DevicePyrProgressBar1.PresentedObject = Me.PresentedObject
    End Sub


    Private Sub DevicePyrControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.PresentedObject = Nothing
    End Sub

#Region "properties IDevicePresentationTool"

    Protected Overridable ReadOnly Property ToControl() As System.Windows.Forms.Control
        Get
            Return Me
        End Get
    End Property

#Region "IDeviceDesignModeProperty"
    Private ReadOnly Property IDeviceDesignModeProperty_DesignMode() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            ' Hands the base control's DesignMode to the presentation's default indexed property
            ' and returns whatever that yields.
            Return Me.Presentation(MyBase.DesignMode)
        End Get
    End Property
#End Region


#Region "IDevicePresentationToolDiscoverSettings interface"

    ''' <summary>
    ''' Returns the same object as Settings, typed as the base settings class, so it is Nothing in
    ''' the same cases.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings
        Get
            Return Me.Settings
        End Get
    End Property
#End Region

#Region "IDevicePresentationToolSettings(Of DevicePyrSettings)"


    Public Overridable Property Settings() As Settings.DevicePyrSettings Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DevicePyrSettings).Settings
        Get
            If Me.Presentation Is Nothing Then
                Return Nothing
            Else
                ' Returns Nothing when there is no presentation or its ToolSettings is not a
                ' pyr settings object.
                If TypeOf Me.Presentation.ToolSettings Is Settings.DevicePyrSettings = False Then
                    Return Nothing
                Else
                    Return CType(Me.Presentation.ToolSettings, Settings.DevicePyrSettings)
                End If
            End If

        End Get
        Set(ByVal value As Settings.DevicePyrSettings)
            ' The presentation's settings are replaced, and PresentationSettingsChanged raised,
            ' only when value is a different reference. The tree view receives value in every
            ' case, even without a presentation.
            If Me.Presentation IsNot Nothing Then
                If Me.Presentation.ToolSettings IsNot value Then
                    Me.Presentation.ToolSettings = value
                    Me.RaisePresentationSettingsChanged()
                End If
            End If
            If Me.DevicePyrTreeView1 IsNot Nothing Then
                Me.DevicePyrTreeView1.Settings = value
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' contains a presentation for the gui tools and handles the presented object
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
        Get
            Return Me._presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' On a real change, the new presentation first raises its own PresentationChanged,
            ' then the control raises its own. Assigning the same presentation again raises
            ' nothing but still re-hands it to the tree view.
            If Me._presentation IsNot value Then
                Me._presentation = value
                If Me._presentation IsNot Nothing Then
                    Me.Presentation.RaisePresentationChanged()
                End If
                Me.RaisePresentationChanged()
            End If
            If Me.DevicePyrTreeView1 IsNot Nothing Then
                Me.DevicePyrTreeView1.Presentation = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because this field is WithEvents, each assignment moves the Handles-bound handlers below
    ''' from the old presentation to the new one. Only the current presentation's events are
    ''' relayed.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation

    ''' <summary>
    ''' contains any object which holds the state of a measure device
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
        Get
            ' The presented object lives in the presentation, not in the control.
            If Me.Presentation IsNot Nothing Then
                Return Me.Presentation.PresentedObject
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            ' Without a presentation the assignment is silently dropped. Otherwise
            ' PresentedObjectChanged fires only for a different reference, and that event is what
            ' pushes the object into the child views.
            If Me.Presentation IsNot Nothing Then
                If Not Me.Presentation.PresentedObject Is value Then
                    Me.Presentation.PresentedObject = value
                    Me.RaisePresentedObjectChanged()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' gets or set the current visual visiblity of tools to manage visiblity model
    ''' doesnt use the baseclass property to have independence of desingmodestatus
    ''' doesnt use a property_changed event and dont fire a property changed event
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible() As Boolean
        Get
            ' Because this property is Shadows, code holding this control as a plain Control
            ' reaches the base Visible directly. Both paths end at the same base property.
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' raise the forwarded Presentation_SourceObjectRaisingEvent from the DevicePresentation
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        ' Re-raised with the control as sender, so subscribers of the tool see the control rather
        ' than the presentation.
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDevicePresentationTool.PresentationChanged

    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' raises the settings raise event of _presentation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        ' Single-setting changes from the presentation are relayed the same way, with the control
        ' as sender.
        Me.RaisePresentationSettingChanged(e)
    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub
    Public Event PresentationSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged

    ''' <summary>
    ''' Raised when the whole settings object is swapped. PresentationSettingChanged, by contrast,
    ''' carries the name of one changed setting.
    ''' </summary>
    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged

#End Region

End Class
End Namespace
