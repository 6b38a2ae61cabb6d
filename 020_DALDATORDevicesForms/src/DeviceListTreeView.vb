' Shows ports, devices, sensors and their parameters as a WinForms tree, kept in step with a
' DeviceListPresentation that decides which nodes exist. The presentation asks for nodes through
' Required_* events, and the handlers here build TreeNodeEx objects and hand them back through
' presentation fields such as _newnode and _canaddparameter. Every node shares the tree's
' SelectedNodeCollection. A checked parameter node's position in that list gives its display
' number, its colour and the number written back to its parameter header. Checkbox changes spread
' down to children and up to parents under reentry guards. Node text, colour, image and tooltip
' are rebuilt in UpdateNodePresentation only when a node is flagged dirty.
Imports [Interface] = DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms
''' <summary>
'''Dieses UserControl stellt den angeschlossenen Geräte-Bus-Verkehr als Treeview dar
''' </summary>
''' <remarks></remarks>
<DefaultEvent("SelectedElementChanged"), System.Drawing.ToolboxBitmap(GetType(Windows.Forms.TreeView)), DebuggerDisplay("{ToString}")>
Partial Public Class DeviceListTreeView
    Inherits Windows.Forms.TreeView
    Implements DeviceListPresentation.ITreeView, Interfaces.IDeviceDesignModeProperty, Interfaces.IDevicePresentationTool, Interfaces.IDevicePresentationToolSettings(Of Settings.DeviceListSettings)

    ''' <summary>
    ''' Set only at the end of the constructor. While it is False, a setting change still reapplies
    ''' CheckBoxes and tooltips but skips UpatePresentationFromMenuItem, so settings events raised
    ''' while the presentation is being built do not start menu-driven updates.
    ''' </summary>
    Private _ctr As Boolean

    ''' <summary>
    '''Liste aller "ausgewählten Parameter" (aktivierte Parameter Kotrollkästchen)
    ''' </summary>
    ''' <remarks></remarks>
    Private _selectednodes As New SelectedNodeCollection

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim treeNode As System.Windows.Forms.TreeNode = Me.GetNodeAt(e.X, e.Y)
        Me.SelectedNode = treeNode
    End Sub

    ''' <summary>
    ''' Wenn der MouseButton left pressed wird und bewegt wird, dann DragnDrop auslösen
    '''  -> z.B. Device= Geräteknoten --> kann in PresentatoinListBox gedrag(dropped) werden
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Left-button movement drags whatever the selected node stands for, always as a copy. With
        ' no selection, the presented collection's measurable parameters are offered. A parameter
        ' node offers its header, and a device or sensor node offers its measurable parameters. A
        ' node offers nothing while its source object is not connected. DoDragDrop returns only
        ' when the drag ends, so a held button starts no second drag meanwhile.
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            Dim drag As Boolean = False
            If SelectedElement Is Nothing Then
                If Presentation.PresentedDeviceCollection IsNot Nothing Then
                    drag = True
                    Me.DoDragDrop(Presentation.PresentedDeviceCollection.MeasurableParameters, DragDropEffects.Copy)
                End If
            ElseIf SelectedElement.IsParameterNode Then
                If SelectedElement.SourceObject.IsConnected Then
                    drag = True
                    Me.DoDragDrop(SelectedElement.ParameterHeader, DragDropEffects.Copy)
                End If
            ElseIf SelectedElement.IsDeviceNode OrElse SelectedElement.IsSensorNode Then
                If SelectedElement.SourceObject.IsConnected Then
                    drag = True
                    Me.DoDragDrop(SelectedElement.SourceObject.MeasurableParameters, DragDropEffects.Copy)
                End If
            ElseIf SelectedElement.IsPortNode Then
                If SelectedElement.SourceObject Is Nothing OrElse SelectedElement.SourceObject.DeviceCollection Is Nothing OrElse Not SelectedElement.SourceObject.DeviceCollection.AnyConnected Then
                    'nothing
                Else
                    drag = True
                    Me.DoDragDrop(SelectedElement.SourceObject.DeviceCollection.MeasurableParameters, DragDropEffects.Copy)
                End If
            End If
            ' When nothing qualified, the integer 0 is dragged instead. Me_DragEnter refuses it
            ' because it is neither ParameterData nor an array of it.
            If drag = False Then
                'kein gültige Element vorhanden ist --> do nothing ?
                Me.DoDragDrop(0, DragDropEffects.Copy) 'nur Copy erlauben
            End If
        End If
    End Sub

    Private Sub Me_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only a single ParameterData or a ParameterData array is accepted, and only as a copy.
        ' Any other payload, including the 0 from Me_MouseMove, gets the no-drop effect.
        If e.Data.GetDataPresent(GetType(ParameterData)) OrElse _
            e.Data.GetDataPresent(GetType(ParameterData())) Then 'array
            e.Effect = DragDropEffects.Copy 'nur Copy erlauben
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    Public Sub New()
        ' Starts with nothing presented.
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' The tree presents py (Nothing: nothing yet) with the settings of CreateSettings; a change of
    ''' the selected node goes to the presentation. The menu-driven updates run from here on.
    ''' </summary>
    Public Sub New(py As Py)
        MyBase.New()
        ' The nodes add their images to this list, one per image key (TreeNodeEx.UpdateImageKey).
        ImageList = New ImageList()
        ' CreateSettings is Overridable, so a subclass's settings are already in place while the
        ' presentation is built. The Presentation setter also raises PresentationChanged here.
        Presentation = New DeviceListPresentation(Me, py, CreateSettings())
        ' Selection changes go straight to the presentation. Dispose unhooks this handler again.
        AddHandler Me.AfterSelect, AddressOf _presentation._parent_SelectedItemChanged
        ' Copies CheckBoxes and ShowNodeToolTips from the settings just created before any node
        ' exists.
        UpdateMySettings()
        ' Only from this point on do ToolSettingChanged events run the menu-driven presentation
        ' update.
        _ctr = True
    End Sub

#Region "DevicePresentation"

    ''' <summary>
    ''' Subclasses override this to present with other settings. The base returns DeviceListSettings
    ''' with the ShowAllSupportedParameters option.
    ''' </summary>
    Protected Overridable Function CreateSettings() As Settings.DeviceListSettings
        'die properties werden so gesetzt wie Presentation _parent-childs gesehen werden
        Return New Settings.DeviceListSettings(False, False, True, True, DeviceListShowOption.ShowAllSupportedParameters)
    End Function

    ''' <summary>
    ''' Runs on each single setting change. The tree's checkbox and tooltip modes are reapplied
    ''' first, so the menu-driven update that follows runs against the tree in its new mode. A
    ''' second handler on the same event, _presentation_ToolSettingChanged, forwards the change to
    ''' PresentationSettingChanged subscribers.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged_2(ByVal sender As Object, ByVal e As DALDATOR.Devices.Forms.Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        Me.UpdateMySettings()
        If _ctr Then 'verhindern dass bei _ctr=false keine update-functions ausgeführt werden.
            _presentation.UpatePresentationFromMenuItem(e)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the whole settings object is replaced, and only reapplies the tree's own flags.
    ''' </summary>
    Private Sub _presentation_ToolSettingsChanged(ByVal sender As Object, ByVal e As DevicePresentation.ToolSettingsChangedEventArgs) Handles _presentation.ToolSettingsChanged
        Me.UpdateMySettings()
    End Sub

    ''' <summary>
    ''' Does nothing while Settings is Nothing, which is the case without a presentation or when its
    ''' ToolSettings is not DeviceListSettings.
    ''' </summary>
    Friend Sub UpdateMySettings()
        If Me.Settings IsNot Nothing Then
            Me.CheckBoxes = Me.Settings.CheckBoxes
            Me.ShowNodeToolTips = Me.Settings.ShowNodeToolTips
        End If
    End Sub

    ''' <summary>
    ''' The AfterSelect link is removed on both the disposing and the finalizing path. A combo box
    ''' is held by its node and is only in Controls while shown, so the combo boxes are disposed by
    ''' walking every level of the node tree.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If _presentation IsNot Nothing Then
            RemoveHandler Me.AfterSelect, AddressOf _presentation._parent_SelectedItemChanged
        End If
        If disposing Then
            Me.DisposeComboBoxes(MyBase.Nodes)
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Depth-first over all levels. Plain TreeNodes are skipped, but their children are still
    ''' visited.
    ''' </summary>
    Private Sub DisposeComboBoxes(ByVal treenodes As System.Windows.Forms.TreeNodeCollection)
        For Each tn As TreeNode In treenodes
            If TypeOf tn Is TreeNodeEx AndAlso CType(tn, TreeNodeEx).m_ComboBox IsNot Nothing Then
                CType(tn, TreeNodeEx).m_ComboBox.Dispose()
            End If
            Me.DisposeComboBoxes(tn.Nodes)
        Next
    End Sub

    ''' <summary>
    ''' The presentation raises Required_* events and then reads the answer from its own fields.
    ''' Each node handler stores the new node in _newnode. Port nodes are named from the device's
    ''' PortName setting. Every node receives the same _selectednodes list as the tree.
    ''' </summary>
    Private Sub _presentation_Required_NewPortNodeRequired(ByVal e As SourceObjectEventArgs) Handles _presentation.Required_NewPortNodeRequired
        _presentation._newnode = Me.CreateTreeNodeEx(Me._selectednodes, e.SourceObject.ToDevice.Settings.PortName)
    End Sub

    ''' <summary>
    ''' Empty hook that subclasses can override.
    ''' </summary>
    Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
    End Sub

    ''' <summary>
    ''' Device nodes are built from the source object itself, through the overridable
    ''' CreateTreeNodeEx.
    ''' </summary>
    Protected Overridable Sub _presentation_Required_NewDeviceNodeRequired(ByVal e As SourceObjectEventArgs) Handles _presentation.Required_NewDeviceNodeRequired
        _presentation._newnode = Me.CreateTreeNodeEx(Me._selectednodes, e.SourceObject)
    End Sub

    ''' <summary>
    ''' Sensor nodes use the same overload as device nodes. IsSensorNode and IsDeviceNode later tell
    ''' them apart by the object's runtime type.
    ''' </summary>
    Protected Overridable Sub _presentation_Required_NewSensorNodeRequired(ByVal e As SourceObjectEventArgs) Handles _presentation.Required_NewSensorNodeRequired
        _presentation._newnode = Me.CreateTreeNodeEx(Me._selectednodes, e.SourceObject)
    End Sub
    Protected Overridable Sub _presentation_Required_NewParameterNodeRequired(ByVal pahd As ParameterHeader) Handles _presentation.Required_NewParameterNodeRequired
        ' Parameter nodes also get the presentation's current tool settings. These decide in
        ' TreeNodeEx.ctrpahd whether the node reads its value.
        _presentation._newnode = Me.CreateTreeNodeEx(Me._selectednodes, pahd, Me.Presentation.ToolSettings)
    End Sub

    Protected Overridable Sub _presentation_Required_CanAddParameter(ByVal pahd As ParameterHeader) Handles _presentation.Required_CanAddParameter
        ' The answer is written into the presentation's _canaddparameter field. Overriding this
        ' lets a subclass accept other parameters.
        _presentation._canaddparameter = pahd.Measurable 'nur measurableparameters können added. / andere nodes werden über setwumber geupdated und dann als nodes entfernt (nachträglich)
    End Sub

    Protected Overridable Sub _presentation_Required_ExpandAll(ByVal e As System.EventArgs) Handles _presentation.Required_ExpandAll
        Me.ExpandAll()
    End Sub

    ''' <summary>
    ''' Answers 1 through the ByRef argument. A subclass can override this to give a different
    ''' direction.
    ''' </summary>
    Protected Overridable Sub _presentation_Required_SupportedParameterScanningDirection(ByRef direction As Integer) Handles _presentation.Required_SupportedParameterScanningDirection
        direction = 1
    End Sub

    ''' <summary>
    ''' Answers True through the ByRef argument. A subclass can override this to answer otherwise.
    ''' </summary>
    Protected Overridable Sub _presentation_Required_AddOrInsert(ByRef badd As Boolean) Handles _presentation.Required_AddOrInsert
        badd = True
    End Sub

    ''' <summary>
    ''' Scrolls the new node into view, then pushes its checked state down to its children and
    ''' recomputes its ancestors. This keeps a node that was checked from a stored selection number
    ''' consistent with its surroundings.
    ''' </summary>
    Private Sub _presentation_Required_FocusLastAddedNode(ByVal nodex As DeviceListPresentation.ITreeNodeEx) Handles _presentation.Required_FocusLastAddedNode
        CType(nodex, TreeNode).EnsureVisible()
        Me.UpdateCheckState(nodex)
    End Sub

    Protected Overridable ReadOnly Property ToControl() As Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Shadows the typed collection so that ITreeView sees the same root collection typed as
    ''' Object.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property Nodes() As Object Implements DeviceListPresentation.ITreeView.Nodes
        Get
            Return MyBase.Nodes
        End Get
    End Property

    ''' <summary>
    ''' Nothing when no node is selected or the selected node is not a TreeNodeEx.
    ''' </summary>
    Public Overridable ReadOnly Property SelectedSourceObject() As Py Implements DeviceListPresentation.ITreeView.SelectedSourceObject
        Get
            If TypeOf Me.SelectedNode Is TreeNodeEx Then
                Return CType(Me.SelectedNode, TreeNodeEx).SourceObject
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only a parameter node yields a name, its header's ShortName. Every other selection gives
    ''' Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property SelectedParameter() As String Implements DeviceListPresentation.ITreeView.SelectedParameter
        Get
            If TypeOf Me.SelectedNode Is TreeNodeEx AndAlso CType(Me.SelectedNode, TreeNodeEx).IsParameterNode Then
                Return CType(Me.SelectedNode, TreeNodeEx).ParameterHeader.ShortName
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub CollapseAll() Implements DeviceListPresentation.ITreeView.CollapseAll
        MyBase.CollapseAll()
    End Sub

    Public Sub ExpandAll() Implements DeviceListPresentation.ITreeView.ExpandAll
        MyBase.ExpandAll()
    End Sub

    ''' <summary>
    ''' If called off the UI thread, it re-invokes itself through the parent's Invoke. Without a
    ''' parent the call does nothing at all. Each assignment in SetCheckState can raise AfterCheck
    ''' and so reach OnAfterCheck.
    ''' </summary>
    Public Sub UncheckAll() Implements DeviceListPresentation.ITreeView.UncheckAll
        If Me.Parent IsNot Nothing Then
            If Me.Parent.InvokeRequired Then
                Me.Parent.Invoke(New System.Threading.ThreadStart(AddressOf Me.UncheckAll))
            Else
                Me.SetCheckState(MyBase.Nodes, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same thread handling and parent requirement as UncheckAll, but it sets every node to
    ''' checked.
    ''' </summary>
    Public Sub CheckAll() Implements DeviceListPresentation.ITreeView.CheckAll
        If Me.Parent IsNot Nothing Then
            If Me.Parent.InvokeRequired Then
                Me.Parent.Invoke(New System.Threading.ThreadStart(AddressOf Me.CheckAll))
            Else
                Me.SetCheckState(MyBase.Nodes, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets each node and then recurses into its children, so every level receives the same value.
    ''' </summary>
    Friend Sub SetCheckState(ByVal treenodes As Windows.Forms.TreeNodeCollection, ByVal checkedvalue As Boolean)
        For Each tn As TreeNode In treenodes
            tn.Checked = checkedvalue
            Me.SetCheckState(tn.Nodes, checkedvalue)
        Next
    End Sub

    ''' <summary>
    ''' Starts from the root collection with e False. An empty tree therefore reports False.
    ''' </summary>
    Public ReadOnly Property ExpandAllRequired() As Boolean Implements DeviceListPresentation.ITreeView.ExpandAllRequired
        Get
            Dim e As Boolean
            Me.ExpandAllRequired2(Me.Nodes, e)
            Return e
        End Get
    End Property

    ''' <summary>
    ''' Depth-first search that stops at the first node that has children and is collapsed. required
    ''' is overwritten at every visited node, so it comes back True only when the walk stopped
    ''' early. After a full walk it is False.
    ''' </summary>
    Friend Sub ExpandAllRequired2(ByVal treenodes As System.Windows.Forms.TreeNodeCollection, ByRef required As Boolean)
        For Each tn As TreeNode In treenodes
            required = tn.Nodes.Count > 0 AndAlso Not tn.IsExpanded
            If required Then
                Return
            End If
            Me.ExpandAllRequired2(tn.Nodes, required)
            If required Then
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same walk as ExpandAllRequired, looking for an unchecked node that has children. Unchecked
    ''' leaves never make it True: a checked root with one unchecked leaf gives False.
    ''' </summary>
    Public ReadOnly Property CheckAllRequired() As Boolean Implements DeviceListPresentation.ITreeView.CheckAllRequired
        Get
            Dim e As Boolean
            Me.CheckAllRequired2(Me.Nodes, e)
            Return e
        End Get
    End Property

    Friend Sub CheckAllRequired2(ByVal treenodes As System.Windows.Forms.TreeNodeCollection, ByRef required As Boolean)
        For Each tn As TreeNode In treenodes
            required = tn.Nodes.Count > 0 AndAlso Not tn.Checked
            If required Then
                Return
            End If
            Me.CheckAllRequired2(tn.Nodes, required)
            If required Then
                Return
            End If
        Next
    End Sub

    Public ReadOnly Property ExpandAllSupported() As Boolean Implements DeviceListPresentation.ITreeView.ExpandAllSupported
        Get
            Return MyBase.Nodes.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Needs checkbox mode as well as at least one root node. ExpandAllSupported needs only the
    ''' root node.
    ''' </summary>
    Public ReadOnly Property CheckAllSupported() As Boolean Implements DeviceListPresentation.ITreeView.CheckAllSupported
        Get
            Return Me.CheckBoxes AndAlso MyBase.Nodes.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The tree passes this list into every node it creates. Replacing it here affects only nodes
    ''' created afterwards, because existing nodes keep the reference they were given.
    ''' </summary>
    Protected Overridable Property SelectedElements() As SelectedNodeCollection
        Get
            Return _selectednodes
        End Get
        Set(ByVal value As SelectedNodeCollection)
            If _selectednodes IsNot value Then
                _selectednodes = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter casts the selected node to the interface. Nothing stays Nothing, but a TreeNode
    ''' that does not implement IDeviceListToolElement throws InvalidCastException.
    ''' </summary>
    Public Overridable Property SelectedElement() As IDeviceListToolElement
        Get
            Return CType(Me.SelectedNode, IDeviceListToolElement)
        End Get
        Set(ByVal value As IDeviceListToolElement)
            Me.SelectedNode = CType(value, Windows.Forms.TreeNode)
        End Set
    End Property

    ''' <summary>
    ''' Setting the selection here also recolours every node. The selection highlight lives in the
    ''' node colours.
    ''' </summary>
    Friend Property SelectedElementEx() As DeviceListPresentation.ITreeNodeEx Implements DeviceListPresentation.ITreeView.SelectedElementEx
        Get
            Return CType(Me.SelectedNode, DeviceListPresentation.ITreeNodeEx)
        End Get
        Set(ByVal value As DeviceListPresentation.ITreeNodeEx)
            Me.SelectedNode = CType(value, Windows.Forms.TreeNode)
            Me.UpdateNodeForeAndbackColor(Me.Nodes)
        End Set
    End Property

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
    End Sub

    ''' <summary>
    ''' Selection changes are refused while the presentation loads from a file. AfterSelect
    ''' therefore does not fire and the presentation's selection handler is not reached during
    ''' loading.
    ''' </summary>
    Protected Overrides Sub OnBeforeSelect(ByVal e As Windows.Forms.TreeViewCancelEventArgs)
        If Presentation.LoadFromFileRunning Then
            e.Cancel = True
        Else
            MyBase.OnBeforeSelect(e)
        End If
    End Sub

    ''' <summary>
    ''' Selectiertes Element (DeviceList_Treenode) in Treeview hat sich geändert
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event SelectedElementChanged(ByVal sender As Object, ByVal e As SelectedElementChangedEventArgs)

    ''' <summary>
    ''' The base call raises AfterSelect, which the presentation handles first. Subscribers of
    ''' SelectedElementChanged are notified next, and all nodes are recoloured last, after both have
    ''' seen the new selection.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        RaiseEvent SelectedElementChanged(Me, New SelectedElementChangedEventArgs(CType(e.Node, IDeviceListToolElement)))
        UpdateNodeForeAndbackColor(Me.Nodes)
    End Sub

    ''' <summary>
    ''' Overridable. Recurses into every level, skipping the colour update for plain TreeNodes but
    ''' still visiting their children.
    ''' </summary>
    Protected Overridable Sub UpdateNodeForeAndbackColor(ByVal treenodes As System.Windows.Forms.TreeNodeCollection)
        For Each tn As TreeNode In treenodes
            If TypeOf tn Is TreeNodeEx Then
                CType(tn, TreeNodeEx).UpdateColor()
            End If
            UpdateNodeForeAndbackColor(tn.Nodes) 'auch auf alle subnode ausweiten
        Next
    End Sub

    ''' <summary>
    ''' Set while UpdateCheckState runs. Checking children and parents raises further AfterCheck
    ''' events, and without this guard each would start a new propagation.
    ''' </summary>
    Private _busy_updatecheckstate As Boolean
    ''' <summary>
    ''' Set while OnAfterCheck handles a check change. TreeNodeEx.UpdateSelectedNumber reads it so
    ''' that it does not force a node back to checked in the middle of that change.
    ''' </summary>
    Friend _busy_onaftercheck As Boolean

    ''' <summary>
    ''' Sets every descendant to the same value, depth first. Each child must be a TreeNodeEx, or
    ''' the loop conversion throws.
    ''' </summary>
    Friend Sub CheckChilds(ByVal node As TreeNodeEx, ByVal value As Boolean) 'updates all child nodes
        If node.Nodes Is Nothing Then Return

        For Each tn As TreeNodeEx In node.Nodes
            tn.Checked = value
            CheckChilds(tn, value)
        Next
    End Sub

    ''' <summary>
    ''' Recomputes each ancestor from its children up to the root: a parent ends checked only when
    ''' every child is checked. pass1 keeps the first child's state as "True" or "False" and becomes
    ''' "False" at the first mismatch. Children True, True give "True", so the parent is checked.
    ''' True, False, True give "False" from the second child on, so the parent is unchecked. All
    ''' siblings must be TreeNodeEx.
    ''' </summary>
    Friend Sub UpdateParentCheckState(ByVal node As TreeNode)
        If node Is Nothing OrElse node.Parent Is Nothing OrElse node.Parent.Nodes Is Nothing OrElse node.Parent.Nodes.Count = 0 Then Return

        Dim pass1 As String = ""
        For Each tn As TreeNodeEx In node.Parent.Nodes

            If pass1 = "" Then
                pass1 = tn.Checked
            Else
                If CBool(pass1) <> tn.Checked Then
                    Dim res As Boolean = False
                    pass1 = res.ToString 'not same value -> force false
                End If
            End If

        Next

        'update parentnode checkstate  ( "true"/"false"/unknown)
        If Not Boolean.TryParse(pass1, node.Parent.Checked) Then
            ' TryParse writes its result into Parent.Checked through VB's copy-back of the
            ' property argument. If parsing fails, the parent is set to unchecked here.
            node.Parent.Checked = False
        End If

        'loop until root
        If node.Parent IsNot Nothing Then
            ' Repeats one level up. The early guard ends the climb at a root node, which has no
            ' Parent.
            UpdateParentCheckState(node.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without checkboxes, for Nothing, or while a propagation is already running.
    ''' Order: descendants take the node's state, then ancestors are recomputed, then the
    ''' presentation is asked to update node texts.
    ''' </summary>
    Friend Sub UpdateCheckState(ByVal node As TreeNodeEx)
        If Not Me.CheckBoxes Then Return
        If node Is Nothing Then Return
        If _busy_updatecheckstate Then Return

        _busy_updatecheckstate = True
        CheckChilds(node, node.Checked) 'update all childnodes
        UpdateParentCheckState(node) 'update all parentnodes
        Me._presentation.UpdateNodesText(True)
        _busy_updatecheckstate = False
    End Sub

    ''' <summary>
    ''' Without checkboxes, or while another check change is being handled, the method returns
    ''' before the base call, so AfterCheck subscribers are not notified of those changes. The
    ''' Finally resets the flag, so an exception does not leave later check events ignored.
    ''' </summary>
    Protected Overrides Sub OnAfterCheck(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If Not Me.CheckBoxes Then Return
        If _busy_onaftercheck Then Return

        MyBase.OnAfterCheck(e)
        Try
            _busy_onaftercheck = True

            Me.UpdateCheckState(e.Node)

        Finally
            _busy_onaftercheck = False
        End Try
    End Sub

    ''' <summary>
    ''' Without a template, a plain TreeNodeEx owned by this tree is created. With a template, an
    ''' instance of the template's runtime type is created with the same arguments minus the tree.
    ''' That type therefore needs a public constructor of exactly that shape, and its nodes find
    ''' their tree only through TreeNode.TreeView once added.
    ''' </summary>
    Protected Overridable Function CreateTreeNodeEx(ByVal selectednodes As SelectedNodeCollection, ByVal pahd As ParameterHeader, ByVal toolsettings As DeviceListSettings) As TreeNodeEx
        If Me.TreeNodeExTemplate Is Nothing Then
            Return New TreeNodeEx(selectednodes, pahd, toolsettings, Me)
        Else
            Return CType(Activator.CreateInstance(Me.TreeNodeExTemplate.GetType, New Object() {selectednodes, pahd, toolsettings}), TreeNodeEx)
        End If
    End Function

    ''' <summary>
    ''' Device and sensor nodes. A template type must offer a constructor taking the list and the
    ''' source object.
    ''' </summary>
    Protected Overridable Function CreateTreeNodeEx(ByVal selectednodes As SelectedNodeCollection, ByVal pyobject As Py) As TreeNodeEx
        If Me.TreeNodeExTemplate Is Nothing Then
            Return New TreeNodeEx(selectednodes, pyobject, Me)
        Else
            Return CType(Activator.CreateInstance(Me.TreeNodeExTemplate.GetType, New Object() {selectednodes, pyobject}), TreeNodeEx)
        End If
    End Function

    ''' <summary>
    ''' Port nodes. A template type must offer a constructor taking the list and the port name.
    ''' </summary>
    Protected Overridable Function CreateTreeNodeEx(ByVal selectednodes As SelectedNodeCollection, ByVal portname As String) As TreeNodeEx
        If Me.TreeNodeExTemplate Is Nothing Then
            Return New TreeNodeEx(selectednodes, portname, Me)
        Else
            Return CType(Activator.CreateInstance(Me.TreeNodeExTemplate.GetType, New Object() {selectednodes, portname}), TreeNodeEx)
        End If
    End Function

    ''' <summary>
    ''' When set, new nodes are created as instances of its runtime type. The template instance
    ''' itself is only used for its type.
    ''' </summary>
    Friend Property TreeNodeExTemplate() As TreeNodeEx

    Private ReadOnly Property DesignMode2() As Boolean Implements Interfaces.IDeviceDesignModeProperty.DesignMode
        Get
            Return Me.Presentation(Me.DesignMode) 'gibt desginmode True zurück wenn Presentation.DesignMode=True
        End Get
    End Property

    Public Overridable ReadOnly Property DiscoverSettings() As Settings.DevicePresentationSettings
        Get
            Return Me.Settings
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Nothing without a presentation or when its ToolSettings is another
    ''' settings type. The setter ignores the call without a presentation or when the same instance
    ''' is given. Otherwise it stores the value and raises PresentationSettingsChanged.
    ''' </summary>
    Public Overridable Property Settings() As Settings.DeviceListSettings Implements Interfaces.IDevicePresentationToolSettings(Of Settings.DeviceListSettings).Settings
        Get
            If Presentation Is Nothing Then
                Return Nothing
            ElseIf Not TypeOf Presentation.ToolSettings Is Settings.DeviceListSettings Then
                Return Nothing
            Else
                Return CType(Presentation.ToolSettings, Settings.DeviceListSettings)
            End If
        End Get
        Set(ByVal value As Settings.DeviceListSettings)
            If Presentation Is Nothing Then
            ElseIf Presentation.ToolSettings Is value Then

            Else
                Presentation.ToolSettings = value
                RaisePresentationSettingsChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and not serialized. Setting a different presentation rewires every
    ''' Handles _presentation handler. A non-Nothing presentation raises its own PresentationChanged
    ''' before the tree raises PresentationChanged; setting Nothing raises only the tree's event.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overridable Property Presentation() As DevicePresentation Implements Interfaces.IDevicePresentationTool.Presentation
        Get
            Return Me._presentation
        End Get
        Set(value As DevicePresentation)
            If Me._presentation IsNot value Then
                _presentation = value
                If _presentation IsNot Nothing Then
                    Presentation.RaisePresentationChanged()
                End If
                RaisePresentationChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents, so all Handles _presentation.* handlers in this class follow whichever instance
    ''' this field holds.
    ''' </summary>
    Friend WithEvents _presentation As DeviceListPresentation

    ''' <summary>
    ''' The getter is Nothing without a presentation. The setter does nothing without a presentation
    ''' or when given the same object. Otherwise it passes the object on and raises
    ''' PresentedObjectChanged.
    ''' </summary>
    Public Overridable Property PresentedObject() As Object Implements Interfaces.IDevicePresentationTool.PresentedObject
        Get
            If Presentation IsNot Nothing Then
                Return Presentation.PresentedObject
            Else
                Return Nothing
            End If
        End Get
        Set(value As Object)
            If Presentation IsNot Nothing AndAlso Presentation.PresentedObject IsNot value Then
                Presentation.PresentedObject = value
                RaisePresentedObjectChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and the editor, and never serialized. Reading and writing go
    ''' straight to the base property.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Re-raises the presentation's source object events with the tree as sender.
    ''' </summary>
    Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
        RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
    End Sub

    Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEvent
    Public Overridable Sub RaisePresentationChanged()
        RaiseEvent PresentationChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationChanged(sender As Object, e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationChanged
    Public Overridable Sub RaisePresentedObjectChanged()
        RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)

    End Sub

    Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentedObjectChanged

    ''' <summary>
    ''' Second handler on ToolSettingChanged, beside _presentation_ToolSettingChanged_2. It only
    ''' forwards the change.
    ''' </summary>
    Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
        RaisePresentationSettingChanged(e)
    End Sub

    Public Overridable Sub RaisePresentationSettingChanged(ByVal e As Settings.DevicePresentationSettingChangedEventArgs)
        RaiseEvent PresentationSettingChanged(Me, e)
    End Sub

    Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingChanged

    Public Overridable Sub RaisePresentationSettingsChanged()
        RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements Interfaces.IDevicePresentationTool.PresentationSettingsChanged


#End Region

    ''' <summary>
    ''' Selected Node Collection
    ''' </summary>
    Public Class SelectedNodeCollection
        Inherits List(Of TreeNodeEx)

    End Class

    ''' <summary>
    ''' Container Object
    ''' </summary>
    Friend Class PortNodeEx
        Inherits DALDATOR.Devices.Settings

        ''' <summary>
        ''' Shows just the port name, which UpdateText uses as a port node's label through
        ''' _obj.ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}", Me.PortName)
        End Function

        ''' <summary>
        ''' Only the port name carries meaning. The other settings values are filled with empty
        ''' strings and zeros.
        ''' </summary>
        Public Sub New(ByVal portname As String)
            MyBase.New(portname, "", 0, 0, "")
        End Sub

    End Class

#Region "TreeNodeEx"

    Private Sub ctr_labeledit()

    End Sub

    ''' <summary>
    ''' TreeNode from DeviceList
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Class TreeNodeEx
        Inherits TreeNode
        Implements DeviceListPresentation.ITreeNodeEx, IDeviceListToolElement

        ''' <summary>
        ''' The node's kind follows from this object's runtime type: port settings, Device, Sensor
        ''' or ParameterHeader. The Is*Node properties test it, and most members branch on them.
        ''' Release sets it to Nothing.
        ''' </summary>
        Friend _obj As Object
        ''' <summary>
        ''' The list shared with the tree and all its nodes. A node's index in it gives its number
        ''' and colour.
        ''' </summary>
        Friend _selectednodes As List(Of TreeNodeEx)
        Protected _ctr As Boolean = False
        ''' <summary>
        ''' Owner handed in by CreateTreeNodeEx, so the node can reach the tree before it is added
        ''' to one.
        ''' </summary>
        Private _parenttreeview As TreeView

        ''' <summary>
        ''' Set only when ctrpahd starts a read. The completion handler matches results against its
        ''' ShortName.
        ''' </summary>
        Private _padt As ParameterData
        ''' <summary>
        ''' True from the read request until a matching completion arrives. It produces the " ..."
        ''' label suffix and the "wait" image key.
        ''' </summary>
        Private _pahd_waiting_for_readparametercompleted As Boolean = False
        ''' <summary>
        ''' Parameter of Senor=Py welchen Paramter-Node anzeigen werden soll
        ''' </summary>
        Private WithEvents _pahd_py As Py

        ''' <summary>
        ''' Last value seen in a completion. When a value is already available and the same one
        ''' arrives again, no redraw follows.
        ''' </summary>
        Friend _lastreadvalue As String

        ''' <summary>
        ''' Only the parameter constructor sets this, so port, device and sensor nodes report
        ''' ToolSettings_ReadParameterValueRequired as False.
        ''' </summary>
        Friend _toolsettings As DeviceListSettings

        ''' <summary>
        ''' Starts True, so the first UpdateNodePresentation in a constructor fills text, colour,
        ''' image and tooltip.
        ''' </summary>
        Private _updatenodepresentationrequired As Boolean = True

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Port nodes wrap the name in a PortNodeEx, which makes IsPortNode true.
        ''' </summary>
        Public Sub New(ByVal selectednodes As SelectedNodeCollection, ByVal portname As String, ByVal ownertreeview As TreeView)
            _selectednodes = selectednodes
            _obj = New PortNodeEx(portname)
            _parenttreeview = ownertreeview

            Me.ctrImageKey()
            Me.UpdateNodePresentation()
            _ctr = True
        End Sub

        Public Sub New(ByVal selectednodes As SelectedNodeCollection, ByVal pyobject As Py, ByVal ownertreeview As TreeView)
            _selectednodes = selectednodes
            _obj = pyobject
            _parenttreeview = ownertreeview

            Me.ctrImageKey()
            Me.UpdateNodePresentation()
            _ctr = True
        End Sub

        ''' <summary>
        ''' The value read in ctrpahd is started before the first presentation. A node whose read is
        ''' pending shows the waiting label and image from the start.
        ''' </summary>
        Public Sub New(ByVal selectednodes As SelectedNodeCollection, ByVal pahd As ParameterHeader, ByVal toolsettings As Settings.DeviceListSettings, ByVal ownertreeview As TreeView)
            _selectednodes = selectednodes
            _obj = pahd
            _toolsettings = toolsettings
            _parenttreeview = ownertreeview

            Me.ctrImageKey()
            ctrpahd(pahd, toolsettings)

            _ctr = True

        End Sub


        Friend Sub ctrImageKey()
        End Sub

        ''' <summary>
        ''' A read starts only when tool settings enable value reading, the header has a source
        ''' object, it is ParameterData still needing a read, and it is not measurable. Every other
        ''' node goes straight to UpdateNodePresentation.
        ''' </summary>
        Protected Overridable Sub ctrpahd(ByVal pahd As ParameterHeader, ByVal toolsettings As Settings.DeviceListSettings)
            If toolsettings IsNot Nothing AndAlso pahd.SourceObject IsNot Nothing AndAlso toolsettings.ReadParameterValue AndAlso pahd.IsParameterData AndAlso pahd.ToParameterData.ReadParameterRequired AndAlso Not pahd.Measurable Then
                _padt = CType(pahd, ParameterData)
                ' Assigning the WithEvents field subscribes to ReadParameterCompleted before the
                ' read is requested, so an early completion is not missed.
                Me._pahd_py = pahd.SourceObject
                _pahd_waiting_for_readparametercompleted = True
                If Me._pahd_py.DiscoverRunning Then  'no queing ( py.discovery ist fertig, aber trotzdem wird bei setconnected -->discovery wird zu früh beendet, trotzdem emchanism queing wird aufgerufen und da könnte readparametercomplted schon fertig sein - vor new addeventhandler
                    Me._pahd_py.ReadParameterProperty(pahd.ShortName, DALDATOR.API.Parameter.Parameter.ParameterProperty.Value, pahd.SourceObject.Masked)
                Else
                    Me._pahd_py.QueueReadParameterProperty(pahd.ShortName, DALDATOR.API.Parameter.Parameter.ParameterProperty.Value)
                End If
            End If
            Me.UpdateNodePresentation()
        End Sub

        ''' <summary>
        ''' Accepts only a supported Value read of this node's parameter, from this node's source
        ''' object, with a matching mask, for a non-measurable parameter. When a value is already
        ''' available and the new one equals _lastreadvalue, the method leaves without redrawing.
        ''' </summary>
        Private Sub _pahd_py_ReadParameterCompleted(ByVal sender As Object, ByVal e As ReadParameterCompletedEventArgs) Handles _pahd_py.ReadParameterCompleted
            If _padt Is Nothing = False AndAlso e.ParameterSupported AndAlso e.ParameterName = _padt.ShortName AndAlso e.ParameterProperty = DALDATOR.API.Parameter.Parameter.ParameterProperty.Value AndAlso e.SourceObject Is Me._pahd_py AndAlso e.ParameterReadValueMasked = e.ParameterData.Masked AndAlso Not e.ParameterHeader.Measurable Then
                If Not Me.ReadParameterValueRequired Then
                    If _lastreadvalue = e.ParameterReadValue Then
                        'equale value was read - do nothing
                        Exit Sub
                    Else
                        _lastreadvalue = e.ParameterReadValue
                    End If
                End If

                _pahd_waiting_for_readparametercompleted = False
                ForceUpdateNodePresentation()
            End If
        End Sub

        ''' <summary>
        ''' Completions can arrive off the UI thread, so the method re-enters itself through the
        ''' top-level control's Invoke. It sets the dirty flag so UpdateNodePresentation does not
        ''' skip. Without a tree it does nothing.
        ''' </summary>
        Friend Sub ForceUpdateNodePresentation()
            If ParentTreeView IsNot Nothing Then
                If ParentTreeView.TopLevelControl.InvokeRequired Then
                    ParentTreeView.TopLevelControl.Invoke(New System.Threading.ThreadStart(AddressOf Me.ForceUpdateNodePresentation))
                Else
                    Me.UpdateTextRequired = True
                    Me.UpdateNodePresentation()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Prefers the owner given at construction and falls back to the tree the node has been
        ''' added to.
        ''' </summary>
        Private ReadOnly Property ParentTreeView() As TreeView
            Get
                If _parenttreeview IsNot Nothing Then
                    Return _parenttreeview
                ElseIf Me.TreeView IsNot Nothing Then
                    Return Me.TreeView
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Clearing _pahd_py also detaches the WithEvents handler, so the source object no longer
        ''' calls back into this node. Removing the node from the shared list shifts the index,
        ''' number and colour of every later node down by one.
        ''' </summary>
        Protected Overridable Sub Release()
            If _selectednodes IsNot Nothing Then
                If _selectednodes.Contains(Me) Then
                    _selectednodes.Remove(Me)
                End If
            End If
            _selectednodes = Nothing
            _obj = Nothing
            _toolsettings = Nothing
            _pahd_py = Nothing
            _padt = Nothing
            _parenttreeview = Nothing
            If m_ComboBox IsNot Nothing Then
                m_ComboBox.Dispose()
            End If
        End Sub

        Private Sub ITreeNodeEx_Release() Implements DeviceListPresentation.ITreeNodeEx.Release
            Me.Release()
        End Sub

        ''' <summary>
        ''' The flag is cleared first. The selection number is settled before text and colour
        ''' because both are computed from the node's position in the shared list.
        ''' </summary>
        Protected Friend Overridable Sub UpdateNodePresentation()
            If Me.UpdateTextRequired Then
                Me.UpdateTextRequired = False

                Me.UpdateSelectedNumber()
                Me.UpdateText()
                Me.UpdateColor()
                Me.UpdateImageKey()
                Me.UpdateToolTip()
            End If
        End Sub

        Private Sub ITreeNodeEx_UpdateText() Implements DeviceListPresentation.ITreeNodeEx.UpdateText
            Me.UpdateNodePresentation()
        End Sub

        ''' <summary>
        ''' wenn treeview mit checkboxes, dann wird _obj=parameterheader (kein parameterdata) das selected Checkbox abgefragt und selectednodensivie addded when treeview has checkboxes -> not SimpleList-Mode
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UpdateSelectedNumber()
            ' Works only in checkbox mode, for parameter nodes, and needs the owner to be a
            ' DeviceListTreeView. A header with a stored number above 0 re-checks the node and
            ' propagates, unless a check change is being handled. Membership then follows Checked,
            ' and unless the change came from a menu item, the node's number goes back to the
            ' header. With two nodes listed, checking a third appends it: index 2, number 3.
            ' Unchecking removes it: IndexOf gives -1, so the number is 0.
            If Me.ParentTreeView IsNot Nothing AndAlso Me.ParentTreeView.CheckBoxes AndAlso Me.IsParameterNode Then
                Dim tv As DeviceListTreeView = CType(Me.ParentTreeView, DeviceListTreeView)
                If tv._busy_onaftercheck = False AndAlso CType(_obj, ParameterHeader).SelectedNumber > 0 Then
                    Me.Checked = True
                    tv.UpdateCheckState(Me)
                End If
                If Me.Checked Then
                    If _selectednodes.Contains(Me) = False Then
                        _selectednodes.Add(Me)
                    End If
                Else
                    If _selectednodes.Contains(Me) Then
                        _selectednodes.Remove(Me)
                    End If
                End If
                If DeviceListPresentation._frommenuitem = False Then
                    CType(_obj, ParameterHeader).SelectedNumber = Me.SelectedNodeNumber
                End If
            End If
        End Sub

        Public Sub UpdateText()
            Dim nodetextx As String = ""
            Try
                If TypeOf _obj Is ParameterHeader Then
                    ParameterHeader.ToStringCommand = "ParameterName" 'bei Print nur ShortName ausgeben
                End If

                'Sensor Serial ergänzen
                Dim sensorSerial As String = ""
                ' A sensor's serial is appended in parentheses unless it is empty or "-1". Only
                ' the unnumbered labels use it.
                If IsSensorNode Then
                    With DirectCast(_obj, Py)
                        If Not String.IsNullOrEmpty(.Header.Serialnumber) Then
                            If .Header.Serialnumber <> "-1" Then
                                sensorSerial = String.Format(" ({0})", .Header.Serialnumber)
                            End If
                        End If
                    End With
                End If

                'ToString
                If Me.SelectedNodeNumber = 0 Then
                    ' Unnumbered labels: a measurable parameter shows its FullName. A pending read
                    ' shows the object text, serial and " ...". Without a value yet, the object
                    ' text and serial. Otherwise the object text, "= " and the value, so X read as
                    ' 5 gives "X= 5".
                    If IsParameterNode AndAlso Me.ParameterHeader.Measurable Then
                        nodetextx = String.Format("{0}", Me.ParameterHeader.FullName)
                    ElseIf Me._pahd_waiting_for_readparametercompleted Then
                        nodetextx = String.Format("{0}{1} ...", Me._obj.ToString, sensorSerial)
                    ElseIf Me.ReadParameterValueRequired Then
                        nodetextx = String.Format("{0}{1}", Me._obj.ToString, sensorSerial)
                    Else
                        nodetextx = String.Format("{0}= {1}", Me._obj.ToString, Me.ReadParameterValue)
                    End If
                Else
                    ' Numbered labels make the same choices prefixed with "#n: " and without the
                    ' serial. Number 2 with value 5 gives "#2: X =5".
                    If IsParameterNode AndAlso Me.ParameterHeader.Measurable Then
                        nodetextx = String.Format("#{0}: {1}", Me.SelectedNodeNumber, Me.ParameterHeader.FullName)
                    ElseIf Me._pahd_waiting_for_readparametercompleted Then
                        nodetextx = String.Format("#{0}: {1} ...", Me.SelectedNodeNumber, Me._obj.ToString)
                    ElseIf Me.ReadParameterValueRequired Then
                        nodetextx = String.Format("#{0}: {1}", Me.SelectedNodeNumber, Me._obj.ToString)
                    Else
                        nodetextx = String.Format("#{0}: {1} ={2}", Me.SelectedNodeNumber, Me._obj.ToString, Me.ReadParameterValue)
                    End If
                End If
                ' Resets the command set at the start, so header formatting elsewhere is back to
                ' its default.
                If TypeOf _obj Is ParameterHeader Then
                    ParameterHeader.ToStringCommand = Nothing
                End If
            Finally
                ' In the Finally, the text is written only when it differs, so unchanged nodes
                ' cause no redraw.
                If Me.Text <> nodetextx Then
                    Me.Text = nodetextx
                End If
            End Try
        End Sub

        ''' <summary>
        ''' The foreground comes from the node's list index plus 1, on white. A parameter node whose
        ''' header is its collection's SelectedParameterHeader, or a device or sensor node that is
        ''' the collection's SelectedSourceObject, is drawn inverted: the colour becomes the
        ''' background and the text turns white. Both colours are written only when they change.
        ''' </summary>
        Public Sub UpdateColor()
            Dim forec As Drawing.Color
            Dim backc As Drawing.Color
            Try
                'selected number color (1. selected node -> blau / 2 node-> rot)
                forec = Me.SelectedNodeColor
                backc = Drawing.Color.White
            Finally
                'Selectiertes Device oder Parameter hervorheben (wenn treeview den selectedparameter od. selecteddevice hat auf einen device-oder parameternode befindet
                If IsParameterNode Then
                    If SourceObject IsNot Nothing AndAlso SourceObject.DeviceCollection IsNot Nothing AndAlso ParameterHeader Is SourceObject.DeviceCollection.SelectedParameterHeader Then
                        backc = forec
                        forec = Drawing.Color.White
                    End If
                ElseIf IsDeviceNode OrElse IsSensorNode Then
                    If SourceObject IsNot Nothing AndAlso SourceObject.DeviceCollection IsNot Nothing AndAlso SourceObject Is SourceObject.DeviceCollection.SelectedSourceObject Then
                        backc = forec
                        forec = Drawing.Color.White
                    End If
                End If

                If Me.ForeColor <> forec Then
                    Me.ForeColor = forec
                End If
                If Me.BackColor <> backc Then
                    Me.BackColor = backc
                End If
            End Try
        End Sub

        ''' <summary>
        ''' curkey starts as a category word. Port, device and sensor nodes, and parameter nodes
        ''' that end at "temp" or "parameter", fetch a key and bitmap through the Py helpers; on
        ''' success the image is registered and curkey becomes that key. The early Returns still
        ''' reach Finally, so other nodes keep the category word as ImageKey: "wait", "empty",
        ''' "readfailed" or "ReadParameterRequired". Other parameter names whose header is not
        ''' ParameterData end with "".
        ''' </summary>
        Public Sub UpdateImageKey()
            Dim curkey As String = ""
            Try
                Dim imgkey As String = Nothing 'ImageKey
                Dim img As Bitmap = Nothing

                If Me.IsPortNode Then
                    curkey = "port"
                    imgkey = Py.GetImageKeyForPort(CType(_obj, DALDATOR.Devices.Settings))
                    img = Py.GetImageForPort(CType(_obj, DALDATOR.Devices.Settings))
                ElseIf IsDeviceNode Then
                    curkey = "device"
                    imgkey = Py.GetImagekeyForDeviceOrSensorOrParameterBySettings(CType(_obj, Py).Settings, "")
                    img = Py.GetImageForDeviceOrSensorOrParameterBySettings(CType(_obj, Py).Settings, "")
                ElseIf IsSensorNode Then
                    curkey = "sensor"
                    imgkey = Py.GetImagekeyForDeviceOrSensorOrParameterBySettings(CType(_obj, Py).Settings, "")
                    img = Py.GetImageForDeviceOrSensorOrParameterBySettings(CType(_obj, Py).Settings, "")
                ElseIf IsParameterNode Then
                    'IsSingleParameter ! cant add 2.parameter with same parameterheaderobject!!!!
                    Select Case Me.ParameterHeader.ShortName
                        ' "temp" and "tint" share one branch. A pending read shows "wait",
                        ' otherwise "temp", which then takes the fetched image.
                        Case "temp", "tint"
                            'rosa
                            If _pahd_waiting_for_readparametercompleted Then
                                curkey = "wait"
                            Else
                                curkey = "temp"
                            End If
                        Case Else
                            'gelb
                            If TypeOf Me.ParameterHeader Is ParameterData Then
                                Dim pahd As ParameterData = CType(Me.ParameterHeader, ParameterData)
                                If Me.ParameterHeader.Measurable Then
                                    curkey = "parameter"
                                ElseIf _pahd_waiting_for_readparametercompleted Then
                                    curkey = "wait"
                                ElseIf Me.ToolSettings_ReadParameterValueRequired = False Then
                                    curkey = "empty"
                                ElseIf pahd.ReadParameterRequired Then
                                    curkey = "ReadParameterRequired" 'hurry, please waitfor-def.icon anzeigt
                                ElseIf pahd.ReadOnly Then
                                    'grün
                                    curkey = "parameter"
                                Else
                                    'rot (lesbar uns schreibbar)
                                    curkey = "parameter"
                                End If
                                ' A failed read overrides the plain parameter key, so the node
                                ' keeps "readfailed" as its ImageKey instead of the fetched image.
                                If curkey = "parameter" AndAlso pahd.ReadParameterFailed Then curkey = "readfailed"
                            End If
                    End Select
                    If curkey = "temp" OrElse curkey = "parameter" Then 'zusätzlich bei Read..-Paramter ein Kreis-pfeil-icon einzublenden und dafür den entsprechenden rechteckpfeil wegzulassen.. -> sieht nicht so gut aus
                        imgkey = Py.GetImagekeyForDeviceOrSensorOrParameterBySettings(CType(_obj, ParameterData).SourceObject.Settings, Me.ParameterHeader.ShortName)
                        img = Py.GetImageForDeviceOrSensorOrParameterBySettings(CType(_obj, ParameterData).SourceObject.Settings, Me.ParameterHeader.ShortName)
                    End If

                End If
                If curkey Is Nothing OrElse curkey = "" Then Return
                If imgkey Is Nothing OrElse imgkey = "" Then Return
                If img Is Nothing Then Return
                If ParentTreeView Is Nothing Then Return

                ' An image is added to the owner's ImageList once per key. The check and the add go
                ' through Invoke so they happen on the UI thread (Mono's ImageList, read on another
                ' thread while the UI thread adds, throws). The owner must have an ImageList.
                Dim images As ImageList.ImageCollection = ParentTreeView.ImageList.Images
                Dim add As New AddImageDelegate(Sub(key, image) If Not images.ContainsKey(key) Then images.Add(key, image))
                Dim owner As Control = DevicePresentation.Invoker(ParentTreeView)
                ' If Invoker returns Nothing, the null-conditional result counts as False and the
                ' add runs on the current thread.
                If owner?.InvokeRequired Then owner.Invoke(add, imgkey, img) Else add(imgkey, img)
                If curkey <> imgkey Then
                    curkey = imgkey
                End If

            Finally
                If Me.ImageKey <> curkey Then
                    Me.ImageKey = curkey
                End If
            End Try
        End Sub

        ''' <summary>
        ''' The Exit Sub inside Try still runs Finally, so a parameter node with value reading off
        ''' still gets its "ShortName: Description" tooltip. Port nodes end with an empty tooltip.
        ''' </summary>
        Public Sub UpdateToolTip()
            Dim tooltipx As String = ""
            Try
                If Me.IsParameterNode Then
                    tooltipx = String.Format("{0}: {1}", Me.ParameterHeader.ShortName, Me.ParameterHeader.Description)
                    If Me.ToolSettings_ReadParameterValueRequired = False Then
                        Exit Sub
                    Else
                        ' After a blank line, either the placeholder text ReadParameterRequired or
                        ' the read value is added. Neither is added when the header is not
                        ' ParameterData and no value exists.
                        If TypeOf Me.ParameterHeader Is ParameterData AndAlso CType(Me.ParameterHeader, ParameterData).ReadParameterRequired Then
                            tooltipx &= vbNewLine & vbNewLine & String.Format("Value=<{0}>", "ReadParameterRequired")
                        ElseIf Me.ReadParameterValue IsNot Nothing Then
                            tooltipx &= vbNewLine & vbNewLine & String.Format("Value={0}", Me.ReadParameterValue)
                        End If
                    End If
                ElseIf Me.IsDeviceNode OrElse Me.IsSensorNode Then
                    ' Device and sensor nodes list the header name, firmware, serial, article
                    ' number and the three status fields, one per line.
                    tooltipx = String.Format("{0}", Me.SourceObject.HeaderName) & vbNewLine &
                    String.Format(" - VS {0}", Me.SourceObject.Header.FirmwareVersion) & vbNewLine &
                    String.Format(" - SN {0}", Me.SourceObject.Header.Serialnumber) & vbNewLine &
                    String.Format(" - AN {0}", Me.SourceObject.Header.ArticleNumber) & vbNewLine &
                    String.Format(" - st {0}", Me.SourceObject.Header.Status_st) & vbNewLine &
                    String.Format(" - su {0}", Me.SourceObject.Header.Status_su) & vbNewLine &
                    String.Format(" - sc {0}", Me.SourceObject.Header.Status_sc)
                End If
            Finally
                If Me.ToolTipText <> tooltipx Then
                    Me.ToolTipText = tooltipx
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Exactly one of IsDeviceNode, IsSensorNode, IsParameterNode and IsPortNode holds for a
        ''' node built by these constructors. After Release, none of them holds.
        ''' </summary>
        Public ReadOnly Property IsDeviceNode() As Boolean Implements DeviceListPresentation.ITreeNodeEx.IsDeviceNode, IDeviceListToolElement.IsDeviceNode
            Get
                Return TypeOf Me._obj Is Device
            End Get
        End Property

        Public ReadOnly Property IsSensorNode() As Boolean Implements DeviceListPresentation.ITreeNodeEx.IsSensorNode, IDeviceListToolElement.IsSensorNode
            Get
                Return TypeOf Me._obj Is Sensor
            End Get
        End Property

        Public ReadOnly Property IsParameterNode() As Boolean Implements IDeviceListToolElement.IsParameterNode
            Get
                Return TypeOf Me._obj Is ParameterHeader
            End Get
        End Property

        ''' <summary>
        ''' A released node (_obj Nothing) and a port node both give Nothing. A parameter node gives
        ''' its header's source object. An _obj of any other type throws.
        ''' </summary>
        Public ReadOnly Property SourceObject() As Py Implements DeviceListPresentation.ITreeNodeEx.SourceObject, IDeviceListToolElement.SourceObject
            Get
                If Me._obj Is Nothing Then
                    Return Nothing
                ElseIf Me.IsDeviceNode OrElse Me.IsSensorNode Then
                    Return CType(Me._obj, Py)
                ElseIf Me.IsParameterNode Then
                    Return CType(Me._obj, ParameterHeader).SourceObject
                ElseIf IsPortNode Then
                    Return Nothing
                Else
                    Throw New DALDATOR.Devices.Exceptions.Exceptions.UnknownImplementedSourceObjectTypeException(Me._obj)
                End If
            End Get
        End Property

        ''' <summary>
        ''' A sensor leads to its device, and a device is its own top-level device. No source object
        ''' gives Nothing, and any other source type throws.
        ''' </summary>
        Public ReadOnly Property TopLevelDevice() As Device Implements IDeviceListToolElement.TopLevelDevice
            Get
                If SourceObject Is Nothing Then
                    Return Nothing
                ElseIf SourceObject.IsSensor Then
                    Return SourceObject.ToSensor.Device
                ElseIf SourceObject.IsDevice Then
                    Return SourceObject.ToDevice
                Else
                    Throw New DALDATOR.Devices.Exceptions.Exceptions.UnknownImplementedSourceObjectTypeException(SourceObject)
                End If
            End Get
        End Property

        Public ReadOnly Property ParameterHeader() As ParameterHeader Implements IDeviceListToolElement.ParameterHeader
            Get
                If Me.IsParameterNode Then
                    Return CType(Me._obj, ParameterHeader)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property IsPortNode() As Boolean Implements DeviceListPresentation.ITreeNodeEx.IsPortNode, IDeviceListToolElement.IsPortNode
            Get
                Return TypeOf Me._obj Is DALDATOR.Devices.Settings
            End Get
        End Property

        ''' <summary>
        ''' Always resolves to the owning device's settings: directly for devices, through the
        ''' device for sensors, and through the header's source object for parameters. A parameter
        ''' without a source gives Nothing.
        ''' </summary>
        Public ReadOnly Property PortSettings() As DALDATOR.Devices.Settings Implements IDeviceListToolElement.PortSettings
            Get
                If Me.IsDeviceNode Then
                    Return Me.SourceObject.ToDevice.Settings
                ElseIf Me.IsSensorNode Then
                    Return Me.SourceObject.ToSensor.Device.Settings
                ElseIf Me.IsParameterNode AndAlso Me.ParameterHeader.SourceObject Is Nothing Then
                    Return Nothing
                ElseIf Me.IsParameterNode AndAlso Me.ParameterHeader.SourceObject.IsDevice Then
                    Return Me.ParameterHeader.SourceObject.ToDevice.Settings
                ElseIf Me.IsParameterNode AndAlso Me.ParameterHeader.SourceObject.IsSensor Then
                    Return Me.ParameterHeader.SourceObject.ToSensor.Device.Settings
                ElseIf Me.IsPortNode Then
                    Return CType(Me._obj, DALDATOR.Devices.Settings)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Selected Nodeindex (0-...)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SelectedNodeIndex() As Integer Implements IDeviceListToolElement.SelectedNodeIndex
            Get
                ' -1 both without a list and when the node is not in it, since IndexOf returns -1.
                If _selectednodes Is Nothing Then
                    Return -1
                Else
                    Return _selectednodes.IndexOf(Me)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Wert für ParameterData.SelectedNumber. Determines if the parameter is shown at the display. (0=hidden otherwise a unique showing number)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SelectedNodeNumber() As Integer Implements IDeviceListToolElement.SelectedNodeNumber
            Get
                ' While the source object loads from a stream, the header's stored number is
                ' reported. Otherwise it is the list index plus 1, so a node outside the list has
                ' 0.
                If Me.ParameterHeader IsNot Nothing AndAlso Me.SourceObject IsNot Nothing AndAlso SourceObject.LoadFromStreamRunning = True Then
                    Return Me.ParameterHeader.SelectedNumber
                Else
                    Return Me.SelectedNodeIndex + 1
                End If
            End Get
        End Property

        ''' <summary>
        ''' Selektieren TreeNode Color, abhängig von Me.GetForeColorByNumb(Me.NumofSelParam)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SelectedNodeColor() As Drawing.Color Implements IDeviceListToolElement.SelectedNodeColor
            Get
                ' Always derived from the list index, even during a stream load. In that phase the
                ' colour can differ from the number shown in the label.
                Return DALDATOR.MySettings.DllDeviceSettings.GetForeColorByNumb(Me.SelectedNodeIndex + 1)
            End Get
        End Property

        ''' <summary>
        ''' Gibt holDeviceListNode - Ist Parameter-/ Device- oder Senoroder Port-Node
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property [Object]() As Object Implements DeviceListPresentation.ITreeNodeEx.Object
            Get
                Return Me._obj
            End Get
        End Property

        ''' <summary>
        ''' Passes straight to the base property, so assigning it can still raise the tree's
        ''' AfterCheck.
        ''' </summary>
        Public Shadows Property Checked() As Boolean
            Get
                Return MyBase.Checked
            End Get
            Set(ByVal value As Boolean)
                MyBase.Checked = value
            End Set
        End Property

        Public Overridable Shadows ReadOnly Property Nodes() As Object Implements DeviceListPresentation.ITreeNodeEx.Nodes
            Get
                Return MyBase.Nodes
            End Get
        End Property

        ''' <summary>
        ''' Wenn "option ReadParameter aktiv ist" (DeviceListSettings.ReadParameter=True und ParameterData.ReadParameterRequired=False, dann kann _obj ein Parameterdata object mit einem Value sein. Fall sonst = 0(unknown/leer).
        ''' </summary>
        Public ReadOnly Property ReadParameterValue() As String
            Get
                ' A value exists only for parameter data that no longer needs a read. Every other
                ' case gives Nothing.
                If Me.IsParameterNode AndAlso Me.ParameterHeader.IsParameterData AndAlso Not Me.ParameterHeader.ToParameterData.ReadParameterRequired Then
                    Return Me.ParameterHeader.ToParameterData.Value
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' True wenn "option ReadParameter aktiv ist" (DeviceListSettings.ReadParameter=True). 
        ''' </summary>
        Public ReadOnly Property ToolSettings_ReadParameterValueRequired() As Boolean
            Get
                If _toolsettings Is Nothing Then
                    Return False
                Else
                    Return _toolsettings.ReadParameterValue
                End If
            End Get
        End Property

        ''' <summary>
        ''' Readvalue -> Geht wenn PahdData readparameterrequired (false) ist (d.h. bereits gelesen wurde)
        ''' </summary>
        Public ReadOnly Property ReadParameterValueRequired() As Boolean Implements IDeviceListToolElement.ReadParameterValueRequired
            Get
                ' True whenever ReadParameterValue is Nothing, which includes every non-parameter
                ' node.
                Return Me.ReadParameterValue Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Wenn Parameter-Class name CHANGED or Compareresult is different then set update ti true (to avoid a lot of treeview updates)
        ''' </summary>
        Public Property UpdateTextRequired() As Boolean Implements DeviceListPresentation.ITreeNodeEx.UpdateTextRequired
            Get
                ' Dirty flag for UpdateNodePresentation. ForceUpdateNodePresentation sets it, and
                ' UpdateNodePresentation clears it before rebuilding.
                Return _updatenodepresentationrequired
            End Get
            Set(ByVal value As Boolean)
                _updatenodepresentationrequired = value
            End Set
        End Property

        Friend _savedText As String

        ''' <summary>
        ''' Exposes the node text through the presentation's interface.
        ''' </summary>
        Private ReadOnly Property Text1() As String Implements DeviceListPresentation.ITreeNodeEx.Text
            Get
                Return Me.Text
            End Get
        End Property

        ''' <summary>
        ''' Each node creates its combo box when constructed, including nodes that never show it.
        ''' Release and the tree's Dispose dispose it.
        ''' </summary>
        Friend m_ComboBox As New DeviceParameterComboBox

        Public Property ComboBox As Windows.Forms.ComboBox
            Get
                ' Non-parameter nodes report Nothing even though a combo box exists, which keeps
                ' ShowComboBox and HideComboBox from acting on them.
                If Not Me.IsParameterNode Then
                    Return Nothing
                Else
                    Return m_ComboBox
                End If
            End Get
            Set(value As Windows.Forms.ComboBox)
                m_ComboBox = CType(value, DeviceParameterComboBox)
            End Set
        End Property

        Friend Delegate Sub AddImageDelegate(ByVal key As String, ByVal img As Bitmap)

        ''' <summary>
        ''' Places the combo box over the node: 1 pixel left, 2 up and 25 wider. It attaches the
        ''' closing handlers and opens the drop-down. Clearing AfterPresentingData makes this
        ''' callback run once per show.
        ''' </summary>
        Friend Sub ComboBox_AfterPresentingData(ByVal e As PresentingDataEventArgs)
            ComboBox.SetBounds(Me.Bounds.X - 1, Me.Bounds.Y - 2, Me.Bounds.Width + 25, Me.Bounds.Height)
            AddHandler ComboBox.SelectedValueChanged, AddressOf ComboBox_SelectedValueChanged
            AddHandler ComboBox.DropDownClosed, AddressOf ComboBox_DropDownClosed
            AddHandler ComboBox.LostFocus, AddressOf ComboBox_LostFocus
            ' Remembers whether the parameter still needed presenting. Later shows skip the data
            ' setup when it did not.
            m_CurrentNode_presented = Not e.ParameterData.PresentParameterRequired
            ' Arms HideComboBox, which otherwise ignores calls.
            m_CurrentNode_hide_required = True
            ComboBox.DroppedDown = True
            m_ComboBox.AfterPresentingData = Nothing
        End Sub

        Friend m_CurrentNode_presented As Boolean = False
        Friend m_CurrentNode_hide_required As Boolean = False
        Private Sub ComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            HideComboBox()
        End Sub

        Private Sub ComboBox_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)
            HideComboBox()
        End Sub

        Private Sub ComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
            HideComboBox()
        End Sub

        ''' <summary>
        ''' Acts once per show. It detaches the three handlers, so repeated shows do not stack them,
        ''' then removes the combo box from the tree's Controls. Selecting a value, closing the
        ''' drop-down and losing focus all end here.
        ''' </summary>
        Friend Sub HideComboBox()
            If ComboBox IsNot Nothing AndAlso m_CurrentNode_hide_required Then
                RemoveHandler ComboBox.SelectedValueChanged, AddressOf ComboBox_SelectedValueChanged
                RemoveHandler ComboBox.DropDownClosed, AddressOf ComboBox_DropDownClosed
                RemoveHandler ComboBox.LostFocus, AddressOf ComboBox_LostFocus
                ComboBox.Hide()
                ComboBox.DroppedDown = False
                m_ComboBox.AfterPresentingData = Nothing
                Me.TreeView.Controls.Remove(ComboBox)
                m_CurrentNode_hide_required = False
            End If
        End Sub

        ''' <summary>
        ''' The first show stores the callback before handing over the parameter name and source
        ''' object. Once presented, later shows make the box visible and call the callback directly
        ''' with the stored object and parameter.
        ''' </summary>
        Friend Sub ShowComboBox()
            If Me.IsParameterNode AndAlso ComboBox IsNot Nothing Then
                ComboBox.SetBounds(Me.Bounds.X - 1, Me.Bounds.Y - 2, Me.Bounds.Width + 25, Me.Bounds.Height)
                Me.TreeView.Controls.Add(ComboBox)
                If Not m_CurrentNode_presented Then
                    m_ComboBox.AfterPresentingData = AddressOf ComboBox_AfterPresentingData
                    m_ComboBox.PresentedParameter = Me.ParameterHeader.ShortName
                    m_ComboBox.PresentedObject = Me.ParameterHeader.SourceObject
                Else
                    m_ComboBox.Visible = True
                    ComboBox_AfterPresentingData(New PresentingDataEventArgs(CType(m_ComboBox.PresentedObject, Py), m_ComboBox.PresentedParameter))
                End If
            End If
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' The node whose combo box was last shown, so a mouse wheel can hide it.
    ''' </summary>
    Private m_CurrentNode As TreeNodeEx
    Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As TreeNodeMouseClickEventArgs)
        ' Only TreeNodeEx nodes are remembered. ShowComboBox itself ignores non-parameter nodes.
        If TypeOf e.Node Is TreeNodeEx Then
            m_CurrentNode = CType(e.Node, TreeNodeEx)
            m_CurrentNode.ShowComboBox()
        End If
        MyBase.OnNodeMouseDoubleClick(e)
    End Sub

    ''' <summary>
    ''' Scrolling moves the nodes, but the combo box keeps the bounds it got when shown, so it is
    ''' hidden first.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If m_CurrentNode IsNot Nothing Then
            m_CurrentNode.HideComboBox()
        End If
        MyBase.OnMouseWheel(e)
    End Sub

End Class

End Namespace
