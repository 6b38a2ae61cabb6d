' A tab control base built around a DevicePresentation, whose settings and presented object it
' exposes as its own and whose events it re-raises with itself as sender. Setting the presented
' object also pushes that value down to every nested presentation tool on the tab pages. The
' constructor attaches the presentation and empties the tab pages, and OnControlAdded removes and
' disposes any tab page that is not a DeviceTabPageHost. When the presentation raises SetVisible,
' the top-level form is captured. The first of that form's HandleCreated, Load or Shown events
' then selects every tab from last to first and releases the form.
Imports System.Linq
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Devices.Forms.Attributes
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Enumerations
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Devices

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Arbeitstitel: DeviceTabControlHost statt DeviceTabControl, weil ansonsten das Standard .Net Control verhindert wird und im Designer nicht problemlos nutzbar bleibt.
''' </summary>
<ToolboxItem(False)> _
<DebuggerDisplay("{ToString}")> _
<Drawing.ToolboxBitmap(GetType(TabControl))> _
Public MustInherit Class DeviceTabControlHost
    Inherits System.Windows.Forms.TabControl
    Implements IDevicePresentationTool
    Implements IDevicePresentationToolSettings(Of DevicePresentationSettings)
    Implements IDeviceDesignModeProperty
    ''' <summary>
    ''' Returns this control itself; derived classes can override it to expose a different control.
    ''' </summary>
    Protected Overridable ReadOnly Property ToControl As Control
        Get
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' Makes the base class's protected DesignMode available through the interface.
    ''' </summary>
    ReadOnly Property DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
        Get
            Return MyBase.DesignMode
        End Get
    End Property
    Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings
        Get
            Return Settings
        End Get
    End Property
    ''' <summary>
    ''' Reads Nothing when there is no presentation or its ToolSettings is not a
    ''' DevicePresentationSettings. Writes are dropped without a presentation, and
    ''' PresentationSettingsChanged fires only when a different instance is assigned.
    ''' </summary>
    Public Overridable Property Settings() As DevicePresentationSettings Implements IDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
        Get
            If Presentation Is Nothing Then Return Nothing
            If Not TypeOf Presentation.ToolSettings Is DevicePresentationSettings Then Return Nothing
            Return Presentation.ToolSettings
        End Get
        Set(value As DevicePresentationSettings)
            If Not Presentation Is Nothing Then
                If Not Presentation.ToolSettings Is value Then
                    Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Represents the Presentation instance of the Display Source for the ActivePresentationObject.DisplaySource
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Presentation() As DevicePresentation Implements IDevicePresentationTool.Presentation
        Get
            Return _presentation
        End Get
        Set(ByVal value As DevicePresentation)
            ' Compares references, so assigning the current instance raises nothing. Assigning
            ' Nothing still raises this control's PresentationChanged but skips the presentation's
            ' own event.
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
    ''' Declared WithEvents, so reassigning it moves the Handles subscriptions below to the new
    ''' presentation.
    ''' </summary>
    Friend WithEvents _presentation As DevicePresentation
    ''' <summary>
    ''' Defines the ITabControl as IDeviceProvider and passes the member to the Presentation Class
    ''' </summary>

    Public Overridable Property PresentedObject() As Object Implements IDevicePresentationTool.PresentedObject
        Get
            If Presentation Is Nothing Then
                Return Nothing
            Else
                Return Presentation.PresentedObject
            End If
        End Get
        Set(ByVal Value As Object)
            ' Without a presentation the value is silently lost. The order is store, notify, then
            ' propagate, so handlers of PresentedObjectChanged run before the nested tools are
            ' updated.
            If Not Presentation Is Nothing Then
                If Not Presentation.PresentedObject Is Value Then
                    Presentation.PresentedObject = Value
                    RaisePresentedObjectChanged()
                    UpdateTabPagesDeviceCollection()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the controls inside each tab page are visited, not the tab pages themselves. For
    ''' example, a tool inside a panel on a page is reached through the recursive overloads below.
    ''' </summary>
    Protected Overridable Sub UpdateTabPagesDeviceCollection()
        For Each TabPage As TabPage In TabPages
            For Each Control As Control In TabPage.Controls
                UpdateTabPagesDeviceCollection(Control)
            Next
        Next
    End Sub
    ''' <summary>
    ''' After updating a tool, the walk continues into that tool's own children, so nested tools
    ''' also receive this control's presented object.
    ''' </summary>
    Friend Sub UpdateTabPagesDeviceCollection(c As Control)
        If TypeOf c Is IDevicePresentationTool Then
            CType(c, IDevicePresentationTool).PresentedObject = PresentedObject
        End If
        UpdateTabPagesDeviceCollection(c.Controls)
    End Sub
    Friend Sub UpdateTabPagesDeviceCollection(ByVal clist As Control.ControlCollection)
        For Each control As Control In clist
            UpdateTabPagesDeviceCollection(control)
        Next
    End Sub
    ''' <summary>
    ''' Obsolete. Redirects to the TabControl
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
     Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Re-raises the presentation's event with this control as the sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub
    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
    End Sub
    Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged
    ''' <summary>
    ''' Passes the presentation's setting change on unchanged, with this control as the sender.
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
    ''' <summary>
    ''' Used by the DebuggerDisplay attribute, so the debugger shows the control's Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}", Name)
    End Function
    ''' <summary>
    ''' presen must not be Nothing, because its members are touched before anything else. Parent is
    ''' set and _eList cleared before the assignment, which then raises the presentation's and this
    ''' control's PresentationChanged.
    ''' </summary>
    Sub New(presen As DevicePresentation)
        presen.Parent = Me
        presen._eList.Clear()
        Presentation = presen
        MyBase.RightToLeft = RightToLeft.No
        MyBase.Alignment = TabAlignment.Top
        MyBase.TabPages.Clear()
    End Sub

    ''' <summary>
    ''' This implementation just allows single instane of TabPageHost. Any other TabPage needs to be added by Host
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Runs after the base handling. A plain TabPage is removed and disposed as soon as it is
        ' added, while non-TabPage controls are left alone.
        MyBase.OnControlAdded(e)
        If TypeOf e.Control Is TabPage Then
            If TypeOf e.Control Is DeviceTabPageHost Then
            Else
                TabPages.Remove(e.Control)
                e.Control.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The String parameter receives the text "True" through the implicit Boolean conversion. The
    ''' form is captured only until the first ready call has completed.
    ''' </summary>
    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        value = True
        If Not _done Then
            _form = TopLevelControl
        End If
    End Sub
    ''' <summary>
    ''' Becomes True once OnTopLevelControlReady has run on the control's own thread.
    ''' </summary>
    Private _done As Boolean = False
    Private Sub DeviceTabControl_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
    End Sub
    Friend WithEvents _form As Form
    Private Sub _form_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.HandleCreated
        OnTopLevelControlReady()
    End Sub
    Private Sub _form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Load
        OnTopLevelControlReady()
    End Sub
    Private Sub _form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Shown
        OnTopLevelControlReady()
    End Sub
    ''' <summary>
    ''' Does nothing when called from another thread, and in that case the form stays captured. With
    ''' three pages it selects indexes 2, 1 and 0, leaving the first tab selected; with no pages the
    ''' loop is skipped.
    ''' </summary>
    Friend Sub OnTopLevelControlReady()
        If Not InvokeRequired Then
            For i = TabPages.Count - 1 To 0 Step -1
                SelectedTab = TabPages(i)
            Next
            ' Clearing the WithEvents field detaches the three form handlers, so only the first of
            ' those events gets here.
            _form = Nothing
            _done = True
        End If
    End Sub
End Class
End Namespace
