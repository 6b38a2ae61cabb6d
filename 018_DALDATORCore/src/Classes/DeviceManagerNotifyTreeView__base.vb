' Keeps a Windows Forms tree of device-manager notifications current by polling. A timer tick
' checks three things: whether the manager is busy, whether its notification list differs from the
' snapshot taken at the last rebuild, and whether only the wait node is showing. If any holds, it
' calls setStateTreeView. That method moves itself onto the UI thread, shows a single wait node
' while the manager is busy, and otherwise snapshots the notifications, disposes the old nodes and
' rebuilds the tree from the abstract members a subclass supplies. Main and sub nodes appear only
' when they carry at least one notification that is supported and passes canAddNotify.
Namespace Classes

    ''' <summary>
    ''' Subclasses decide which objects form the top level and their children; this base decides
    ''' which of them are shown and when the tree is rebuilt.
    ''' </summary>
    Friend MustInherit Class DeviceManagerNotifyTreeView__base
        Inherits TreeView

#Region "Consts"

#Region "Images"
        ''' <summary>
        ''' Positions in this control's ImageList, set in the constructor in declaration order
        ''' starting at 0, so empty is 0, error 1, warning 2 and so on up to usb_notPresented at 8;
        ''' subclasses return these from their image-index members.
        ''' </summary>
        Protected _imageIndex_empty As Integer
        Protected _imageIndex_error As Integer
        Protected _imageIndex_warning As Integer
        Protected _imageIndex_info As Integer
        Protected _imageIndex_ok As Integer
        Protected _imageIndex_pc As Integer
        Protected _imageIndex_drv As Integer
        Protected _imageIndex_usb_presented As Integer
        Protected _imageIndex_usb_notPresented As Integer
#End Region

#End Region

#Region "fields"

        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Polling starts as soon as the control is created, and the first tick lowers the interval
        ''' from 100 to 50 ms; Tick is raised on the UI thread's message loop.
        ''' </summary>
        Private WithEvents _timer As New Timer With {.Enabled = True, _
                                                .Interval = 100}

        ''' <summary>
        ''' Manager notifications as they were at the last full rebuild; isLastNotifyListChanged
        ''' compares the live list against this snapshot.
        ''' </summary>
        Private _lastNotifyList As New List(Of INTERFACEs.IUserNotify)
        ''' <summary>
        ''' One placeholder node reused across rebuilds, so Nodes.Contains can tell whether the tree
        ''' is in its busy state.
        ''' </summary>
        Private _WaitNode As TreeNode

        ''' <summary>
        ''' _setStateInitialized stays False until the first idle rebuild after creation or after a
        ''' language change, and while False every change check reports True.
        ''' </summary>
        Private _setStateInitialized, _statusChanged As Boolean
        Private _solutionSender As INTERFACEs.IT

#End Region

#Region "Abstract Methods"

        ''' <summary>
        ''' Top-level entries are addressed by index 0 to getMainNodeCount - 1; getMainNodeT may
        ''' return Nothing, and then only sub-item notifications can make that entry appear.
        ''' </summary>
        Public MustOverride Function getMainNodeCount() As Integer
        Public MustOverride Function getMainNodeText(ByVal index As Integer) As String
        Public MustOverride Function getMainNodeImageIndex(ByVal index As Integer, ByVal presented As Boolean) As Integer
        Public MustOverride Function getMainNodeT(ByVal index As Integer) As Core.INTERFACEs.IT

        ''' <summary>
        ''' getSubNodes may return Nothing; its items are enumerated as IT, and items that also
        ''' implement IUSB pass their Presented value to getSubNodeImageIndex.
        ''' </summary>
        Public MustOverride Function getSubNodes(ByVal iMain As Integer) As System.Collections.IEnumerable
        Public MustOverride Function getSubNodeText(ByVal T As Core.INTERFACEs.IT) As String
        Public MustOverride Function getSubNodeImageIndex(ByVal T As Core.INTERFACEs.IT, ByVal presented As Boolean) As Integer

#End Region

#Region "Methods"

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'DeviceManagerNotifyTreeViewbase
            '
            Me.Name = "DeviceManagerNotifyTreeViewbase"
            Me.Size = New System.Drawing.Size(249, 197)
            Me.ResumeLayout(False)

        End Sub

        Public Sub New()
            MyBase.New()
            Me.InitializeComponent()

            'Set Some values
            Me.ShowPlusMinus = True
            Me.FullRowSelect = True
            ' ImageIndex -1 gives the wait node no image; its text is replaced by the translated
            ' wait text each time it is inserted.
            Me._WaitNode = New TreeNode With {.Text = "WAIT..", _
                                              .ImageIndex = -1}
            Me._WaitNode.SelectedImageIndex = Me._WaitNode.ImageIndex

            Me.ImageList = New ImageList

            'Add Images
            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_empy_16)
            ' Count - 1 right after Add is the index of the image just added; the list is new and
            ' empty, so the first image gets 0.
            Me._imageIndex_empty = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_error_16)
            Me._imageIndex_error = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_warning_16)
            Me._imageIndex_warning = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_info_16)
            Me._imageIndex_info = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_ok_16)
            Me._imageIndex_ok = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_pc_16)
            Me._imageIndex_pc = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_setup_16)
            Me._imageIndex_drv = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_USB_presented_16)
            Me._imageIndex_usb_presented = Me.ImageList.Images.Count - 1

            Me.ImageList.Images.Add(DALDATOR.Core.Common.DeviceManager.Images.DeviceManger.Image_USB_notPresented_16)
            Me._imageIndex_usb_notPresented = Me.ImageList.Images.Count - 1
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                ' The timer is stopped first so no later tick rebuilds a disposed control;
                ' clearing _deviceManager also detaches the WithEvents handlers for StatusChanged
                ' and LanguageChanged.
                Me._timer.Enabled = False
                Me._timer.Dispose()
                Me._deviceManager = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Sub setStateTreeView()
            ' In the designer nothing is built and no device manager is queried.
            If Core.Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then Exit Sub


            If Me.DeviceManager IsNot Nothing Then
                If Me.InvokeRequired Then
                    Try
                        ' A control without a parent is not invoked at all; otherwise Invoke runs
                        ' this same method synchronously on the UI thread, where InvokeRequired is
                        ' False.
                        If Me.Parent Is Nothing Then Exit Sub
                        Me.Invoke(New System.Threading.ThreadStart(AddressOf Me.setStateTreeView))
                    Catch ex As Exception
                        Basics.HandleException(Me, ex)
                    End Try
                Else
                    Try
                        Dim readyText As String = "Ready"
                        Dim waitText As String = "Wait"
                        If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
                            readyText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Ready, readyText)
                            ' Example: the default Wait becomes WAIT.., upper case with two dots,
                            ' matching the constructor's initial wait text.
                            waitText = DeviceManager.Language.Get(Enums.TranslateDeviceManager.Wait, waitText).ToUpper & ".."
                        End If

                        ' While busy, the tree is replaced by the wait node once and the method
                        ' returns without taking a snapshot; after the manager goes idle, the
                        ' wait-node check in _timer_Tick forces one rebuild even if the
                        ' notifications did not change.
                        If DeviceManager.IsBusy Then
                            If Not Me.Nodes.Contains(Me._WaitNode) Then
                                Me._WaitNode.Text = waitText
                                Me.Nodes.Clear()
                                Me.Nodes.Add(Me._WaitNode)
                            End If
                            Exit Sub
                        Else
                            ' From here on isLastNotifyListChanged compares snapshots instead of
                            ' always reporting a change.
                            If Not Me._setStateInitialized Then _
                                Me._setStateInitialized = True
                            Common.DeviceManager.Functions.DeviceManger.WriteLine(Core.Common.DeviceManager.Functions.DeviceManger.StudySubject.guiUpdate, String.Format("{0}{1}     >>{2}", "TreeView__status updated", "    ", Me.GetType.Name))
                        End If

                        ' The snapshot is taken before building, so notifications added during the
                        ' rebuild still differ from it and cause another rebuild on a later tick.
                        Me.saveLastNotifyList()
                        ' Old nodes are disposed, not just removed, before the new ones are built.
                        Me.clearNodes(Me.Nodes)

                        ' Example: with two main entries where only entry 1 has a sub item with
                        ' one shown notification, entry 0 adds nothing and entry 1 adds main node,
                        ' sub node, notification node.
                        For iMainNode As Integer = 0 To Me.getMainNodeCount - 1
                            Dim mainNode As TreeNode = Nothing
                            Dim obj As INTERFACEs.IT = Me.getMainNodeT(iMainNode)
                            If obj IsNot Nothing Then
                                ' A notification is shown only if the object lists it as supported
                                ' and canAddNotify accepts it; the main node is created on the
                                ' first such notification, so entries without any stay out of the
                                ' tree.
                                For Each notify As INTERFACEs.IUserNotify In obj.Notifies.Copy
                                    If obj.SupportedNotifies.Contains(notify) AndAlso Me.canAddNotify(notify) Then
                                        ' Main nodes are always built with presented True.
                                        If mainNode Is Nothing Then mainNode = Me.createMainNode(iMainNode, True)
                                        Dim nodeNotify As TreeNode = Me.createNotifyNode(obj, notify)
                                        mainNode.Nodes.Add(nodeNotify)
                                    End If
                                Next
                            End If

                            'sub nodes
                            Dim listOf As System.Collections.IEnumerable = Me.getSubNodes(iMainNode)
                            If listOf IsNot Nothing Then
                                For Each itemT As INTERFACEs.IT In listOf
                                    Dim subNode As TreeNode = Nothing

                                    If itemT IsNot Nothing Then
                                        For Each notify As INTERFACEs.IUserNotify In itemT.Notifies.Copy
                                            If itemT.SupportedNotifies.Contains(notify) AndAlso Me.canAddNotify(notify) Then
                                                Dim nodeNotify As TreeNode = Me.createNotifyNode(itemT, notify)
                                                If subNode Is Nothing Then
                                                    ' Only IUSB items pass their real Presented state to
                                                    ' the image choice; all others pass False.
                                                    If TypeOf (itemT) Is INTERFACEs.IUSB Then
                                                        subNode = Me.createSubNode(itemT, DirectCast(itemT, INTERFACEs.IUSB).Presented)
                                                    Else
                                                        subNode = Me.createSubNode(itemT, False)
                                                    End If
                                                End If
                                                subNode.Nodes.Add(nodeNotify)
                                            End If
                                        Next
                                    End If

                                    ' A sub item with no shown notifications adds nothing; the
                                    ' first sub node that has some creates the main node if the
                                    ' main object itself had none.
                                    If subNode IsNot Nothing Then
                                        If mainNode Is Nothing Then mainNode = Me.createMainNode(iMainNode, True)
                                        mainNode.Nodes.Add(subNode)
                                    End If
                                Next
                            End If

                            'add
                            If mainNode IsNot Nothing Then
                                Me.Nodes.Add(mainNode)
                            End If
                        Next

                        ' An empty result is replaced by one Ready node with the empty image, so
                        ' the tree is not left blank after a rebuild.
                        If Me.Nodes.Count = 0 Then
                            Me.Nodes.Add(New TreeNode With {.Text = readyText, _
                                                            .ImageIndex = Me._imageIndex_empty})
                            Me.Nodes(0).SelectedImageIndex = Me.Nodes(0).ImageIndex
                        End If

                        Me.ExpandAll()
                    Catch ex As Exception
                        ' These two exception types only clear the tree and leave the timer
                        ' running, so a later tick tries again; any other exception stops the
                        ' timer, so the error is reported once rather than every 50 ms.
                        If TypeOf ex Is InvalidOperationException OrElse _
                           TypeOf ex Is System.Threading.ThreadAbortException Then
                            Me.clearNodes(Me.Nodes)
                        Else
                            Me._timer.Enabled = False
                            If Me._deviceManager Is Nothing Then
                                MsgBox(ex.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                            Else
                                Me._deviceManager.ShowException(ex)
                            End If
                        End If
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Plain delegation to the shared DeviceManger.canAddNotify, used the same way for main
        ''' objects and sub items.
        ''' </summary>
        Private Function canAddNotify(ByVal notify As INTERFACEs.IUserNotify) As Boolean
            Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.canAddNotify(notify)
        End Function

        ''' <summary>
        ''' Depth first: each node's children are cleared and disposed before the node itself.
        ''' </summary>
        Private Sub clearNodes(ByVal nodes As TreeNodeCollection)
ByLevel:    'entfernt möglicherweise MEHRERE nodes gleichzeitig
            Dim nodesBevor As Integer = nodes.Count

            For Each node As TreeNode In nodes
                Me.clearNodes(node.Nodes)
                ObjectEx.Dispose(node)

                ' If disposing a node changed this collection's count, enumeration cannot go on
                ' over the modified collection, so the jump restarts at the top, recounts and
                ' walks the remaining nodes; Clear then removes whatever is left.
                If nodes.Count <> nodesBevor Then
                    GoTo ByLevel
                End If
            Next

            nodes.Clear()
        End Sub

        Private Sub saveLastNotifyList()
            Me._lastNotifyList.Clear()

            ' The whole manager list is stored, not only the notifications the tree shows, so any
            ' change to it, shown or not, triggers a rebuild.
            For Each notify As INTERFACEs.IUserNotify In Me.DeviceManager.Notifies.Copy
                Me._lastNotifyList.Add(notify)
            Next
        End Sub

        ''' <summary>
        ''' Returns False for a disposed control; otherwise it reports a change when not
        ''' initialized, when the counts differ, or when any current notification is missing from
        ''' the snapshot. The same members in another order count as unchanged.
        ''' </summary>
        Private Function isLastNotifyListChanged() As Boolean
            If Me.IsDisposed Then
                Return False
            ElseIf Not Me._setStateInitialized Then
                Return True
            ElseIf Me._lastNotifyList.Count <> Me.DeviceManager.Notifies.Count Then
                Return True
            Else
                For Each notify As INTERFACEs.IUserNotify In Me.DeviceManager.Notifies.Copy
                    If Not Me._lastNotifyList.Contains(notify) Then
                        Return True
                    End If
                Next
            End If

            Return False
        End Function

        ''' <summary>
        ''' Resolves text, image and context-menu owner for entry iMainNode through the abstract
        ''' members and passes them to the shared builder.
        ''' </summary>
        Protected Function createMainNode(ByVal iMainNode As Integer, ByVal presented As Boolean) As TreeNode
            Dim sender As INTERFACEs.IT = Me.getMainNodeT(iMainNode)
            Dim text As String = Me.getMainNodeText(iMainNode)
            Dim imageIndex As Integer = Me.getMainNodeImageIndex(iMainNode, presented)
            Return createMainNode(sender, text, imageIndex)
        End Function

        Protected Function createSubNode(ByVal itemT As INTERFACEs.IT, ByVal presented As Boolean) As TreeNode
            Dim text As String = Me.getSubNodeText(itemT)
            Dim imageIndex As Integer = Me.getSubNodeImageIndex(itemT, presented)
            Return createMainNode(itemT, text, imageIndex)
        End Function

        Protected Function createMainNode(ByVal sender As INTERFACEs.IT, ByVal text As String, ByVal imageIndex As Integer) As TreeNode
            Dim node = New TreeNode With {.Name = "TreeNode", _
                                          .Text = text, _
                                          .SelectedImageIndex = imageIndex}
            ' Both image indexes get the same value, so a node keeps its icon when selected.
            node.ImageIndex = node.SelectedImageIndex

            ' sender may be Nothing here, and then no context menu is set. Sub-nodes use this same builder, so both levels
            ' differ only in text and image.
            If sender IsNot Nothing Then node.ContextMenuStrip = sender.ContextMenu

            Return node
        End Function

        Protected Function createNotifyNode(ByVal sender As INTERFACEs.IT, ByVal notify As INTERFACEs.IUserNotify) As TreeNode
            Dim node = New TreeNode With {.Name = "TreeNode", _
                                          .Text = notify.Message, _
                                          .SelectedImageIndex = Me.getNotifyImageIndex(notify)}
            node.ImageIndex = node.SelectedImageIndex
            ' Each notification node gets its own context menu, built for this object and
            ' notification pair.
            node.ContextMenuStrip = New ToolContextMenuDeviceManager__FindSolution(sender, notify)
            Return node
        End Function

        ''' <summary>
        ''' Error, Warning and Info map to their images; any other type falls through and returns 0,
        ''' which is the empty image's index.
        ''' </summary>
        Protected Function getNotifyImageIndex(ByVal notify As INTERFACEs.IUserNotify) As Integer
            Select Case notify.Type
                Case DALDATOR.Core.Enums.TNotifyType.Error : Return Me._imageIndex_error
                Case DALDATOR.Core.Enums.TNotifyType.Warning : Return Me._imageIndex_warning
                Case DALDATOR.Core.Enums.TNotifyType.Info : Return Me._imageIndex_info
            End Select
        End Function

        Private Sub _deviceManager__StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._StatusChanged
            Me._statusChanged = True
        End Sub

        Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
            Me._timer.Interval = 50
            ' Rebuild triggers: the manager is busy so the wait node must appear, the notification
            ' list changed, or the wait node is the only node left over from a busy phase.
            If ((Me.DeviceManager IsNot Nothing AndAlso Me.DeviceManager.IsBusy) OrElse _
                Me.isLastNotifyListChanged OrElse _
                (Me.Nodes.Count = 1 AndAlso Me.Nodes.Contains(Me._WaitNode))) Then
                Me.setStateTreeView()
            End If
        End Sub

        ''' <summary>
        ''' Only the flag is reset; on the next tick isLastNotifyListChanged reports True, and the
        ''' tree is rebuilt with the new language's texts.
        ''' </summary>
        Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
            Me._setStateInitialized = False
        End Sub

#End Region

#Region "Properties"

        Public Property DeviceManager() As INTERFACEs.IDeviceManager
            Get
                Return _deviceManager
            End Get
            Set(ByVal value As INTERFACEs.IDeviceManager)
                ' Reassigning the WithEvents field moves the event handlers from the old manager
                ' to the new one; the check skips reassigning the same instance.
                If Not Me._deviceManager Is value Then
                    Me._deviceManager = value
                End If
            End Set
        End Property
        Private WithEvents _deviceManager As INTERFACEs.IDeviceManager

#End Region

    End Class

End Namespace
