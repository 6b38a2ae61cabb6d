' Builds and maintains a tree of optional port nodes, device nodes, sensor nodes and parameter
' nodes that mirrors either a device collection or a single device. UpatePresentation walks the
' devices and their sensors. Each Get*Node method first searches the tree by object identity and,
' only on a miss, raises a Required_* event, takes the node the handler left in _newnode and
' attaches it, creating missing ancestors first. Source object events arriving in
' _presentation_SourceObjectRaisingEvent decide whether nodes are released, texts refreshed or the
' tree rebuilt. Selection flows both ways between tree and collection, and busy flags keep either
' side from echoing the other.
Imports System.Threading

Namespace DALDATOR.Devices.Forms
''' <summary>
''' Tree presentation of a device collection or a single device. Node creation is delegated to
''' handlers of the Required_* events, which hand the new node back through _newnode. All tree edits
''' are marshalled onto the thread that owns Parent, or while it has no window the control above
''' it that has one (Invoker).
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Friend Class DeviceListPresentation
    Inherits DevicePresentation

    ''' <summary>
    ''' Nothing whenever Parent does not implement ITreeView; ParentTreeViewNodes turns that into a
    ''' Nothing node collection, which the walking methods treat as an empty tree.
    ''' </summary>
    Public ReadOnly Property ParentTreeView As ITreeView
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            If TypeOf Parent Is ITreeView Then

                Return CType(Parent, ITreeView)
            Else

                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Nothing when ToolSettings holds another settings type. AddParameterNode,
    ''' UpatePresentationBySourceObject and GetPortNodeByDev read ShowOption or SortByPort from it
    ''' directly, so they need it to be a DeviceListSettings.
    ''' </summary>
    Public Overridable ReadOnly Property ToolDeviceListSettings As Settings.DeviceListSettings
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            If TypeOf Me.ToolSettings Is Settings.DeviceListSettings Then

                Return CType(Me.ToolSettings, Settings.DeviceListSettings)
            Else

                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Searches the whole tree for the node whose Object is the written header. Passing the header
    ''' as thisobj makes UpdateNodeText redraw only that node, because the header matches
    ''' node.Object.
    ''' </summary>
    Friend Sub UpateNodePresentationAfterWrite(e As ParameterValueChangedEventArgs)
        Dim node As ITreeNodeEx = FindNodeByObject(e.ParameterHeader)
        If node IsNot Nothing Then
            UpdateNodeText(node, e.ParameterHeader)
        End If
    End Sub


    ''' <summary>
    ''' Adds the missing nodes for every device and sensor but leaves existing ones in place. The
    ''' full text pass runs only when all devices of the collection, or the single device, are
    ''' connected. UpdateAllNodesSelectedNumber then acts only if a menu change set _frommenuitem.
    ''' </summary>
    Friend Sub UpatePresentation()
        Dim upall As Boolean = False
        If PresentedDeviceCollection IsNot Nothing Then
            For Each dev In PresentedDeviceCollection
                Me.UpatePresentationByDevice(dev)
            Next
            upall = PresentedDeviceCollection.AllConnected
        ElseIf PresentedDevice IsNot Nothing Then
            Me.UpatePresentationByDevice(PresentedDevice)
            upall = PresentedDevice.IsConnected
        End If
        If upall Then
            UpdateNodesText()
        End If
        UpdateAllNodesSelectedNumber()
    End Sub


    ''' <summary>
    ''' Runs itself again on the owner's thread, boxing the flag through WaitCallback. With
    ''' saveselection True, the current selection is kept for UpdateAllNodesSelectedNumber to
    ''' restore and is cleared from the tree before its nodes go. With False, any kept selection is
    ''' dropped.
    ''' </summary>
    Friend Sub ParentTreeViewReleaseNodes(saveselection As Boolean)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        ' If Invoker returns Nothing, the null-conditional yields a Nothing Boolean, which If
        ' treats as False, so the work runs on the calling thread.
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(Sub(n As Object) ParentTreeViewReleaseNodes(CBool(n))), saveselection)
            Return
        End If

        If saveselection Then
            _selectedelementex_before_nodes_release = ParentTreeView.SelectedElementEx
            ParentTreeView.SelectedElementEx = Nothing
        Else
            _selectedelementex_before_nodes_release = Nothing
        End If

        ' The argument is typed Object, so this calls the recursive overload below, not this one.
        ParentTreeViewReleaseNodes(ParentTreeViewNodes)

    End Sub


    Friend ReadOnly Property ParentTreeViewNodes() As Object
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            If ParentTreeView Is Nothing Then
                Return Nothing
            Else
                Return ParentTreeView.Nodes
            End If
        End Get
    End Property


    ''' <summary>
    ''' Each node's Release runs before its children are visited, and every level is cleared after
    ''' its children are done. The IsNot test stops the recursion when a node's Nodes is the very
    ''' collection being walked. A Nothing collection does nothing.
    ''' </summary>
    Friend Sub ParentTreeViewReleaseNodes(nodes As Object)
        If nodes Is Nothing Then Exit Sub
        For Each n As ITreeNodeEx In nodes
            n.Release()
            If n.Nodes IsNot Nothing Then
                If nodes IsNot n.Nodes Then
                    ParentTreeViewReleaseNodes(n.Nodes)
                End If
            End If
        Next
        If nodes IsNot Nothing Then nodes.Clear()
    End Sub


    ''' <summary>
    ''' The device is handled first so its node exists before its sensors are hung under it. The
    ''' sensor loop stops as soon as CancelDiscoverPending is set, leaving a partial tree.
    ''' </summary>
    Friend Sub UpatePresentationByDevice(dev As Device)
        UpatePresentationBySourceObject(dev)
        If dev IsNot Nothing AndAlso dev.Sensors IsNot Nothing Then
            For Each sen As Sensor In dev.Sensors
                UpatePresentationBySourceObject(sen)
                If Me.CancelDiscoverPending Then Exit For
            Next
        End If
    End Sub


    ''' <summary>
    ''' Makes sure the node for py and its ancestors exist. Parameter nodes are added only while py
    ''' is connected.
    ''' </summary>
    Friend Sub UpatePresentationBySourceObject(py As Py)
        If ToolDeviceListSettings.ShowOption = Settings.DeviceListShowOption.ShowOnlyMeasrableParameters Then
            Me.GetPyNode(py)
        Else
            Me.GetPyNode(py)
        End If

        If (py.IsConnected) Then


            ' Stays 1 (forward) unless a handler changes it. A handler may set -1 for reverse, and
            ' any other value throws. Example: with 4 headers, 1 visits 0,1,2,3 and -1 visits
            ' 3,2,1,0. With 0 headers, both ranges (0 to -1 step 1, -1 to 0 step -1) run no
            ' iteration.
            Dim scanningdirection As Integer = 1
            Me.Raise_Required_SupportedParameterScanningDirection(scanningdirection)
            Dim beg As Integer
            Dim last As Integer
            Select Case scanningdirection
                Case -1
                    beg = py.SupportedParameterHeaders.Length - 1
                    last = 0
                Case 1
                    beg = 0
                    last = py.SupportedParameterHeaders.Length - 1
                Case Else
                    Throw New ArgumentException()
            End Select
            ' Each header still passes the show-option filter in AddParameterNode. A pending
            ' cancel leaves the remaining headers unadded.
            For i1 As Integer = beg To last Step scanningdirection
                Dim pahd As ParameterHeader = py.SupportedParameterHeaders(i1)
                Me.AddParameterNode(pahd)
                If Me.CancelDiscoverPending Then Exit For
            Next


        End If

    End Sub


    ''' <summary>
    ''' The handler sets badd ByRef: True appends parameter nodes at the end of their parent's
    ''' children, False inserts them at index 0.
    ''' </summary>
    Public Event Required_AddOrInsert(ByRef badd As Boolean)
    Protected Sub Raise_Required_AddOrInsert(ByRef badd As Boolean)
        RaiseEvent Required_AddOrInsert(badd)
    End Sub

    Public Event Required_CanAddParameter(pahd As ParameterHeader)
    Protected Sub Raise_Required_CanAddParameter(pahd As ParameterHeader)
        RaiseEvent Required_CanAddParameter(pahd)
    End Sub
    ''' <summary>
    ''' Node-request events: the handler is expected to create the node and store it in _newnode.
    ''' The raising method reads it and resets _newnode to Nothing right away, so a handler that
    ''' stores nothing means no node is added.
    ''' </summary>
    Public Event Required_NewPortNodeRequired(e As SourceObjectEventArgs)
    Protected Sub Raise_Required_NewSensorNodeRequired(e As SourceObjectEventArgs)
        RaiseEvent Required_NewSensorNodeRequired(e)
    End Sub
    Public Event Required_NewSensorNodeRequired(e As SourceObjectEventArgs)
    Protected Sub Raise_Required_NewPortNodeRequired(e As SourceObjectEventArgs)
        RaiseEvent Required_NewPortNodeRequired(e)
    End Sub
    Public Event Required_NewDeviceNodeRequired(e As SourceObjectEventArgs)
    Protected Sub Raise_Required_NewDeviceNodeRequired(e As SourceObjectEventArgs)
        RaiseEvent Required_NewDeviceNodeRequired(e)
    End Sub
    Public Event Required_NewParameterNodeRequired(pahd As ParameterHeader)
    Protected Sub Raise_Required_NewParameterNodeRequired(pahd As ParameterHeader)
        RaiseEvent Required_NewParameterNodeRequired(pahd)
    End Sub
    ''' <summary>
    ''' Only -1 and 1 are accepted by UpatePresentationBySourceObject.
    ''' </summary>
    Public Event Required_SupportedParameterScanningDirection(ByRef direction As Integer)
    Protected Sub Raise_Required_SupportedParameterScanningDirection(ByRef direction As Integer)
        RaiseEvent Required_SupportedParameterScanningDirection(direction)
    End Sub


    Public Event Required_ExpandAll(e As EventArgs)
    ''' <summary>
    ''' Handlers always run on the owner's thread, because the call is marshalled there first.
    ''' Without a Parent, nothing is raised.
    ''' </summary>
    Protected Sub Raise_Required_ExpandAll(e As EventArgs)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(Sub(ea As Object) Raise_Required_ExpandAll(ea)), e)
        Else
            RaiseEvent Required_ExpandAll(e)
        End If
    End Sub


    Public Event Required_FocusLastAddedNode(node As ITreeNodeEx)
    ''' <summary>
    ''' Marshalled like Raise_Required_ExpandAll, so handlers may touch the node's tree directly.
    ''' </summary>
    Protected Sub Raise_Required_FocusLastAddedNode(node As ITreeNodeEx)
        If Parent Is Nothing Then Exit Sub
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(Sub(n As Object) Raise_Required_FocusLastAddedNode(n)), node)
        Else
            RaiseEvent Required_FocusLastAddedNode(node)
        End If
    End Sub


    ''' <summary>
    ''' Tree-to-collection direction of the selection sync.
    ''' </summary>
    Friend Sub _parent_SelectedItemChanged(sender As Object, e As EventArgs)
        ' The shared flag stops re-entry across all instances while the collection's selection
        ' is being set from the tree; a call it stops leaves both flags to the call that set them.
        If _parent_SelectedItemChanged_busy_shared Then Return
        Try
            ' Needs ParentTreeView to be a Control. Returning here still passes through Finally,
            ' which sets both flags to False.
            If Not CType(Me.ParentTreeView, Control).Visible Then Return
            If Me.LoadFromFileRunning Then
            ElseIf Me.DiscoverRunning Then
            End If

            ' The instance flag must be set before the collection is written. Otherwise
            ' _devices2_SelectedParameterChanged would react to the change it causes and write the
            ' selection back into the tree.
            _parent_SelectedItemChanged_busy_shared = True
            _paranet_SelectedItemChanged_busy = True

            If Me.PresentedDeviceCollection IsNot Nothing Then
                ' The source object is set before the parameter name, so the collection sees the
                ' owner before the parameter it belongs to.
                Me.PresentedDeviceCollection.SelectedSourceObject(False) = Me.ParentTreeView.SelectedSourceObject
                Me.PresentedDeviceCollection.SelectedParameterName = Me.ParentTreeView.SelectedParameter
            End If

        Catch ex As Exception
            ' Exceptions are reported and not rethrown; Finally still clears both flags.
            Me.HandleException(ex)
        Finally
            _parent_SelectedItemChanged_busy_shared = False
            _paranet_SelectedItemChanged_busy = False
        End Try
    End Sub


    ''' <summary>
    ''' Collection-to-tree direction. It handles both the parameter and the source-object change,
    ''' and ignores both while this instance is itself writing the collection's selection.
    ''' </summary>
    Private Sub _devices2_SelectedParameterChanged(sender As Object, e As EventArgs) Handles _devices2.SelectedParameterChanged, _devices2.SelectedSourceObjectChanged
        If _paranet_SelectedItemChanged_busy Then
        Else
            If Me.DiscoverRunning Then
            End If
            _devices2_SelectedParameterChanged_handler()
        End If
    End Sub


    ''' <summary>
    ''' Marshals itself onto the owner's thread. The selected header's node wins. If that header has
    ''' no node, for example because parameters are hidden by ShowOnlyDevicesAndSensors, the
    ''' selected device or sensor node is selected instead. If neither has a node, the tree
    ''' selection is cleared.
    ''' </summary>
    Friend Sub _devices2_SelectedParameterChanged_handler()
        If Parent Is Nothing Then Return


        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New ThreadStart(AddressOf _devices2_SelectedParameterChanged_handler))
        Else
            Dim Found As Boolean = False
            For Each obj In New Object() {PresentedDeviceCollection.SelectedParameterHeader, PresentedDeviceCollection.SelectedSourceObject(False)}
                Dim node As ITreeNodeEx = Me.FindNodeByObject(obj)
                If node IsNot Nothing Then
                    Found = True
                    Me.ParentTreeView.SelectedElementEx = node
                    Exit For
                End If
            Next

            If Not Found Then
                Me.ParentTreeView.SelectedElementEx = Nothing
            End If
        End If
    End Sub


    Public Overrides Property PresentedObject As Object
        <System.Diagnostics.DebuggerNonUserCode()>
        Get
            Return MyBase.PresentedObject
        End Get
        Set(value As Object)
            ' Assigning the WithEvents field moves the selection handlers from the previously
            ' presented collection to the new one.
            MyBase.PresentedObject = value
            _devices2 = PresentedDeviceCollection
        End Set
    End Property

    Friend WithEvents _devices2 As DeviceCollection


    Friend Sub New(parent As Control, settings As Settings.DeviceListSettings)
        MyBase.New(parent, settings)
    End Sub


    Friend Sub New(parent As Control, py As Py, settings As Settings.DeviceListSettings)
        MyBase.New(parent, py, settings)
    End Sub


    Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles Me.SourceObjectRaisingEvent
        If Parent Is Nothing Then Exit Sub

        If e.EventName = Enums.EventName.ReloadRequired Then
            CheckDeviceOrSensorPresentationValidation(e.e)
            Exit Sub
        End If

        ' Cases ending in Exit Sub do only their own work. UpdatePresentation, FileLoadBegin,
        ' DiscoverCompleted (once no discovery runs), DiscoverAborted and DiscoverSkipped fall
        ' through to the rebuild at the end.
        Select Case e.EventName

            Case Enums.EventName.FileSaveBegin
                ' The args are cast to FileSaveEventArgs to read Reason. Only preset-file saves
                ' release the nodes when the save begins, while every completed save releases
                ' them.
                If CType(CType(e.e, FileSaveBeginEventArgs), FileSaveEventArgs).Reason = FileSaveReason.PresetFile Then
                    ParentTreeViewReleaseNodes(False)
                End If
                Exit Sub

            Case Enums.EventName.FileSaveCompleted
                ParentTreeViewReleaseNodes(False)
                Exit Sub

            Case Enums.EventName.UpdatePresentation
                Select Case CType(e.e, UpdatePresentationEventArgs).Reason
                    ' A connection notification empties the tree before the rebuild below. Other
                    ' reasons rebuild onto the existing nodes.
                    Case UpdatePresentationReason.ConnectionNotification
                        ParentTreeViewReleaseNodes(False)
                End Select

            Case Enums.EventName.PySettingsChanged
                ParentTreeViewReleaseNodes(False)
                Exit Sub

            Case Enums.EventName.FileLoadBegin
                ' The nodes are released and the tree is then rebuilt by the fall-through, unless
                ' a discovery is running or pending.
                ParentTreeViewReleaseNodes(False)

            Case Enums.EventName.PropertiesRequired, Enums.EventName.PropertyRequiredBegin
                Exit Sub


            ' These events only refresh texts or add single parameter nodes; they never rebuild.
            Case Enums.EventName.FileLoadCompleted, Enums.EventName.Connected, Enums.EventName.ConnectFailed, Enums.EventName.ConnectingProgressed

                Dim label As String = CType(Me.ParentTreeView, Control).Name
                Select Case e.EventName
                    Case Enums.EventName.FileLoadCompleted
                        ' UpdateNodesText with an object redraws only nodes whose Object is that
                        ' instance, so each device and each of its sensors is refreshed
                        ' separately.
                        For Each dev As Device In Me.DeviceArray
                            UpdateNodesText(dev)
                            For Each sen As Sensor In dev.Sensors
                                UpdateNodesText(sen)
                            Next
                        Next
                    Case Enums.EventName.Connected
                        Dim ce As ConnectedEventArgs = CType(e.e, ConnectedEventArgs)
                        UpdateNodesText(ce.SourceObject)
                    Case Enums.EventName.ConnectFailed
                        Dim ce As ConnectFailedEventArgs = CType(e.e, ConnectFailedEventArgs)
                        UpdateNodesText(ce.SourceObject)
                    Case Enums.EventName.ConnectingProgressed
                        Dim cpe As ConnectingProgressedEventArgs = CType(e.e, ConnectingProgressedEventArgs)
                        ' While connecting, a parameter node is added as soon as its header
                        ' arrives. Progress reports without one change nothing.
                        If cpe.SupportedParameterData Is Nothing Then
                        Else
                            Me.AddParameterNode(cpe.SupportedParameterData)
                        End If
                End Select
                Exit Sub


            Case Enums.EventName.ParameterReadCompleted
                ' The flag set by a "label" write is consumed by the very next read completion,
                ' whatever its parameter. Example: writing "label" then reading "name" redraws the
                ' header and source object nodes; writing "label" then reading anything else just
                ' clears the flag.
                If _labelchanged Then
                    _labelchanged = False
                    Dim pe As ReadParameterCompletedEventArgs = CType(e.e, ReadParameterCompletedEventArgs)
                    If pe.ParameterName = "name" Then

                        UpdateNodesText(pe.ParameterHeader)
                        UpdateNodesText(pe.SourceObject)
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If


            Case Enums.EventName.ParameterValueChanged
                Dim e2 As ParameterValueChangedEventArgs = CType(e.e, ParameterValueChangedEventArgs)
                UpateNodePresentationAfterWrite(e2)
                ' Remembers whether this write was the label, for the ParameterReadCompleted case.
                _labelchanged = e2.ParameterName = "label"
                Exit Sub

            Case Enums.EventName.SelectedParameterNumberChanged
                Dim e2 As SelectedParameterNumberChangedEventArgs = CType(e.e, SelectedParameterNumberChangedEventArgs)
                Dim node As ITreeNodeEx = Me.FindNodeByObject(e2.ParameterData)
                If node IsNot Nothing Then
                    ' The check box mirrors the selection count: 0 unchecks, 1 or more checks. The
                    ' cast needs the node to be a TreeNode.
                    CType(node, System.Windows.Forms.TreeNode).Checked = (e2.ParameterData.SelectedNumber > 0)
                End If
                Exit Sub


            Case Enums.EventName.DiscoverBegin
                ' The discovery empties the collection first; its nodes go with it.
                ParentTreeViewReleaseNodes(False)
                Exit Sub

            Case Enums.EventName.DiscoverCompleted
                ' While the discovery still reports running, its completion does not rebuild yet.
                If DiscoverRunning Then Exit Sub

            Case Enums.EventName.DiscoverAborted, Enums.EventName.DiscoverSkipped

            Case Else
                ' Every other event is ignored.
                Exit Sub
        End Select

        ' While a discovery is asked for or fills the collection, the tree is rebuilt at its
        ' completion, not beside the discovery's thread (which empties the collection first).
        If DiscoverRunning OrElse DiscoverPending Then Exit Sub
        ' Rebuilds by adding missing nodes.
        Me.UpatePresentation()

    End Sub


#Region " Handling ParameterHeaders "


    ''' <summary>
    ''' GetPyNode first creates the owner's node, plus device and port nodes as needed, so the
    ''' parameter has a parent.
    ''' </summary>
    Friend Sub AddParameterNode(pahd As ParameterHeader)
        Dim n_sender As ITreeNodeEx 'node
        n_sender = CType(Me.GetPyNode(pahd.SourceObject), ITreeNodeEx)

        Dim n_pahd As ITreeNodeEx
        If n_sender IsNot Nothing Then

            Select Case pahd.ShortName
                Case "senadr", "devadr"
                ' These headers never get a node.
                Case "port", "devno", "senno", "devcnt", "sencnt2"
                    Exit Sub
                Case Else
                    ' ShowOnlyMeasrableParameters keeps only measurable headers,
                    ' ShowOnlyDevicesAndSensors keeps none, and any other option keeps all.
                    If ToolDeviceListSettings.ShowOption = Settings.DeviceListShowOption.ShowOnlyMeasrableParameters Then
                        If pahd.Measurable Then
                            _canaddparameter = True
                        Else
                            _canaddparameter = False
                        End If
                    ElseIf ToolDeviceListSettings.ShowOption = Settings.DeviceListShowOption.ShowOnlyDevicesAndSensors Then
                        _canaddparameter = False
                    Else
                        _canaddparameter = True
                    End If
            End Select

            If _canaddparameter Then
                ' Looks only among the owner node's children, so a header delivered both by
                ' ConnectingProgressed and by a rebuild gets a single node.
                n_pahd = Me.FindNodeByObject(n_sender.Nodes, pahd)
                If n_pahd Is Nothing Then
                    Raise_Required_NewParameterNodeRequired(pahd)
                    n_pahd = _newnode
                    _newnode = Nothing
                    If n_pahd IsNot Nothing Then
                        AddParameterNode(New ITreeNodeEx() {n_sender, n_pahd})
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the {parent, child} pair as an Object so it fits WaitCallback for marshalling. The
    ''' show option is checked again on the owner's thread.
    ''' </summary>
    Friend Sub AddParameterNode(nodes As Object)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(AddressOf AddParameterNode), nodes)
        Else
            If ToolDeviceListSettings.ShowOption = Settings.DeviceListShowOption.ShowOnlyDevicesAndSensors Then Exit Sub


            Dim badd As Boolean = False
            ' Asked on every insertion, so a handler can switch between appending and prepending.
            Raise_Required_AddOrInsert(badd)

            Dim parentnode As ITreeNodeEx = nodes(0)
            Dim node As ITreeNodeEx = nodes(1)

            If parentnode.Nodes.Contains(parentnode) Then
                Dim i As Integer = parentnode.Nodes.IndexOf(parentnode)
                parentnode.Nodes.Insert(i + 1, node)
            ElseIf badd Then
                parentnode.Nodes.Add(node)
            Else
                parentnode.Nodes.Insert(0, node)
            End If

            ' The parent's first child triggers an expand, so the new level becomes visible.
            If parentnode.Nodes.Count = 1 Then Me.Raise_Required_ExpandAll(EventArgs.Empty)

            Me.Raise_Required_FocusLastAddedNode(node)

        End If
    End Sub

#End Region
#Region " Sensor and Devices"

    ''' <summary>
    ''' Nothing gives Nothing, a device or sensor goes to its own lookup, and any other kind throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function GetPyNode(py As Py) As Object
        If py Is Nothing Then
            Return Nothing
        ElseIf py.IsDevice Then
            Return GetDeviceNodeByPy(py)
        ElseIf py.IsSensor Then
            Return GetSensorNodeByPy(py)
        End If
        Throw New DALDATOR.Devices.Exceptions.Exceptions.UnknownImplementedSourceObjectTypeException(py)

    End Function


    ''' <summary>
    ''' Searches the whole tree, so a sensor node is found under any device. On a miss the device
    ''' node is fetched or created first, and the new sensor node is appended under it. Returns
    ''' Nothing when the handler supplies no node.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function GetSensorNodeByPy(py As Py) As Object
        Dim n_sen As ITreeNodeEx = Me.FindNodeByObject(py)
        ' A sensor that a new discovery or a disposal took from its device meanwhile, on another
        ' thread, has no device left to hang a node on, and gets none.
        If n_sen Is Nothing AndAlso py.ToSensor.Device IsNot Nothing Then
            Raise_Required_NewSensorNodeRequired(New SourceObjectEventArgs(py))
            n_sen = _newnode
            _newnode = Nothing
            If n_sen IsNot Nothing Then

                Dim n_pdev As ITreeNodeEx
                n_pdev = GetDeviceNodeByPy(py)
                AddSenNode(New ITreeNodeEx() {n_pdev, n_sen})
            End If
        End If
        Return n_sen
    End Function


    ''' <summary>
    ''' The array is {device node, sensor node}. Sensors always go at the end of their device's
    ''' children, and every addition expands the tree.
    ''' </summary>
    Friend Sub AddSenNode(nodes As Object)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(AddressOf AddSenNode), nodes)
        Else
            nodes(0).Nodes.Add(nodes(1))
            Me.Raise_Required_ExpandAll(EventArgs.Empty)
        End If
    End Sub


    ''' <summary>
    ''' A sensor is resolved to its device. The creation event still carries the original py, so a
    ''' handler called while adding a sensor receives that sensor. The port node is fetched or
    ''' created before the device is attached.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function GetDeviceNodeByPy(py As Py) As ITreeNodeEx
        Dim dev As Device = Nothing
        If py Is Nothing Then
            Throw New NullReferenceException
        ElseIf py.IsSensor Then
            dev = py.ToSensor.Device
        ElseIf py.IsDevice Then
            dev = DirectCast(py, Device)
        Else
            Throw New DALDATOR.Devices.Exceptions.Exceptions.UnknownImplementedSourceObjectTypeException(py)
        End If


        Dim n_dev As ITreeNodeEx
        n_dev = FindNodeByObject(dev)
        If n_dev Is Nothing Then
            Raise_Required_NewDeviceNodeRequired(New SourceObjectEventArgs(py))
            n_dev = _newnode
            _newnode = Nothing
            If n_dev IsNot Nothing Then
                Dim port As ITreeNodeEx
                port = GetPortNodeByDev(dev)

                AddDevNode(New ITreeNodeEx() {port, n_dev})

            End If
        End If
        Return n_dev
    End Function


    ''' <summary>
    ''' A Nothing port node means SortByPort is off, so the device goes to the tree root, and only
    ''' if the root does not already hold it. Otherwise it is appended under the port node.
    ''' </summary>
    Friend Sub AddDevNode(nodes As Object)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(AddressOf AddDevNode), nodes)
        Else
            If nodes(0) Is Nothing Then

                If ParentTreeViewNodes Is Nothing Then Exit Sub

                If ParentTreeViewNodes IsNot nodes(1) Then

                    If ParentTreeViewNodes.Contains(nodes(1)) = False Then ParentTreeViewNodes.Add(nodes(1))

                End If

            Else

                nodes(0).Nodes.Add(nodes(1))

            End If

            Me.Raise_Required_ExpandAll(EventArgs.Empty)

        End If
    End Sub

    ''' <summary>
    ''' Searches the whole tree from its root.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function FindNodeByObject(obj As Object) As ITreeNodeEx
        Return FindNodeByObject(ParentTreeViewNodes, obj)
    End Function


    ''' <summary>
    ''' Settings are matched by PortName, and only against port nodes of this very collection,
    ''' without descending. Two devices whose separate Settings carry the same PortName therefore
    ''' share one root port node. Any other object is matched by reference in depth-first pre-order,
    ''' and the first hit wins.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function FindNodeByObject(nodes As Object, obj As Object) As ITreeNodeEx
        Dim foundnode As ITreeNodeEx
        For Each node As DeviceListPresentation.ITreeNodeEx In nodes
            foundnode = Nothing
            If TypeOf obj Is DALDATOR.Devices.Settings Then
                If node.IsPortNode Then
                    Dim set1 As DALDATOR.Devices.Settings = CType(obj, DALDATOR.Devices.Settings)
                    Dim set2 As DALDATOR.Devices.Settings = CType(node.Object, DALDATOR.Devices.Settings)

                    If set1.PortName = set2.PortName Then
                        foundnode = node
                    End If
                End If

            Else
                If node.Object Is obj Then
                    foundnode = node

                ElseIf nodes IsNot node.Nodes Then
                    foundnode = FindNodeByObject(node.Nodes, obj)
                End If
            End If

            If foundnode IsNot Nothing Then
                Return foundnode
            End If

        Next
        Return Nothing
    End Function

#End Region
#Region " Updating Text in Nodes"

    ''' <summary>
    ''' Walks the whole tree and passes thisobj to every node; UpdateNodeText decides which nodes
    ''' redraw.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Sub UpdateNodesText(Optional thisobj As Object = Nothing)

        For i1 As Integer = 0 To 1
            UpdateText(ParentTreeViewNodes, thisobj)
        Next

    End Sub


    ''' <summary>
    ''' Depth-first pre-order walk. A pending cancel stops the current level, and each enclosing
    ''' level stops after its current node.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Sub UpdateText(nodes As Object, Optional thisobj As Object = Nothing)
        If nodes Is Nothing Then Return
        For Each node As DeviceListPresentation.ITreeNodeEx In nodes
            Me.UpdateNodeText(node, thisobj)
            If nodes IsNot node.Nodes Then UpdateText(node.Nodes, thisobj)
            If Me.CancelDiscoverPending Then Exit For
        Next
    End Sub


    Private Delegate Sub UpdateNodeTextDelgate(node As ITreeNodeEx, thisobj As Object)
    ''' <summary>
    ''' Has its own two-argument delegate for Invoke. A Boolean thisobj sets every flag to that
    ''' value; Nothing or an object other than node.Object sets False; the node's own object sets
    ''' True. Only flagged nodes redraw, so UpdateNodesText(True) redraws all nodes, and calling it
    ''' with no argument redraws none and clears every flag.
    ''' </summary>
    Friend Sub UpdateNodeText(node As ITreeNodeEx, thisobj As Object)
        If Parent Is Nothing Then Exit Sub
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New UpdateNodeTextDelgate(AddressOf Me.UpdateNodeText), node, thisobj)
        Else
            If node Is Nothing Then
            ElseIf TypeOf thisobj Is Boolean Then
                node.UpdateTextRequired = CBool(thisobj)
            ElseIf thisobj Is Nothing Then
                node.UpdateTextRequired = False
            ElseIf thisobj Is node.Object Then
                node.UpdateTextRequired = True
            Else
                node.UpdateTextRequired = False
            End If
            If node IsNot Nothing AndAlso node.UpdateTextRequired Then node.UpdateText()

        End If
    End Sub

    ''' <summary>
    ''' A discovery starts only when the event asks for one, it is not yet handled and this
    ''' presentation is visible. DiscoverHandled carries DiscoverAsync's result back on the args.
    ''' </summary>
    Private Sub CheckDeviceOrSensorPresentationValidation(e As ReloadRequiredEventArgs)
        If Not e.DiscoverRequired Then Exit Sub
        If e.DiscoverHandled Then Exit Sub
        If Not Me.IsVisibleForDiscoverRun Then Exit Sub
        e.DiscoverHandled = Me.DiscoverAsync()
    End Sub


    Friend Delegate Sub FindDeviceOrSensorNodeByTextDelegate(nodes As Object, what_should_be_updated_string As String)
    ''' <summary>
    ''' Compares each device or sensor node's formatted port name, device address, baud rate and
    ''' sensor address with the given string. The match is left in _node, not returned. A
    ''' non-Nothing _node stops the search at every level, so the caller has to clear it first.
    ''' </summary>
    Friend Sub FindDeviceOrSensorNodeByText(nodes As Object, what_should_be_updated_string As String)

        If Parent Is Nothing Then Exit Sub
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New FindDeviceOrSensorNodeByTextDelegate(AddressOf Me.FindDeviceOrSensorNodeByText), nodes, what_should_be_updated_string)
        Else


            For Each node As DeviceListPresentation.ITreeNodeEx In nodes
                Dim str_node As String

                If node.IsDeviceNode OrElse node.IsSensorNode Then
                    str_node = DALDATOR.API.Str.Str.PySettingsToFormattedString(node.SourceObject.Settings.PortName,
                                         node.SourceObject.Settings.DeviceAddress,
                                         node.SourceObject.Settings.Baudrate,
                                         node.SourceObject.Settings.SensorAddress)
                    If what_should_be_updated_string = str_node Then
                        _node = node
                        Exit For
                    End If
                End If


                ' The recursion runs on the owner's thread already, so it does not marshal again.
                FindDeviceOrSensorNodeByText(node.Nodes, what_should_be_updated_string)

                If _node IsNot Nothing Then
                    Exit For
                End If


                If Me.CancelDiscoverPending Then Exit For
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shared across all instances, blocking re-entry from any tree while one sets a collection
    ''' selection.
    ''' </summary>
    Friend Shared _parent_SelectedItemChanged_busy_shared As Boolean
    ''' <summary>
    ''' Per instance; read by _devices2_SelectedParameterChanged to skip echoes.
    ''' </summary>
    Friend _paranet_SelectedItemChanged_busy As Boolean
    ''' <summary>
    ''' Set by a "label" write and cleared by the next read completion.
    ''' </summary>
    Private _labelchanged As Boolean
    ''' <summary>
    ''' Kept by ParentTreeViewReleaseNodes(True); restored once, then cleared, by
    ''' UpdateAllNodesSelectedNumber.
    ''' </summary>
    Private _selectedelementex_before_nodes_release As ITreeNodeEx


#Region " Menu Items "


    Partial Interface ITreeView 'not really an interface, used for overhiding methods only
        Sub ExpandAll()
        Sub CollapseAll()
        Sub CheckAll()
        Sub UncheckAll()
        ''' <summary>
        ''' Typed Object, so callers iterate it with For Each and call Add, Insert, Contains and
        ''' Clear late-bound.
        ''' </summary>
        ReadOnly Property Nodes As Object
        ReadOnly Property SelectedSourceObject As Py
        ReadOnly Property SelectedParameter As String

        ReadOnly Property ExpandAllRequired As Boolean
        ReadOnly Property ExpandAllSupported As Boolean
        ReadOnly Property CheckAllRequired As Boolean
        ReadOnly Property CheckAllSupported As Boolean
        ''' <summary>
        ''' Written by both directions of the selection sync and by the save and restore around node
        ''' release.
        ''' </summary>
        Property SelectedElementEx As ITreeNodeEx

    End Interface


    Partial Interface ITreeNodeEx 'not really an interface, used for overhiding methods only
        Sub Release()
        Sub UpdateText()
        ReadOnly Property Text As String
        ''' <summary>
        ''' The device, sensor, parameter header or port Settings the node stands for;
        ''' FindNodeByObject compares it by reference.
        ''' </summary>
        ReadOnly Property [Object] As Object
        ReadOnly Property Nodes As Object
        ''' <summary>
        ''' Set by UpdateNodeText before it decides whether to call UpdateText.
        ''' </summary>
        Property UpdateTextRequired As Boolean
        ReadOnly Property IsPortNode As Boolean
        ReadOnly Property IsDeviceNode As Boolean
        ReadOnly Property IsSensorNode As Boolean
        ReadOnly Property SourceObject As Py
    End Interface


    ''' <summary>
    ''' Result of the show-option filter in AddParameterNode, kept between calls.
    ''' </summary>
    Friend _canaddparameter As Boolean

    ''' <summary>
    ''' Does nothing during a discovery or for menu-item settings.
    ''' </summary>
    Friend Sub UpatePresentationFromMenuItem(e As Settings.DevicePresentationSettingChangedEventArgs)

        If Me.DiscoverRunning Then Exit Sub
        If e.IsMenuItemSetting = False Then
            Select Case e.SettingName
                Case Settings.SettingName.ListShowNodeToolTips
                ' Toggling check boxes sets _frommenuitem so UpdateAllNodesSelectedNumber
                ' re-checks the selected parameters, then expands the tree.
                Case Settings.SettingName.ListCheckBoxes
                    If TypeOf Parent Is TreeView Then
                        CType(Parent, TreeView).CheckBoxes = CBool(e.SettingValue)
                        _frommenuitem = True
                        UpdateAllNodesSelectedNumber()
                        ParentTreeView.ExpandAll()


                    End If
                ' Sorting and filtering change the tree's structure, so the nodes are released
                ' with the selection kept. The rebuild is queued on the thread pool, and its node
                ' additions marshal back through Invoke. Its final UpdateAllNodesSelectedNumber
                ' restores checks and selection.
                Case Settings.SettingName.ListSortByPort, Settings.SettingName.ListShowOption
                    _frommenuitem = True

                    ParentTreeViewReleaseNodes(True)
                    Threading.ThreadPool.QueueUserWorkItem(Sub() Me.UpatePresentation())


            End Select
        End If


    End Sub

    ''' <summary>
    ''' Acts only after a menu change set the shared _frommenuitem and clears it, so one call by any
    ''' instance consumes it. Check marks are restored only when check boxes are on.
    ''' </summary>
    Friend Sub UpdateAllNodesSelectedNumber()
        If Parent Is Nothing Then Exit Sub
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            Try 'May be disposed.
                owner.Invoke(New ThreadStart(AddressOf UpdateAllNodesSelectedNumber))
            Catch ex As Exception

            End Try
        Else
            If _frommenuitem = False Then
            Else
                _frommenuitem = False
                If PresentedSourceObject IsNot Nothing Then
                    If Me.ToolDeviceListSettings.CheckBoxes Then
                        ' Each header starts a fresh search with found False, and each search
                        ' stops at its first matching node.
                        For Each pahd As ParameterHeader In SelectedParameters
                            UpdateNodeSelctionNumber(Me.ParentTreeView.Nodes, pahd, False)
                        Next
                    End If
                End If
                If _selectedelementex_before_nodes_release IsNot Nothing Then
                    ParentTreeView.SelectedElementEx = _selectedelementex_before_nodes_release
                    _selectedelementex_before_nodes_release = Nothing
                End If
            End If
        End If
    End Sub


    Friend _direction As Integer

    ''' <summary>
    ''' found is ByRef, so a match deep in one branch stops the sibling loops of every enclosing
    ''' level.
    ''' </summary>
    Friend Sub UpdateNodeSelctionNumber(nodes As Object, pahd As ParameterHeader, ByRef found As Boolean)

        If found Then Exit Sub
        For Each node As ITreeNodeEx In nodes
            If found Then Exit Sub
            If Me.UpdateNodeSelctionNumber(node, pahd) Then
                found = True
                Exit Sub
            End If
            UpdateNodeSelctionNumber(node.Nodes, pahd, found)
        Next
    End Sub


    ''' <summary>
    ''' Returns a Boolean as Object. A match is reported even when the node is not a TreeNode, but
    ''' only a TreeNode is checked and redrawn.
    ''' </summary>
    Friend Function UpdateNodeSelctionNumber(node As ITreeNodeEx, pahd As ParameterHeader) As Object
        If node.Object Is pahd Then
            If TypeOf node Is System.Windows.Forms.TreeNode Then

                CType(node, TreeNode).Checked = True
                node.UpdateText()
            End If
            Return True
        End If
        Return False
    End Function



#End Region

#Region " Port Nodes"

    ''' <summary>
    ''' Hand-off slot between the Required_New*NodeRequired handlers and the method that raised
    ''' them; it is emptied right after each read.
    ''' </summary>
    Friend _newnode As ITreeNodeEx
    ''' <summary>
    ''' Result slot of FindDeviceOrSensorNodeByText.
    ''' </summary>
    Friend _node As ITreeNodeEx
    ''' <summary>
    ''' Nothing while SortByPort is off, which sends devices to the root. Otherwise the root port
    ''' node with the device's PortName is reused, or a new one is requested and added.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend Function GetPortNodeByDev(dev As Device) As Object
        If Not ToolDeviceListSettings.SortByPort Then Return Nothing
        Dim port As ITreeNodeEx
        port = FindNodeByObject(dev.Settings)
        If port Is Nothing Then
            Raise_Required_NewPortNodeRequired(New SourceObjectEventArgs(dev))
            port = _newnode
            _newnode = Nothing
            If port IsNot Nothing Then
                AddPortNode(New ITreeNodeEx() {port})
            End If
        End If
        Return port
    End Function

    ''' <summary>
    ''' The array holds only the port node, which is always appended at the tree root, where
    ''' FindNodeByObject looks for ports.
    ''' </summary>
    Friend Sub AddPortNode(nodes As Object)
        If Parent Is Nothing Then Return
        Dim owner As Control = Invoker(Parent)
        If owner?.InvokeRequired Then
            owner.Invoke(New WaitCallback(AddressOf AddPortNode), nodes)
        Else
            ParentTreeView.Nodes.Add(nodes(0))
            Me.Raise_Required_ExpandAll(EventArgs.Empty)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Shared, so a menu change on one instance is seen by every instance's
    ''' UpdateAllNodesSelectedNumber.
    ''' </summary>
    Friend Shared _frommenuitem As Boolean
End Class
End Namespace
