' Shows the progress of parameter save, load, print and delete runs as a three-level tree of file
' nodes, device nodes and parameter nodes, and passes settings and presentation events through to
' the device presentation. Run events reach the control through the presentation's
' SourceObjectRaisingEvent. The handler moves to the UI thread and then uses the begin, progress
' and completed flags to add nodes and advance counters shared between calls. A context menu and
' the bExpandTheList setting expand or collapse the tree. When that setting changes, the change
' comes back through the control's own PresentationSettingChanged event.
Imports System.ComponentModel
Imports System.IO
Imports DALDATOR.Devices
Imports DALDATOR.API
Imports DALDATOR.Devices.API
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings
Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Devices.Forms

    <ToolboxBitmap(GetType(RichTextBox))> Partial Public Class DevicePyrTreeView
        Inherits TreeView
        Implements IDeviceDesignModeProperty
        Implements IDevicePresentationTool
        Implements IDevicePresentationToolSettings(Of DevicePyrSettings)

#Region " Dummy-Implementation "

        Protected Overridable ReadOnly Property ToControl As Control
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Passes the control's own DesignMode to the presentation's default member and returns
        ''' what that member decides.
        ''' </summary>
        Protected ReadOnly Property Desgnermode As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                Return Presentation(DesignMode)
            End Get
        End Property

#End Region

#Region " Implementation of IDevicePresentationToolSettings "

        ' Specific settings that can be used globally
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
            Get
                ' Returns the same object as Settings, typed as the base settings class, so it is
                ' Nothing in the same cases.
                Return Me.Settings
            End Get
        End Property

        ' Specialized access if necessary
        Public Overridable Property Settings As DevicePyrSettings Implements IDevicePresentationToolSettings(Of DevicePyrSettings).Settings
            Get
                ' Returns Nothing when there is no presentation or when its ToolSettings holds
                ' another settings type, so callers must check for Nothing before use.
                If Presentation Is Nothing Then
                    Return Nothing
                ElseIf Not TypeOf Presentation.ToolSettings Is DevicePyrSettings Then
                    Return Nothing
                Else
                    Return CType(Presentation.ToolSettings, DevicePyrSettings)
                End If
            End Get
            Set(ByVal value As DevicePyrSettings)
                ' Set specific settings
                If Not Presentation Is Nothing Then
                    ' Compares references, so assigning the object that is already set raises no
                    ' event; with no presentation the setter does nothing.
                    If Not Presentation.ToolSettings Is value Then
                        Presentation.ToolSettings = value
                        RaisePresentationSettingsChanged()
                    End If
                End If
            End Set
        End Property

#End Region

#Region " Implementation of IDevicePresentationTool "

#Region " Presentation Aspect "

        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(ByVal value As DevicePresentation)
                ' Assigning the WithEvents field moves the Handles bindings from the old
                ' presentation to the new one. The presentation's own change is raised before this
                ' control's, so listeners to the control see a presentation that has already
                ' announced itself.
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
        ''' Source of the SourceObjectRaisingEvent, ToolSettingChanged, SetVisible and
        ''' __sourceobjectraisingEvent handlers in this class.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation

        Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
            Get
                If Not Presentation Is Nothing Then
                    Return Presentation.PresentedObject
                End If
                Return Nothing
            End Get
            Set(ByVal value As Object)
                ' Without a presentation the value is dropped and the getter keeps returning
                ' Nothing; the event fires only when the reference actually changes.
                If Not Presentation Is Nothing Then
                    If Presentation.PresentedObject IsNot value Then
                        Presentation.PresentedObject = value
                        RaisePresentedObjectChanged()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid and from designer serialization; reading and writing go
        ''' straight to the base control.
        ''' </summary>
        <Browsable(False)> _
        <EditorBrowsable(EditorBrowsableState.Never)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Shadows Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        Protected Overridable Sub _presentation__sourceobjectraisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            ' Re-raises the presentation's event with this control as sender.
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub

        Public Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentationChanged

        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged


#End Region

#Region " Setting Aspect "

        ''' <summary>
        ''' Forwards single-setting changes. This class also handles its own
        ''' PresentationSettingChanged event, so a bExpandTheList change reaches the expand and
        ''' collapse logic through this path.
        ''' </summary>
        Private Sub _presentation_ToolSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            RaisePresentationSettingChanged(e)
        End Sub

        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub

        Public Event PresentationSettingChanged As IDevicePresentationTool.PresentationSettingChangedEventHandler Implements IDevicePresentationTool.PresentationSettingChanged

        ''' <summary>
        ''' Raised by the Settings setter when the whole settings object is replaced, not when one
        ''' value inside it changes.
        ''' </summary>
        Public Overridable Sub RaisePresentationSettingsChanged()
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub

        Public Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged

#End Region

#End Region

#Region " Hidden Presentation Control "

        ''' <summary>
        ''' Menu built in ctr; its two items share one click handler, which tells them apart by
        ''' reference.
        ''' </summary>
        Private WithEvents _menu As ContextMenuStrip
        Private WithEvents _menu_expand As ToolStripMenuItem
        Private WithEvents _menu_collapse As ToolStripMenuItem
#End Region

        Public Sub New()
            ' Delegates with no presented object, so the presentation starts empty.
            MyClass.New(Nothing)
        End Sub

        Public Sub New(ByVal presenobj As Object)
            MyBase.New()

            ' The presentation and its settings are created before ctr runs, so Settings is
            ' already usable when the menu and its handlers are wired.
            Presentation = New DevicePresentation(Me, CType(presenobj, Py), New DevicePyrSettings())

            ctr()
        End Sub

        ''' <summary>
        ''' Always reports visible, as the string "True".
        ''' </summary>
        ''' <summary>
        ''' The node images in the order of img, and the expand/collapse context menu.
        ''' </summary>
        Private Sub ctr()
            ' The bitmaps are added in the same order as the img enum (ok16, err16, wait16,
            ' delete16, print16), so an img value can be used directly as an image index. A
            ' missing resource is replaced with a blank 16x16 bitmap so the later indices do not
            ' shift.
            ImageList = New ImageList()
            For Each bmp In {API.Resources22.ok16, API.Resources22.err16, API.Resources22.Wait16x16, API.Resources22.del16, API.Resources22.print16}
                ImageList.Images.Add(If(bmp, New Bitmap(16, 16)))
            Next
            _menu = New ContextMenuStrip()
            _menu_expand = New ToolStripMenuItem("Expand", Nothing, AddressOf _menu_Click)
            _menu_collapse = New ToolStripMenuItem("Collapse", Nothing, AddressOf _menu_Click)
            _menu.Items.AddRange({_menu_expand, _menu_collapse})
            ContextMenuStrip = _menu
        End Sub

        ''' <summary>
        ''' Answers through the ByRef argument, which the raiser of SetVisible reads back after the
        ''' event.
        ''' </summary>
        Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As EventArgs) Handles _presentation.SetVisible
            value = CStr(True)
        End Sub

        ''' <summary>
        ''' Only changes the setting; the tree itself is expanded or collapsed later by the
        ''' setting-changed handler. Any exception, for example when Settings is Nothing, goes to
        ''' the presentation's exception handling instead of escaping the menu.
        ''' </summary>
        Private Sub _menu_Click(sender As Object, e As EventArgs)
            Try
                If sender Is _menu_expand Then
                    Settings.bExpandTheList = True
                ElseIf sender Is _menu_collapse Then
                    Settings.bExpandTheList = False
                End If
            Catch ex As Exception
                Presentation.HandleException(ex)
            End Try
        End Sub

        Private Sub _menu_Opening(sender As Object, e As CancelEventArgs) Handles _menu.Opening

            ' clear if necessary
            If Nodes.Count = 0 OrElse Nodes(_ifil0).Nodes.Count = 0 Then
                _menu_expand.Enabled = False
                _menu_collapse.Enabled = False
                Return
            End If
            _menu_expand.Enabled = expand_required
            _menu_collapse.Enabled = collapse_required

        End Sub

        ' Recursive routine for expand_required
        Private ReadOnly Property expand_required() As Boolean
            Get
                ' The flag starts False and the recursive scan only ever sets it to True.
                Dim bexpand As Boolean
                get_menu_expand_required(Nodes, bexpand)
                Return bexpand
            End Get
        End Property

        ' Recursive routine for collapse_required
        Private ReadOnly Property collapse_required() As Boolean
            Get
                Dim bcollapse As Boolean
                ' Scans only the device level below the first root node; the root nodes themselves
                ' are not checked.
                get_menu_collapse_required(Nodes(_ifil0).Nodes, bcollapse)
                Return bcollapse
            End Get
        End Property

        ''' <summary>
        ''' Sets the flag as soon as any node that has children is found collapsed. Only expanded
        ''' nodes are searched deeper, because the children of a collapsed node are already hidden.
        ''' For example, a file node that is expanded with one device node collapsed yields True.
        ''' </summary>
        Private Sub get_menu_expand_required(ByVal nodes As TreeNodeCollection, ByRef expand_required As Boolean)
            If expand_required Then Return
            For Each node As TreeNode In nodes
                If node.Nodes.Count <> 0 Then
                    If Not node.IsExpanded Then
                        expand_required = True
                        Return
                    Else
                        get_menu_expand_required(node.Nodes, expand_required)
                        If expand_required Then
                            Return
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Mirror of the expand scan: any node with children that is expanded sets the flag.
        ''' Collapsed nodes are searched deeper, so an expanded grandchild under a collapsed parent
        ''' also counts.
        ''' </summary>
        Private Sub get_menu_collapse_required(ByVal nodes As TreeNodeCollection, ByRef collapse_required As Boolean)
            If collapse_required Then Return
            For Each node As TreeNode In nodes
                If node.Nodes.Count <> 0 Then
                    If node.IsExpanded Then ' first item always between 2 device nodes, so there is no item which cannot be expanded
                        collapse_required = True
                        Return
                    Else
                        get_menu_collapse_required(node.Nodes, collapse_required)
                        If collapse_required Then
                            Return
                        End If
                    End If
                End If
            Next
        End Sub

#Region " ExpandTheList "
        Private Sub DevicePyrTreeView_PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles Me.PresentationSettingChanged
            ' Reacts only to the bExpandTheList setting and ignores all other setting names. The
            ' tree is only touched when it has nodes, but ExpandTheListValueChanged is raised
            ' either way so listeners stay in step with the setting.
            If e.SettingName = SettingName.bExpandTheList Then
                If Nodes.Count > 0 Then
                    Select Case e.SettingValue
                        Case True : ExpandAll()
                        Case False : CollapseAll()
                    End Select
                End If
                RaiseEvent ExpandTheListValueChanged(Me, EventArgs.Empty)
            End If
        End Sub

        ''' <summary>
        ''' Hides the inner levels but keeps each file node open: every device node is collapsed and
        ''' every root is expanded, so devices stay listed while their parameters are hidden. Nodes
        ''' below the device level keep their own expanded state.
        ''' </summary>
        Public Overloads Sub CollapseAll()
            For Each node As TreeNode In Nodes
                For Each node2 As TreeNode In node.Nodes
                    node2.Collapse()
                Next
                node.Expand()
            Next
        End Sub

        Public Event ExpandTheListValueChanged(ByVal sender As Object, ByVal e As EventArgs)
#End Region

        Private Sub DevicePyrTreeView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
            ' Clears the tree when the control is disposed.
            Nodes.Clear()
        End Sub

        Private Sub DevicePyrTreeView_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        End Sub

#Region " Save load "
        ''' <summary>
        ''' Index of the root node that the context-menu checks look at; it stays 0.
        ''' </summary>
        Private _ifil0 As Integer = 0
        Private _devno As Integer = -1
        ''' <summary>
        ''' Index of the current file node; -1 means no run is active, so the next begin event
        ''' starts a new file node.
        ''' </summary>
        Private _ifil As Integer = -1
        Private _idev As Integer   ' index of recent device or files for TreeNodeCollection
        Private _ipar As Integer   ' index of parameter for TreeNodeCollection
        ''' <summary>
        ''' The _dev counters are totals for the current device node and the _fil counters for the
        ''' current file node. Each pair is shown in that node's summary text when it completes.
        ''' </summary>
        Private _errcnt_dev As Integer
        Private _errcnt_fil As Integer
        Private __paramstreamcounter_dev As Integer
        Private __paramstreamcounter_fil As Integer
        Private __paramcounter_dev As Integer
        Private __paramcounter_fil As Integer

        Protected Overridable Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            ' Events can come from other threads, so the call is sent back through Invoke onto the
            ' UI thread. Before the window handle exists the event is dropped.
            If Me.InvokeRequired Then
                If Me.IsHandleCreated Then Me.Invoke(New Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), e)
                Return
            End If

            Me.Enabled = True
            Select Case e.EventName
                Case Enums.EventName.PyrSaveLoad
                    With CType(e.e, PyrSaveLoadEventArgs)
                        ' Marks the result code as handled before any branch runs, including the
                        ' branches that return early.
                        .HresultHandled = True ' to secure the else part of test in API (setting hresult from API)
                        Presentation.UseWaitCursor = .epyr.brunning
                        If .epyr.bmsgbox Then
                            ' If the user has ticked "don't show again", no dialog appears and
                            ' bContinue keeps whatever value the sender gave it.
                            If Me.Settings.bDontShowMsgBoxAgain Then Return
                            Dim smsgbox As String = .epyr.emsgbox.msg.Replace("'", """")
                            ' Defaults to continuing. Only a No answer, or Cancel on an
                            ' information box, turns it off. A message that is neither a question
                            ' nor information shows nothing and keeps this default.
                            .epyr.bContinue = True
                            Dim ret As DialogResult
                            If .epyr.emsgbox.bquestion Then
                                ret = CheckMessageBox.Show(smsgbox, Me.Settings.bDontShowMsgBoxAgain, "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If ret = DialogResult.Yes Then
                                    Return 'Continue
                                Else
                                    .epyr.bContinue = False
                                End If
                            ElseIf .epyr.emsgbox.binformation Then
                                ret = CheckMessageBox.Show(smsgbox, Me.Settings.bDontShowMsgBoxAgain, "Information", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                If ret <> DialogResult.Cancel Then
                                    Return 'Continue
                                Else
                                    .epyr.bContinue = False
                                    .Cancel = True
                                End If
                            End If
                        ElseIf .epyr.bbegin Then
                            ' A new file node is started when the device changed, when the
                            ' presented object is a sensor source, or when no file is active.
                            ' Starting a new file node resets all per-device and per-file
                            ' counters.
                            If .epyr.bdevchanged _
                                Or (Presentation.PresentedObjectIsPy AndAlso Presentation.PresentedSourceObject.IsSensor) _
                                OrElse _ifil = -1 Then
                                _ifil += 1
                                _idev = -1
                                _ipar = -1
                                _errcnt_dev = 0
                                _errcnt_fil = 0
                                __paramstreamcounter_dev = 0
                                __paramstreamcounter_fil = 0
                                __paramcounter_dev = 0
                                __paramcounter_fil = 0
                                ' Only the first file of a run clears the tree. For example, _ifil
                                ' goes from -1 to 0 and clears, and a second file in the same run
                                ' goes to 1 and is appended. Because completion sets _ifil back to
                                ' -1, each new run replaces the previous tree.
                                If _ifil = 0 Then Nodes.Clear()
                                Nodes.Add(New TreeNode(Path.GetFileName(.epyr.mainfile), img.wait16, img.wait16))
                                setTagByText(Nodes(_ifil))
                                Nodes(_ifil).ToolTipText = .epyr.mainfile
                            End If
                            ' Each begin event adds one device node under the current file and
                            ' restarts parameter numbering for it.
                            _idev += 1
                            _ipar = -1
                            Nodes(_ifil).Nodes.Add(New TreeNode(.Name, img.wait16, img.wait16))
                            setTagByText(Nodes(_ifil).Nodes(_idev))
                            ' Tooltip shows "(device number, sensor number): name".
                            Nodes(_ifil).Nodes(_idev).ToolTipText = String.Format("({1}, {2}): {0}", .Name, .epyr.devno, .epyr.senno)
                            Nodes(_ifil).Expand()
                        ElseIf _ifil > -1 Then
                            If .epyr.bcompleted Then
                                ' Finishes the device node: its icon and colour come from the
                                ' device error count, and its text becomes "name  (summary)". The
                                ' device counters are then reset for the next device in the same
                                ' file.
                                setNodeImag(Nodes(_ifil).Nodes(_idev), _errcnt_dev, e.e)
                                setNodeText(Nodes(_ifil).Nodes(_idev), e.e, __paramcounter_dev, __paramstreamcounter_dev, _errcnt_dev)
                                _errcnt_dev = 0
                                __paramcounter_dev = 0
                                __paramstreamcounter_dev = 0
                                ' The file node is finished when the whole run or the current
                                ' device stops. Its counters are not reset here but on the next
                                ' file start.
                                If Not .epyr.brunning OrElse Not .epyr.devrunning Then
                                    setNodeImag(Nodes(_ifil), _errcnt_fil, e.e)
                                    setNodeText(Nodes(_ifil), e.e, __paramcounter_fil, __paramstreamcounter_fil, _errcnt_fil)
                                End If
                                If Not .epyr.brunning Then
                                    _ifil = -1
                                    Return
                                ElseIf .epyr.devrunning AndAlso Presentation.PresentedObjectIsPy Then
                                    ' The double negations mean equality. When the presented
                                    ' source's device and sensor numbers match the event's, the
                                    ' file is closed so that the next begin opens a fresh file
                                    ' node.
                                    If Not Presentation.PresentedSourceObject.DeviceNumber <> .epyr.devno Then
                                        If Not Presentation.PresentedSourceObject.SensorNumber <> .epyr.senno Then
                                            _ifil = -1
                                            Return
                                        End If
                                    End If
                                End If
                            ElseIf .epyr.bprogressed Then
                                ' The parameter line starts as "name=value", for example "Gain=5".
                                Dim ParamDescriptionCurvalue As String = String.Format("{0}={1}", .epyr.eprogressed.paramname, .epyr.eprogressed.paramcurvalue)
                                Dim iconind As Integer
                                Dim forec As Drawing.Color
                                Dim backc As Drawing.Color
                                If .epyr.hresult = 0 Then
                                    ' Uses the default indexer PyrNodeImageIndex with an error
                                    ' count of 0, so the icon depends only on which operation is
                                    ' running.
                                    iconind = Me(0, e.e, .epyr.eprogressed.bstreamed)
                                    forec = Me.PyrNodeForeColor(0, e.e, .epyr.eprogressed.bstreamed)
                                    backc = Me.PyrNodeBackColor(0, e.e, .epyr.eprogressed.bstreamed)
                                    ' Load, print and delete count every successful parameter.
                                    ' Save is counted only through the streamed counter below,
                                    ' which PyrNodeText reports as "saved".
                                    If .epyr.bload OrElse .epyr.bprint OrElse .epyr.bdelete Then
                                        __paramcounter_dev += 1
                                        __paramcounter_fil += 1
                                    End If
                                    If .epyr.eprogressed.bstreamed Then
                                        __paramstreamcounter_dev += 1
                                        __paramstreamcounter_fil += 1
                                        forec = Me.PyrNodeForeColor(0, e.e, .epyr.eprogressed.bstreamed)
                                        backc = Me.PyrNodeBackColor(0, e.e, .epyr.eprogressed.bstreamed)
                                        ' For a load, a streamed parameter is reported as changed
                                        ' and its old value is appended, for example "Gain=5
                                        ' (old=3)".
                                        If .epyr.bload Then
                                            ParamDescriptionCurvalue &= String.Format(" (old={0})", .epyr.eprogressed.paramoldvalue)
                                        End If
                                    ElseIf .epyr.bsave Then
                                        ' A successful save of a parameter that was not streamed
                                        ' adds no node.
                                        Return
                                    End If
                                Else
                                    If .epyr.bsave Then
                                        If Not .epyr.eprogressed.bstreamed Then
                                            ' Save errors "n.s." and "r.o." (compared
                                            ' case-insensitively) on parameters that were not
                                            ' streamed are ignored completely: no node is added
                                            ' and no error is counted.
                                            Select Case .epyr.ErrorMessage.ToLower
                                                Case "n.s.", "r.o."
                                                    Return
                                            End Select
                                        End If
                                    End If
                                    _errcnt_dev += 1
                                    _errcnt_fil += 1

                                    ' The file error count is at least 1 here, so these getters
                                    ' take their error branch: red text, the err16 icon and the
                                    ' normal background.
                                    backc = Me.PyrNodeBackColor(_errcnt_fil, e.e)
                                    forec = Me.PyrNodeForeColor(_errcnt_fil, e.e)
                                    iconind = Me(_errcnt_fil, e.e)
                                    ' The error is appended only when it differs from the value
                                    ' text, ignoring case. If name and value are both empty, the
                                    ' line "=" is replaced by the error alone. For example,
                                    ' "Gain=5" with "timeout" becomes "Gain=5 (timeout)".
                                    If String.Compare(.epyr.ErrorMessage, .epyr.eprogressed.paramcurvalue, True) <> 0 Then
                                        If ParamDescriptionCurvalue = "=" Then
                                            ParamDescriptionCurvalue = String.Format("{0}", .epyr.ErrorMessage)
                                        Else
                                            ParamDescriptionCurvalue &= String.Format(" ({0})", .epyr.ErrorMessage)
                                        End If
                                    End If
                                End If

                                ' _ipar always indexes the node that is added next, so it must be
                                ' advanced before the Add call that follows.
                                _ipar += 1
                                Nodes(_ifil).Nodes(_idev).Nodes.Add(New TreeNode(ParamDescriptionCurvalue, iconind, iconind))
                                Nodes(_ifil).Nodes(_idev).Nodes(_ipar).ForeColor = forec
                                Nodes(_ifil).Nodes(_idev).Nodes(_ipar).BackColor = backc
                                ' The parameter's background is copied to its device and file
                                ' nodes, so those parents show the colour of the most recently
                                ' added parameter.
                                Nodes(_ifil).Nodes(_idev).BackColor = backc
                                Nodes(_ifil).BackColor = backc
                                ' Tooltip shows "number) name - description".
                                Nodes(_ifil).Nodes(_idev).Nodes(_ipar).ToolTipText = String.Format("{2}) {0} - {1}", .Name, ParamDescriptionCurvalue, .epyr.eprogressed.paramnumber)
                                ' When list expansion is on, the device node is opened once and
                                ' each new parameter is scrolled into view, so the view follows
                                ' the progress.
                                If Me.Settings.bExpandTheList Then
                                    If Not Nodes(_ifil).Nodes(_idev).IsExpanded Then
                                        Nodes(_ifil).Nodes(_idev).Expand()
                                        Nodes(_ifil).Nodes(_idev).EnsureVisible()
                                    End If
                                    Nodes(_ifil).Nodes(_idev).Nodes(_ipar).EnsureVisible()
                                End If
                            End If
                        End If
                    End With
            End Select

        End Sub

        Private Sub setNodeText(node As TreeNode, epyr As PyrSaveLoadEventArgs, paramcounter As Integer, streamcounter As Integer, errcounter As Integer)
            ' The Tag keeps the plain name that setTagByText stored, so the summary replaces the "
            ' ..." suffix. For example, "file.pyr" becomes "file.pyr  (3 saved, 1 error)".
            node.Text = String.Format("{0}  ({1})", node.Tag, PyrNodeText(epyr, paramcounter, streamcounter, errcounter))
        End Sub
        Private Sub setNodeImag(node As TreeNode, errcnt As Integer, epyr As PyrSaveLoadEventArgs)
            node.ForeColor = PyrNodeForeColor(errcnt, epyr)
            node.ImageIndex = Me(errcnt, epyr)
            ' The selected image is kept the same so the icon does not change when the node is
            ' selected.
            node.SelectedImageIndex = node.ImageIndex
        End Sub
        Private Sub setTagByText(node As TreeNode)
            ' Saves the plain name before marking the node as in progress with " ...", for example
            ' "Dev1" becomes "Dev1 ...".
            node.Tag = node.Text
            node.Text = String.Format("{0} ...", node.Text)
        End Sub

        ''' <summary>
        ''' Default member, reached as Me(errcnt, epyr). Errors take precedence over the operation
        ''' flags, and the first matching flag wins. With no flag set, the getter returns the enum's
        ''' default value 0, which is ok16.
        ''' </summary>
        Default Friend ReadOnly Property PyrNodeImageIndex(ByVal errcnt As Integer, ByVal epyr As PyrSaveLoadEventArgs, Optional ByVal bparamchanged As Boolean = False) As img
            Get
                If errcnt > 0 Then
                    Return img.err16
                ElseIf epyr.epyr.bload Then
                    Return img.ok16
                ElseIf epyr.epyr.bsave Then
                    Return img.ok16
                ElseIf epyr.epyr.bprint Then
                    Return img.print16
                ElseIf epyr.epyr.bdelete Then
                    Return img.delete16
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same precedence as the image index: red for errors, then green, black or gray by
        ''' operation. With no flag set, the getter returns Color.Empty.
        ''' </summary>
        Private ReadOnly Property PyrNodeForeColor(ByVal errcnt As Integer, ByVal e As PyrSaveLoadEventArgs, Optional ByVal bparamchanged As Boolean = False) As Drawing.Color
            Get
                If errcnt > 0 Then
                    Return Drawing.Color.Red
                ElseIf e.epyr.bload Then
                    Return Drawing.Color.Green
                ElseIf e.epyr.bsave Then
                    Return Drawing.Color.Green
                ElseIf e.epyr.bprint Then
                    Return Drawing.Color.Black
                ElseIf e.epyr.bdelete Then
                    Return Drawing.Color.Gray
                End If
            End Get
        End Property

        ''' <summary>
        ''' Only a load with bparamchanged set gets LightGreen; every other case keeps the control's
        ''' BackColor.
        ''' </summary>
        Private ReadOnly Property PyrNodeBackColor(ByVal errcnt As Integer, ByVal e As PyrSaveLoadEventArgs, Optional ByVal bparamchanged As Boolean = False) As Drawing.Color
            Get
                If errcnt > 0 Then
                    Return BackColor
                ElseIf e.epyr.bload Then
                    If bparamchanged Then
                        Return Drawing.Color.LightGreen
                    Else
                        Return BackColor
                    End If
                ElseIf e.epyr.bsave Then
                    Return BackColor
                ElseIf e.epyr.bprint Then
                    Return BackColor
                ElseIf e.epyr.bdelete Then
                    Return BackColor
                End If
            End Get
        End Property

        ''' <summary>
        ''' Picks the summary wording by operation, in order save, load, print, delete, then a fatal
        ''' result; any other combination throws. For example, a load with 10 parameters, 2 streamed
        ''' and no errors gives "10 loaded, 2 changed, 0 error".
        ''' </summary>
        Private ReadOnly Property PyrNodeText(ByVal epyr As PyrSaveLoadEventArgs, ByVal paramcounter As Integer, ByVal streamcounter As Integer, ByVal errcounter As Integer) As String
            Get
                If epyr.epyr.bsave Then
                    Return String.Format("{0} {1}, {2} {3}", streamcounter, "saved", errcounter, "error")
                ElseIf epyr.epyr.bload Then
                    Return String.Format("{0} {1}, {2} {3}, {4} {5}", paramcounter, "loaded", streamcounter, "changed", errcounter, "error")
                ElseIf epyr.epyr.bprint Then
                    Return String.Format("{0} {1}, {2} {3}", paramcounter, "printed", errcounter, "error")
                ElseIf epyr.epyr.bdelete Then
                    Return String.Format("{0} {1}, {2} {3}", paramcounter, "deleted", errcounter, "error")
                ElseIf epyr.epyr.bhresultfatal Then
                    Return String.Format("{0} {1}", errcounter, "error")
                Else
                    Throw New NotImplementedException
                End If
            End Get
        End Property

        ''' <summary>
        ''' The values must stay in the same order as the bitmaps added in ctr, because they are
        ''' used directly as ImageList indices.
        ''' </summary>
        Friend Enum img As Integer
            ok16
            err16
            wait16
            delete16
            print16
        End Enum

#End Region

    End Class
End Namespace
