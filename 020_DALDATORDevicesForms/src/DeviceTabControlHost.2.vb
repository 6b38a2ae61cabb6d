Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
    ''' <summary>
    ''' Base for tab controls that show one presented object on several DeviceTabPageHost pages. It
    ''' is hidden from the toolbox, and derived classes pass in the presentation.
    ''' </summary>
    <Global.System.Drawing.ToolboxBitmap(GetType(Global.System.Windows.Forms.TabControl)), Global.System.ComponentModel.ToolboxItem(False)> <Global.System.Diagnostics.DebuggerDisplay("{ToString}")> Public MustInherit Class DeviceTabControlHost
        Inherits Global.System.Windows.Forms.TabControl
        Implements iDeviceDesignModeProperty, iDevicePresentationTool, iDevicePresentationToolSettings(Of DevicePresentationSettings)
        ''' <summary>
        ''' Defines a Cast to make the implemented interfaces available
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl() As Global.System.Windows.Forms.Control
            Get
                Return Me
            End Get
        End Property
        Private ReadOnly Property DesignMode1() As Boolean Implements iDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation(DesignMode)
            End Get
        End Property

        ''' <summary>
        ''' Returns the settings object to use with the DiscoverSettings() method
        ''' </summary>
        ''' <remarks>
        ''' This enables multiple settings 
        ''' </remarks>
        Public Overridable ReadOnly Property DiscoverSettings() As DevicePresentationSettings Implements iDevicePresentationToolSettings(Of DevicePresentationSettings).DiscoverSettings
            Get
                Return Settings
            End Get
        End Property

        ''' <summary>
        ''' Enables strogly typed access to the presentation settings
        ''' </summary>
        ''' <remarks>
        ''' The Settings in DevicePresentation can hold only one Objcet a a time. That is a default programming for that kind of objects and can't be modified. To provide stroing multiple setings use the DiscoverSettings() method, implement an own Interface for your Settings and cast it in the aproppriate way.
        ''' </remarks>
        Public Overridable Property Settings() As DevicePresentationSettings Implements iDevicePresentationToolSettings(Of DevicePresentationSettings).Settings
            Get
                If IsNothing(Presentation) Then Return Nothing
                If Not TypeOf Presentation.ToolSettings Is DevicePresentationSettings Then Return Nothing
                Return CType(Presentation.ToolSettings, DevicePresentationSettings)
            End Get
            Set(value As DevicePresentationSettings)
                If IsNothing(Presentation) Then Exit Property
                If Not Presentation.ToolSettings Is value Then
                    Presentation.ToolSettings = value
                    RaisePresentationSettingsChanged()
                End If

            End Set
        End Property
        ''' <summary>
        ''' This Presentation  will be assiged automatically to the control by code
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False), Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Overridable Property Presentation As DevicePresentation Implements iDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                If Not _presentation Is value Then
                    _presentation = value
                    If _presentation IsNot Nothing Then
                        Presentation.RaisePresentationChanged()
                    End If
                    Me.RaisePresentationChanged()
                End If

            End Set
        End Property
#Region "Strogly typed access to the Presentation object"
        Friend WithEvents _presentation As DevicePresentation
        ''' <summary>
        ''' Enables access to the contained Py
        ''' </summary>
        ''' <value>A Py object or derived type</value>
        ''' <returns>A Py object or derived type</returns>
        Public Overridable Property PresentedObject As Object Implements iDevicePresentationTool.PresentedObject
            Get
                If Presentation IsNot Nothing Then Return Presentation.PresentedObject
                Return Nothing
            End Get
            Set(value As Object)
                If Not Presentation Is Nothing Then
                    If Presentation.PresentedObject IsNot value Then
                        Presentation.PresentedObject = value
                        Me.RaisePresentedObjectChanged()
                        ' Runs after PresentedObjectChanged, so nested tools get the new object
                        ' only after this control's listeners have run.
                        UpdateTabPagesDeviceCollection()           'Update the containers to maintain integrity
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set all other Parents and raise the SetDevice Event this Presentation holds
        ''' </summary>
        Protected Overridable Sub UpdateTabPagesDeviceCollection()
#Region "Set the Devicecollection in the embedded Controls"
            ' Only controls inside the tab pages are reached. Each page is walked recursively.
            For Each tp As Global.System.Windows.Forms.TabPage In Me.TabPages
                For Each c As Global.System.Windows.Forms.Control In tp.Controls
                    UpdateTabPagesDeviceCollection(c)
                Next
            Next
#End Region
        End Sub
        Friend Sub UpdateTabPagesDeviceCollection(c As Global.System.Windows.Forms.Control)
            ' Every descendant that is a presentation tool gets this control's PresentedObject.
            ' Its children are still visited afterwards. For the tools shown here, the identity
            ' check in the setter keeps repeat visits from raising events again.
            If TypeOf c Is iDevicePresentationTool Then CType(c, iDevicePresentationTool).PresentedObject = PresentedObject
            UpdateTabPagesDeviceCollection(c.Controls)
        End Sub
        Friend Sub UpdateTabPagesDeviceCollection(clist As Global.System.Windows.Forms.Control.ControlCollection)
            For Each ci As Global.System.Windows.Forms.Control In clist
                UpdateTabPagesDeviceCollection(ci)
            Next
        End Sub


#End Region
#Region "Hide Visible behaviour for this control because Visibile don't work if set in  designer code"
        ''' <summary>
        ''' gets the value if the control isvisible or not
        ''' </summary>
        <Global.System.ComponentModel.Browsable(False), Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never), Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Shadows Property Visible As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
#End Region
        ''' <summary>
        ''' Is raised trough a Call from the Presentation CHild
        ''' </summary>
        ''' <remarks>
        ''' Enables to change the way a raising event will be handled in a co tainer
        ''' </remarks>
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        ''' <summary>
        ''' Raised before the Source Objectr here will raised Event from the Presentation.
        ''' </summary>
        ''' <remarks>
        ''' Has to be substituded in container Tools to handle with Events and change the Presentation of the Event args. This is nessesary to guaranty the tool to perform the same on Handling the raised events as without restriction the source object will do. 
        ''' </remarks>
        Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements iDevicePresentationTool.PresentationSourceObjectRaiseEvent
#Region "bindable events preset design help"
        ''' <summary>
        ''' Raises PresentationChanged when the Presentation is assigned
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Overridable Sub RaisePresentationChanged() Implements iDevicePresentationTool.RaisePresentationChanged
            RaiseEvent PresentationChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the Presentation changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Event PresentationChanged(sender As Object, e As Global.System.EventArgs) Implements iDevicePresentationTool.PresentationChanged

        ''' <summary>
        ''' Is Raised when the value of PresentedObject changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Overridable Sub RaisePresentedObjectChanged() Implements iDevicePresentationTool.RaisePresentedObjectChanged
            RaiseEvent PresentedObjectChanged(Me, System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Is Raised when the value of PresentedObject changes
        ''' </summary>
        <Global.System.ComponentModel.Browsable(True)> Public Event PresentedObjectChanged(sender As Object, e As Global.System.EventArgs) Implements iDevicePresentationTool.PresentedObjectChanged

        ''' <summary>
        ''' Raised if Settings in the Presentation changed
        ''' </summary>
        ''' <remarks>Is not Bubbling up to the parent Tool, need to be handled on the parent Tool manually</remarks>
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub
        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs) Implements iDevicePresentationTool.RaisePresentationSettingChanged
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements iDevicePresentationTool.PresentationSettingChanged
        Public Overridable Sub RaisePresentationSettingsChanged() Implements iDevicePresentationTool.RaisePresentationSettingsChanged
            RaiseEvent PresentationSettingsChanged(Me, System.EventArgs.Empty)
        End Sub
        Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements iDevicePresentationTool.PresentationSettingsChanged

#End Region
        Public Overrides Function ToString() As String
            Return String.Format("{0}", Me.Name)
        End Function
        Public Sub New(presen As DevicePresentation)
            MyBase.New()
            ' presen must not be Nothing. Parent is set before the setter raises
            ' PresentationChanged, so handlers that read Parent already find this control.
            presen.Parent = Me
            presen._eList.Clear()
            Me.Presentation = presen
            Me.RightToLeft = Windows.Forms.RightToLeft.No
            Me.Alignment = Global.System.Windows.Forms.TabAlignment.Top
            ' Starts with no pages. Pages are added later and must be DeviceTabPageHost.
            Me.TabPages.Clear()
        End Sub
#If Not Framework = "CF" Then
        ''' <summary>
        ''' Any TabPage that is not a DeviceTabPageHost is removed and disposed right after it is
        ''' added, including plain pages added by designer code. The caller is left holding a
        ''' disposed page.
        ''' </summary>
        Protected Overrides Sub OnControlAdded(e As System.Windows.Forms.ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is System.Windows.Forms.TabPage Then
                If Not (TypeOf e.Control Is DeviceTabPageHost) Then
                    TabPages.Remove(TryCast(e.Control, Windows.Forms.TabPage))
                    e.Control.Dispose()
                End If
            End If
        End Sub
#End If
        ''' <summary>
        ''' Until the tabs have been initialised once, this remembers the top-level form so that its
        ''' events can run OnTopLevelControlReady. If the top-level control is missing or not a
        ''' Form, _form stays Nothing and nothing is hooked.
        ''' </summary>
        Private Sub _presentation_SetVisible(ByRef value As String, e As EventArgs) Handles _presentation.SetVisible
            value = True
            If _done Then Exit Sub
            _form = TryCast(Me.TopLevelControl, Global.System.Windows.Forms.Form)
        End Sub
        Private Sub DeviceTabControl_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated

        End Sub

        Private Sub _form_HandleCreated(sender As Object, e As EventArgs) Handles _form.HandleCreated
            OnTopLevelControlReady()
        End Sub

        Private Sub _form_Load(sender As Object, e As EventArgs) Handles _form.Load
            OnTopLevelControlReady()
        End Sub

        Private Sub _form_Shown(sender As Object, e As EventArgs) Handles _form.Shown
            OnTopLevelControlReady()
        End Sub

        Friend WithEvents _form As Global.System.Windows.Forms.Form
        Dim _done As Boolean = False

        ''' <summary>
        ''' Runs on whichever of the form's HandleCreated, Load or Shown comes first. Clearing _form
        ''' detaches the WithEvents handlers, so later events do nothing.
        ''' </summary>
        Friend Sub OnTopLevelControlReady()
            ' Off the UI thread it returns without work, and _done stays False, so a later call
            ' can still run.
            If Me.InvokeRequired Then Exit Sub

            ' Selects every page once, from last to first, so each page is shown once and the
            ' first tab ends up selected. With no pages the loop does not run.
            For ix As Integer = TabPages.Count - 1 To 0 Step -1
                SelectedTab = TabPages(ix)
            Next
            _form = Nothing
            ' Stops SetVisible from capturing the form again.
            _done = True
        End Sub
    End Class
End Namespace
