' A TreeView that shows the results of an asynchronous device discovery as a tree of ports,
' devices, optional sensor nodes and measurable parameter nodes, colored by state. Events from the
' device manager's discovery progress object are marshalled onto the UI thread through the
' manager's InvokableForm and then build nodes. Each node is built from the type of the item's
' TreeNodeTemplate, and item and node are linked both ways through Tag and Node. setState
' recomputes checkboxes, the context menu, Enabled and the error icon whenever discovery,
' measurement or parameter-panel loading changes state. The DeviceManager setter assigns the
' WithEvents fields whose Handles clauses receive these events, so it must be set before discovery
' or measurement events can reach the tree. Checking parameter nodes edits
' DeviceManager.SelectedParams, and selecting a node raises _LoadParameterRequired or
' _DeviceDeselected.
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Types
Imports DALDATOR.Core.EventArgs
Imports System.Windows.Forms
Imports System

Namespace Classes
Partial Public Class DiscoverTreeView
    Inherits TreeView

#Region "Constructor"
    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The context menu is built in code with a single toggle item. Its text is the only record
        ' of the toggle state, and it starts as "Collapse All" because the discovery handlers keep
        ' calling ExpandAll.
        Me.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
        Me._menu_ExpandAll = New System.Windows.Forms.ToolStripMenuItem
        _menu_ExpandAll.Text = "Collapse All"
        Me.ContextMenuStrip.Items.Add(_menu_ExpandAll)

        ' Runs before any DeviceManager is assigned, so the error provider first shows
        ' "<DeviceManager=null>".
        Me.setState()

    End Sub
#End Region

#Region "ContextMenu"
    ''' <summary>
    ''' Any text other than the two expected values makes a click do nothing. Each click performs
    ''' the named action and then flips the text to the opposite action.
    ''' </summary>
    Private Sub _menu_ExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menu_ExpandAll.Click
        If Me._menu_ExpandAll.Text = "Expand All" Then
            Me.ExpandAll()
            Me._menu_ExpandAll.Text = "Collapse All"
        ElseIf Me._menu_ExpandAll.Text = "Collapse All" Then
            Me.CollapseAll()
            Me._menu_ExpandAll.Text = "Expand All"
        End If
    End Sub
#End Region

#Region "Discover"
#Region "Discover EventHandler"

    ''' <summary>
    ''' Each discovery event forwards to a handle__ method, which can call itself again on the UI
    ''' thread when the event arrives from a worker thread.
    ''' </summary>
    Private Sub _discover_Begin(ByVal sender As Object, ByVal e As DiscoverBeginEventArgs) Handles _discoverAsyncProgress.Begin
        handle__discover_Begin(e)
    End Sub
    Private Sub _discover_PortCreated(ByVal sender As Object, ByVal e As DiscoverPortCreatedEventArgs) Handles _discoverAsyncProgress.PortCreated
        handle__discover_PortCreated(e)
    End Sub
    Private Sub _discover_PortProgressed(ByVal sender As Object, ByVal e As DiscoverPortProgressEventArgs) Handles _discoverAsyncProgress.PortProgressed
        handle__discover_PortProgressed(e)
    End Sub
    Private Sub _discover_DeviceFound(ByVal sender As Object, ByVal e As DiscoverDeviceCancelEventArgs) Handles _discoverAsyncProgress.DeviceFound
    End Sub
    Private Sub _discoverAsyncProgress_DeviceAdded(ByVal sender As Object, ByVal e As DiscoverDeviceEventArgs) Handles _discoverAsyncProgress.DeviceAdded
        handle__discover_DeviceAdded(e)
    End Sub
    Private Sub _discover_PortCompleted(ByVal sender As Object, ByVal e As DiscoverPortCompletedEventArgs) Handles _discoverAsyncProgress.PortCompleted
        handle__discover_PortCompleted(e)
    End Sub
    Private Sub _discover_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _discoverAsyncProgress.Completed
        handle__discover_Completed(e)
    End Sub
    ''' <summary>
    ''' The control is disabled while the base class raises AfterSelect, and AfterSelect runs
    ''' loadParamList and the events it raises. Afterwards the saved value is written back, which
    ''' replaces any Enabled value that handlers set in the meantime.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim old_Enable As Boolean = Me.Enabled
        Me.Enabled = False
        MyBase.OnAfterSelect(e)
        Me.Enabled = old_Enable
    End Sub
    Private Sub handle__discover_Begin(ByVal e As DiscoverBeginEventArgs)
        ' Marshalling pattern shared by the handlers: if DeviceManager or InvokableForm is
        ' Nothing, the work runs on the calling thread. Otherwise Invoke runs it synchronously on
        ' the form's thread and passes e as the single argument, so the raising thread waits until
        ' the tree is updated.
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover_Begin), e)
        Else
            Try
                ' A new discovery drops all earlier results and disables the context menu until
                ' setState re-enables it after discovery stops.
                Me.Nodes.Clear()
                If Me.ContextMenuStrip IsNot Nothing Then
                    Me.ContextMenuStrip.Enabled = False
                End If

            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                ' Placed in Finally so checkboxes and menu state are recomputed even if clearing
                ' the tree throws.
                Me.setState()
            End Try
        End If
    End Sub

    Private Sub handle__discover_PortCreated(ByVal e As DiscoverPortCreatedEventArgs)

        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover_PortCreated), e)
        Else
            Try
                Dim nodeTemplateType As Type = e.Port.TreeNodeTemplate.[GetType]()
                ' The node type comes from the port's template instance and must have a
                ' constructor that takes the port. Any failure is only logged, and the port then
                ' gets no tree node.
                Dim pnode As DiscoverTreeNode = DirectCast(Activator.CreateInstance(nodeTemplateType, e.Port), DiscoverTreeNode)
                ' Light gray marks a port that is still being scanned; PortCompleted sets its
                ' final color.
                pnode.ForeColor = System.Drawing.Color.LightGray
                pnode.Text = e.Port.DisplayText
                Dim nodelist As TreeNodeCollection = Me.Nodes

                If TypeOf e.Port.Node Is IPORT Then
                    Dim parentport As IPORT = DirectCast(e.Port.Node, IPORT)

                    If TypeOf parentport.Node Is TreeNode Then
                        nodelist = DirectCast(parentport.Node, TreeNode).Nodes
                    End If
                End If

                pnode.Tag = e.Port
                e.Port.Node = pnode
                nodelist.Add(pnode)
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                ' Expanding in Finally keeps newly added ports visible even when building the node
                ' failed.
                Me.ExpandAll()
            End Try
        End If
    End Sub

    Private Sub handle__discover_PortProgressed(ByVal e As DiscoverPortProgressEventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover_PortProgressed), e)
        Else
            Try
                ' Requires PortCreated to have already stored a TreeNode in Port.Node; otherwise
                ' the cast throws and the error is only logged. The text becomes the display text,
                ' two spaces, then the progress text from e.ToString().
                Dim node As TreeNode = DirectCast(e.Port.Node, TreeNode)
                node.Text = String.Format("{0}  {1}", e.Port.DisplayText, e.ToString())
            Catch ex As Exception
                SdkLogger.LogError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shares the node-building path with DeviceAdded.
    ''' </summary>
    Private Sub handle__discover_DeviceFound(ByVal e As DiscoverDeviceCancelEventArgs)
        handle__discover___DeviceFound___DeviceAdded(e)
    End Sub

    Private Sub handle__discover_DeviceAdded(ByVal e As DiscoverDeviceEventArgs)
        handle__discover___DeviceFound___DeviceAdded(e)
    End Sub
    Private Sub handle__discover___DeviceFound___DeviceAdded(ByVal e As DiscoverDeviceEventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover___DeviceFound___DeviceAdded), e)
        Else
            Try
                'create TreeNode and add to PortNode
                Dim nodeTemplateType As Type = e.Device.TreeNodeTemplate.[GetType]()
                ' The device node is created from the device's template type, with the device as
                ' the constructor argument.
                Dim snode As DiscoverTreeNode = DirectCast(Activator.CreateInstance(nodeTemplateType, e.Device), DiscoverTreeNode)

                snode.Tag = e.Device
                e.Device.Node = snode

                snode.Text = e.Device.DisplayText

                ' The device is attached under the tree node its port received in PortCreated.
                Dim pnode As TreeNode = DirectCast(e.PORT.Node, TreeNode)
                pnode.Nodes.Add(snode)

                ' Sensor child nodes are built only when the sensors parameter holds a non-empty
                ' string array; otherwise the device gets parameter nodes directly.
                If e.Device.DeviceSensorsIsNotNothing AndAlso e.Device.DeviceSensors.ParamValueIsNotNull AndAlso e.Device.DeviceSensors.ParamValueIsStringArray AndAlso e.Device.DeviceSensors.ParamValueToStringArray.Length > 0 Then

                    Dim sensorn As Integer = 1
                    For Each strSensor As String In e.Device.DeviceSensors.ParamValueToStringArray
                        Dim snodeTemplateType As Type = e.Device.TreeNodeTemplate.[GetType]()
                        ' Sensor nodes use the two-argument template constructor (device, sensor
                        ' number).
                        Dim ssnode As DiscoverTreeNode = DirectCast(Activator.CreateInstance(snodeTemplateType, e.Device, sensorn), DiscoverTreeNode)
                        ssnode.Text = strSensor
                        ssnode.ForeColor = Color.Black
                        snode.Nodes.Add(ssnode)
                        AddMeasureParamNodes(ssnode, e, sensorn)
                        sensorn = sensorn + 1
                    Next
                End If
                AddMeasureParamNodes(snode, e, 0)
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                ' Expands only while discovery is still running, so a device added after discovery
                ' leaves the user's expand state alone. Unlike the check at the top, DeviceManager
                ' is used here without a Nothing test.
                If Me.DeviceManager.DiscoverAsyncProgress.Running Then
                    Me.ExpandAll()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds one node per parameter that is supported, measurable and mask-enabled. Sensornumber is
    ''' written on every parameter in the list, shown or not. For a device with sensors the last
    ''' call uses 0, so every parameter ends with Sensornumber 0. Each parameter's Node ends
    ''' pointing at the node made in the last call, which is the device-level node.
    ''' </summary>
    Private Sub AddMeasureParamNodes(ByVal node As TreeNode, ByVal e As DiscoverDeviceEventArgs, ByVal nSensor As Integer)
        For Each paramN As IPARAM In e.Device.ParamList
            paramN.Sensornumber = nSensor
            If paramN.ParamSupported AndAlso paramN.ParamValueIsMeasurable AndAlso paramN.ParamMaskEnabled Then
                'we need a special node for params controls 
                Dim pnodeTemplateType As Type = paramN.Device.TreeNodeTemplate.[GetType]()
                Dim paramnode As DiscoverTreeNode = DirectCast(Activator.CreateInstance(pnodeTemplateType, paramN, nSensor), DiscoverTreeNode)
                paramnode.Text = paramN.ParamText
                paramnode.ForeColor = Color.Blue
                ' Unchecked parameter nodes are blue on the default background; AfterCheck swaps
                ' to white on blue when checked and back when unchecked.
                paramnode.Checked = False
                paramnode.Tag = paramN
                paramN.Node = paramnode
                node.Nodes.Add(paramnode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A port with child nodes turns green and one without turns black, and the text is reset to
    ''' drop the progress suffix. On failure the port turns red, keeps its last progress text and
    ''' gets a red child node holding the exception text.
    ''' </summary>
    Private Sub handle__discover_PortCompleted(ByVal e As DiscoverPortCompletedEventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover_PortCompleted), e)
        Else
            Try
                Dim pnode As TreeNode = DirectCast(e.Port.Node, TreeNode)
                If e.Exception Is Nothing Then
                    If pnode.Nodes.Count > 0 Then
                        pnode.ForeColor = System.Drawing.Color.Green
                    Else
                        pnode.ForeColor = System.Drawing.Color.Black
                    End If
                    pnode.Text = e.Port.DisplayText
                Else
                    Dim exceptionnode As New TreeNode()
                    exceptionnode.ForeColor = System.Drawing.Color.Red
                    exceptionnode.Text = e.Exception.ToString()

                    pnode.ForeColor = System.Drawing.Color.Red
                    pnode.Nodes.Add(exceptionnode)
                End If
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                Me.ExpandAll()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The Try block is empty, so the only effect is setState in Finally. Once discovery no longer
    ''' reports Running, that call restores checkboxes and the context menu.
    ''' </summary>
    Private Sub handle__discover_Completed(ByVal e As System.EventArgs)
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            Me.DeviceManager.InvokableForm.Invoke(New System.Threading.WaitCallback(AddressOf handle__discover_Completed), e)
        Else
            Try
            Catch ex As Exception
                SdkLogger.LogError(ex)
            Finally
                Me.setState()
            End Try
        End If

    End Sub
    Friend Sub setState()
        If Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.InvokableForm IsNot Nothing AndAlso Me.DeviceManager.InvokableForm.InvokeRequired Then
            ' A ThreadStart cast is used because setState takes no arguments.
            Me.DeviceManager.InvokableForm.Invoke(DirectCast(AddressOf setState, System.Threading.ThreadStart))
        Else
            ' The negative padding draws the error icon inside the control's bounds.
            ErrorProvider1.SetIconPadding(Me, -20)

            ' The error icon appears only when DeviceManager or its DiscoverAsyncProgress is
            ' missing; in those cases the rest of the state is left unchanged.
            If Me.DeviceManager Is Nothing Then
                ErrorProvider1.SetError(Me, "<DeviceManager=null>")
            ElseIf Me.DeviceManager.DiscoverAsyncProgress Is Nothing Then
                ErrorProvider1.SetError(Me, "<DeviceManager.DiscoverAsyncProgress=null>")
            Else
                Try
                    ' Any exception from clearing the error provider is ignored so the state
                    ' update below still runs.
                    ErrorProvider1.Clear()
                Catch ex As Exception

                End Try
                Try

                    ' Checkboxes and the context menu are available only while discovery is not
                    ' running. The menu follows the checkbox setting.
                    Me.CheckBoxes = Not Me.DeviceManager.DiscoverAsyncProgress.Running
                    If Me.ContextMenuStrip IsNot Nothing Then
                        Me.ContextMenuStrip.Enabled = Me.CheckBoxes
                    End If
                    ' The tree is disabled while the selected parameter panel reports LoadRunning,
                    ' and enabled when no panel is selected.
                    If Me._selectedParamPanel Is Nothing Then
                        Me.Enabled = True
                    Else
                        Me.Enabled = Not Me._selectedParamPanel.LoadRunning
                    End If
                Catch ex As Exception
                    SdkLogger.LogError(ex)
                End Try


            End If
        End If
    End Sub
#End Region
#End Region

#Region "Device Manager"
    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property DeviceManager() As INTERFACEs.IDeviceManager
        Get
            Return Me._deviceManager
        End Get
        Set(ByVal value As INTERFACEs.IDeviceManager)
            ' Assigning the same reference again is ignored, which avoids rebinding the event
            ' sources and calling setState again.
            If Me._deviceManager Is value Then Exit Property
            Me._deviceManager = value
            ' Assigning the WithEvents fields attaches or detaches the Handles methods for
            ' discovery and measurement. Setting Nothing unhooks both.
            If Me.DeviceManager Is Nothing Then
                Me._discoverAsyncProgress = Nothing
                Me._measurement = Nothing
            Else
                Me._discoverAsyncProgress = Me.DeviceManager.DiscoverAsyncProgress
                Me._measurement = Me.DeviceManager.Measurement
            End If
            Me.setState()
        End Set
    End Property
#End Region

#Region "Helper"
    Private Sub DiscoverTreeView_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeCheck
        ' Checking or unchecking any node is cancelled while a measurement runs. This requires
        ' DeviceManager and its Measurement to be non-null.
        If Me.DeviceManager.Measurement.MeasuringRunning Then
            MsgBox("Stop Measuring and repeat later again", MsgBoxStyle.Exclamation)
            e.Cancel = True
        Else

        End If
    End Sub

    Private Sub DiscoverTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles Me.NodeMouseClick
    End Sub

    Private Sub DiscoverTreeView_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles Me.NodeMouseDoubleClick

    End Sub

    ''' <summary>
    ''' Only parameter nodes take part. A parameter whose parent is tagged with an IDevice is
    ''' device-level, sensor 0. Otherwise the parent is taken as a sensor node with number Index +
    ''' 1, for example second child of the device, Index 1, sensor 2. This matches the order in
    ''' which sensor nodes are added first.
    ''' </summary>
    Private Sub DiscoverTreeView_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles Me.AfterCheck

        If TypeOf (e.Node.Tag) Is IPARAM Then
            Dim sensorn As Integer
            If TypeOf (e.Node.Parent.Tag) Is IDevice Then
                sensorn = 0
            Else
                sensorn = e.Node.Parent.Index + 1
            End If

            If e.Node.Checked Then
                e.Node.BackColor = System.Drawing.Color.Blue
                e.Node.ForeColor = System.Drawing.Color.White
                ' A new ParamSelect is built for each lookup, so Contains prevents duplicates and
                ' Remove works only as far as ParamSelect equality matches equal sensor/parameter
                ' pairs.
                If Not Me.DeviceManager.SelectedParams.Contains(New ParamSelect(sensorn, DirectCast(e.Node.Tag, IPARAM))) Then Me.DeviceManager.SelectedParams.Add(New ParamSelect(sensorn, DirectCast(e.Node.Tag, IPARAM)))
            Else
                e.Node.BackColor = System.Drawing.Color.White
                e.Node.ForeColor = System.Drawing.Color.Blue
                Me.DeviceManager.SelectedParams.Remove(New ParamSelect(sensorn, DirectCast(e.Node.Tag, IPARAM)))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Starting or stopping a measurement recomputes the tree's state through setState.
    ''' </summary>
    Private Sub _measurement_MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStarted
        Me.setState()
    End Sub

    Private Sub _measurement_MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _measurement.MeasurementStopped
        Me.setState()
    End Sub
#End Region

#Region "ParamPanel"
    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _LoadParameterRequired(ByVal sender As Object, ByVal e As LoadParameterRequiredEventArgs)

    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Public Event _DeviceDeselected(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "Workingset"
    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DiscoverTreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AfterSelect
        ' Every selection change, by mouse or code, reloads the parameter panel selection.
        Me.loadParamList()
    End Sub


    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _selectedParamPanel_LoadParametersBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles _selectedParamPanel.LoadParametersBegin
        ' Loading start and end recompute Enabled, so the tree is locked only while the panel
        ' loads.
        Me.setState()
    End Sub

    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _selectedParamPanel_LoadParametersCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _selectedParamPanel.LoadParametersCompleted
        Me.setState()
    End Sub

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WithEvents _selectedParamPanel As IParamPanel

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WithEvents _selectedDevice As IDevice
    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WithEvents _selectedParam As IPARAM
    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WithEvents _selectedPort As IPORT

    ''' <summary>
    '''
    ''' </summary>
    ''' <remarks></remarks>
    Public _selectedSensornumber As Integer

    Private Sub loadParamList()

        ' No selection is processed during discovery. The user is warned unless cancellation is
        ' already pending, in which case the call returns silently.
        If _discoverAsyncProgress.Running Then
            If _discoverAsyncProgress.CancellationPending Then
                Exit Sub
            Else
                MsgBox("Discover still running", MsgBoxStyle.Exclamation)
            End If
        Else

            ' -1 remains only when nothing usable is selected, and then no event arguments are
            ' built.
            Dim sensorn As Integer = -1
            Dim selectedPort As IPORT = Nothing
            Dim selectedDevice As IDevice = Nothing
            Dim selectedParam As IPARAM = Nothing
            If Not TypeOf SelectedNode Is DiscoverTreeNode Then
                'do nothing
            Else
                Dim dsnode As DiscoverTreeNode = DirectCast(Me.SelectedNode, DiscoverTreeNode)

                ' A port selection always uses sensor 0; device and parameter nodes supply their
                ' own sensor number.
                If dsnode.IsPort Then
                    selectedPort = dsnode.Port
                    sensorn = 0
                ElseIf dsnode.IsDevice Then
                    selectedDevice = (dsnode.Device)
                    sensorn = dsnode.SelectedSensornumber
                ElseIf dsnode.IsParam Then
                    selectedParam = dsnode.Param
                    sensorn = dsnode.SelectedSensornumber
                Else
                    ' A plain node under a device node is treated as a sensor node. "+ +1" is a
                    ' unary plus, so the number is Index + 1: the third child, Index 2, gives
                    ' sensor 3.
                    If Me.SelectedNode.Parent IsNot Nothing AndAlso TypeOf Me.SelectedNode.Parent.Tag Is IDevice Then
                        selectedDevice = DirectCast(Me.SelectedNode.Parent.Tag, IDevice)
                        sensorn = Me.SelectedNode.Index + +1
                    End If
                End If
            End If

            Dim nargs As LoadParameterRequiredEventArgs = Nothing

            ' If several fields are set, device wins over parameter and parameter over port.
            If selectedDevice IsNot Nothing Then
                nargs = New LoadParameterRequiredEventArgs(selectedDevice, sensorn)
            ElseIf selectedParam IsNot Nothing Then
                nargs = New LoadParameterRequiredEventArgs(selectedParam, sensorn)
            ElseIf selectedPort IsNot Nothing Then
                nargs = New LoadParameterRequiredEventArgs(selectedPort)
            End If

            If nargs Is Nothing Then
                RaiseEvent _DeviceDeselected(Me, System.EventArgs.Empty)
            Else
                ' The selection properties reflect the event arguments' values rather than the
                ' local variables. Assigning _selectedParamPanel also moves the
                ' LoadParametersBegin/Completed handlers to the new panel.
                Me._selectedPort = nargs.SelectedPort
                Me._selectedDevice = nargs.SelectedDevice
                Me._selectedParam = nargs.SelectedParam
                Me._selectedSensornumber = nargs.SelectedSensornumber
                Me._selectedParamPanel = nargs.SelectedParamPanel
                ' When the arguments supply no panel, listeners get _DeviceDeselected even though
                ' the selection fields were just updated.
                If nargs.SelectedParamPanel Is Nothing Then
                    RaiseEvent _DeviceDeselected(Me, System.EventArgs.Empty)
                Else
                    RaiseEvent _LoadParameterRequired(Me, nargs)
                End If

            End If
        End If
    End Sub

#End Region

#Region "IAdaptableControl"

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedDevice() As IDevice
        Get
            ' Holds the device chosen by the last loadParamList call that built event arguments.
            Return Me._selectedDevice
        End Get
    End Property

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedParam() As IPARAM
        Get
            ' Holds the parameter from the last loadParamList call that built event arguments.
            Return Me._selectedParam
        End Get
    End Property

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedSensornumber() As Integer
        Get
            ' 0 for ports and device-level items, 1 or more for sensors, as set by the last
            ' loadParamList call that built event arguments.
            Return Me._selectedSensornumber
        End Get
    End Property

    ''' <summary>
    '''
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedPort() As IPORT
        Get
            ' Holds the port chosen by the last loadParamList call that built event arguments.
            Return Me._selectedPort
        End Get
    End Property

#End Region

#Region "IControl2"
    ''' <summary>
    ''' Returns the tree itself so callers can treat it as a plain Control.
    ''' </summary>
    Public ReadOnly Property ToControl() As System.Windows.Forms.Control

        Get
            Return Me
        End Get
    End Property
#End Region
#End Region

End Class
End Namespace
