' Wraps a DeviceParameterDisplays control and a top MenuStrip in one PictureBox, so the displays
' and the menu act as a single presentation tool. Nearly every property is forwarded to the inner
' _disps control. When _disps is absent, reads return Nothing or False and writes are dropped.
' Events of the assigned presentation reach the wrapper through the WithEvents field _presentation
' and are raised again with the wrapper as sender. The constructor must build _disps before
' anything else, because each menu item and the shared context menu depend on it.
Imports DALDATOR.Devices.Forms.MenuStrip
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Imports System.ComponentModel
Imports System.ComponentModel.Design
Namespace DALDATOR.Devices.Forms
''' <summary>
''' Kombinacie zobrazovaca s menu pre DeviceParameterDisplays
''' </summary>
''' <remarks></remarks>

<ToolboxItem(False)>
Public Class DeviceParameterDisplaysWithMenu
    Inherits PictureBox
    Implements IDeviceDesignModeProperty, IDevicePresentationTool, IDevicePresentationToolSettings(Of DeviceParameterContainerSettings)

#Region "Interfaces"
#Region "IDeviceDesignModeProperty"
    Private ReadOnly Property DesignMode() As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            ' When _disps is absent, Nothing converts to False for a Boolean, so design mode is
            ' reported as off.
            If Not (_disps Is Nothing) Then Return CType(_disps, IDeviceDesignModeProperty).DesignMode Else Return Nothing
        End Get
    End Property

#End Region
#Region "IDevicePresentationToolSettings"

    ''' <summary>
    ''' Returns the same object as Settings, typed as the more general DevicePresentationSettings.
    ''' </summary>
    Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
        Get
            Return Settings

        End Get
    End Property

    Public Overridable Property Settings As DeviceParameterContainerSettings Implements IDevicePresentationToolSettings(Of DeviceParameterContainerSettings).Settings
        Get
            If Not (_disps Is Nothing) Then Return _disps.Settings Else Return Nothing
        End Get
        Set(value As DeviceParameterContainerSettings)
            ' A setting assigned while _disps is Nothing is discarded, and a later read still
            ' returns Nothing.
            If Not (_disps Is Nothing) Then _disps.Settings = value
        End Set
    End Property

   
#End Region
#Region "IDevicePresentationTool"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
        Get
            If Not (_disps Is Nothing) Then Return _disps.Presentation Else Return Nothing
        End Get
        Set(value As DevicePresentation)
            ' _presentation is only updated together with _disps, so the event handlers below
            ' follow the presentation that the inner displays actually use.
            If Not (_disps Is Nothing) Then
                _disps.Presentation = value
                ' Assigning to the WithEvents field unhooks the handlers from the previous
                ' presentation and hooks them to the new one; assigning Nothing leaves no handlers
                ' attached.
                _presentation = value

            End If
        End Set
    End Property

    Friend WithEvents _presentation As DevicePresentation
    Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
        Get
            If Not (_disps Is Nothing) Then Return _disps.PresentedObject Else Return Nothing
        End Get


        Set(value As Object)
            If Not (_disps Is Nothing) Then _disps.PresentedObject = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Visible only to hide it from the property grid and from designer
    ''' serialization; the value is passed straight through.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Raised again with Me as sender, so subscribers see this wrapper rather than the inner
    ''' presentation.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    ''' <summary>
    ''' The Presentation setter does not call this, so PresentationChanged fires only when a caller
    ''' invokes this method.
    ''' </summary>
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)

    End Sub
    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Relays a single changed setting of the current presentation through
    ''' RaisePresentationSettingChanged, which derived classes may override.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)

    End Sub
    Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)

        RaiseEvent PresentationSettingChanged(Me, e)

    End Sub
    Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)

    End Sub

    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region
#Region "IDeviceParameterContainerTool"
    ''' <summary>
    ''' These members mirror the container-tool surface of _disps but are not bound to any interface
    ''' in the Implements list.
    ''' </summary>
    Overridable Property DeviceParameterElementTemplate As IDevicePresentationTool
        Get
            If _disps Is Nothing Then Return Nothing Else Return _disps.DeviceParameterElementTemplate
        End Get
        Set(value As IDevicePresentationTool)
            If Not (_disps Is Nothing) Then _disps.DeviceParameterElementTemplate = value
        End Set
    End Property

    Public Overridable ReadOnly Property PresentedParameters As ParameterHeader()
        Get
            If _disps Is Nothing Then Return Nothing Else Return _disps.PresentedParameters

        End Get
    End Property

    Overridable ReadOnly Property CanPresentParameters As Boolean
        Get
            If _disps Is Nothing Then Return False Else Return _disps.CanPresentParameters
        End Get
    End Property
    ''' <summary>
    ''' Unlike the members above, this one has no Nothing check on _disps.
    ''' </summary>
    Overridable Property InsertControlMode As DeviceContainerHostInsertControlMode
        Get
            Return _disps.InsertControlMode
        End Get
        Set(value As DeviceContainerHostInsertControlMode)
            _disps.InsertControlMode = value
        End Set
    End Property

#End Region
#End Region

#Region "Elements"
    ''' <summary>
    ''' Assigned in the constructor and docked to fill the wrapper.
    ''' </summary>
    Friend WithEvents _disps As DeviceParameterDisplays
    Friend WithEvents _menu As System.Windows.Forms.MenuStrip
#End Region

#Region "Constructor"
    Public Sub New()

        _disps = New DeviceParameterDisplays
        _menu = New System.Windows.Forms.MenuStrip
        ' Each item receives the wrapper itself, so the menu acts through the forwarding members
        ' of this class; CloseAll is pushed to the right edge of the strip.
        Me._menu.Items.AddRange(New ToolStripItem() {New DeviceParameterMenuStripItemDisplaysCloseAll(Me) With {.Alignment = ToolStripItemAlignment.Right},
                 New DeviceParameterMenuStripItemDisplaysWithThreshold(Me)})
        _disps.Dock = DockStyle.Fill
        _disps.Parent = Me

        ' The displays start in the threshold-showing mode, matching the DisplaysWithThreshold
        ' menu item.
        _disps.Settings.ShowOption = DeviceParameterContainerToolShowOption.DisplaysWithThresholds
        _menu.Dock = DockStyle.Top
        _menu.Parent = Me
        ' The menu strip, the displays and the wrapper all share one context menu, so a
        ' right-click anywhere on the control opens the same menu.
        _menu.ContextMenuStrip = _disps.ContextMenuStrip

        ContextMenuStrip = _disps.ContextMenuStrip

    End Sub

#End Region

#Region "Property"
    Public Overloads Property Name As String
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
            ' Keeps the inner displays' name equal to the wrapper's name; because this property
            ' shadows rather than overrides, a rename made through a plain Control reference does
            ' not reach _disps.
            If Not _disps Is Nothing Then _disps.Name = Name


        End Set
    End Property

    ''' <summary>
    ''' Lets derived classes obtain the control that represents this tool; here it is the wrapper
    ''' itself.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property

#End Region

End Class
End Namespace
