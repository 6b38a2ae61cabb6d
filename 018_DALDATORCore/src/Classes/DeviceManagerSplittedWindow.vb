' An abstract window shows the items of an ITCollection as a flat tree on one side and the
' selected item's info screen on the other, with the context menu following the selection. Status
' and language change events only queue a request through RequireSetState. A timer tick later
' consumes one request at a time and rebuilds the buttons, tree and selection, and it waits while
' the device manager is busy. Subclasses supply each item's text and a comparing string used to
' find the previous selection again after a rebuild. Assigning Items wires up the manager and the
' language source and raises _itemsChanged.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.Common.DeviceManager.Functions

Namespace Classes
    <DebuggerDisplay("{ToString}")> _
    Friend MustInherit Class DeviceManagerSplittedWindow

#Region "base"
        ''' <summary>
        ''' Shows the collection's type name and ToString when Items is set; the DebuggerDisplay
        ''' attribute uses this text.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Items IsNot Nothing Then
                Return String.Format("{0}, ToString={1}", Items.GetType.Name, Items.ToString)
            Else
                Return MyBase.ToString
            End If
        End Function

#End Region

#Region "New"

        Public Sub New()
            ' Dieser Aufruf ist für den Windows.Forms-Formular-Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie jegliche Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            _splitContainer.Parent = Nothing
            _splitContainer.Parent = _panel_window
            ' The info window starts without a manager; the Items setter fills in its
            ' DeviceManager__lng later.
            _infoWindow = New DeviceManagerNotifyWindow__Info_noItemsFound(Me, Nothing)

            'States setzen
            setStateButtons()
        End Sub

#End Region

#Region "_timer"
        ''' <summary>
        ''' Pending update requests, where only the count matters and every entry is True. N calls
        ''' to RequireSetState lead to at most N updates, one per tick.
        ''' </summary>
        Private _setStateRequired As New List(Of Boolean)

        ''' <summary>
        ''' A selection change refreshes the info panel and context menu at once, without waiting
        ''' for the timer.
        ''' </summary>
        Private Sub _treeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _treeView.AfterSelect
            OnItemSelection(selectedItem)
        End Sub
        Private Sub _items__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _items._Refreshed
        End Sub
        Private Sub _items__StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _items._StatusChanged
            ' Only queues an update; the timer does the rebuild.
            RequireSetState()
        End Sub
        Private Sub _deviceManager__lng__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles _deviceManager__lng._LanguageChanged
            RequireSetState()
        End Sub
        Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
            ' Keeps a tick from running while another update is still in progress. A request taken
            ' off the queue while isUpdating is set is dropped, not retried.
            Static isUpdating As Boolean

            ' After the first tick the interval is 1 ms, so queued requests drain quickly. The
            ' timer stays enabled when the queue is empty, and such ticks just return.
            _timer.Interval = 1

            If _setStateRequired.Count = 0 Then
                Return
            ElseIf _items IsNot Nothing AndAlso _items.DeviceManager IsNot Nothing AndAlso _items.DeviceManager.IsBusy Then
                ' The request waits while the manager is busy, as the notify tree does: a running
                ' refresh disposes and rebuilds the items the update reads.
                Return
            Else
                ' Exactly one request is consumed per tick that gets past the checks above.
                _setStateRequired.RemoveAt(0)

                If isUpdating = True Then
                    Return
                Else
                    isUpdating = True
                End If
            End If

            Try
                ' With no items the request is consumed without an update; the Return still runs
                ' Finally, which clears isUpdating.
                If _items Is Nothing Then Return

                'States setzen
                setStateButtons()

                'treeView
                SetStateTreeView()

                'Items Selection
                OnItemSelection(selectedItem)

                'DEBUG
                DeviceManger.WriteLine(DeviceManger.StudySubject.guiUpdate, "GUI updated    >>" & Items.GetType.Name)
            Catch ex As Exception
                ' The timer is stopped while the error is shown and re-enabled afterwards, so
                ' remaining requests still get processed.
                _timer.Enabled = False

                ' A disposed window leaves the timer off for good; Finally still resets the flag.
                If Me.IsDisposed Then Exit Sub

                ' Without items a plain message box is shown; otherwise the manager reports the
                ' error, which assumes _items.DeviceManager is set.
                If _items Is Nothing = True Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                Else
                    _items.DeviceManager.ShowException(ex)
                End If
                _timer.Enabled = True
            Finally
                isUpdating = False
            End Try
        End Sub

#Region "new"
        ''' <summary>
        ''' May be called any number of times; each call queues one update and starts the timer if
        ''' it is stopped.
        ''' </summary>
        Public Sub RequireSetState()
            _setStateRequired.Add(True)
            If _timer.Enabled = False Then _timer.Enabled = True
        End Sub

#End Region

#Region "private"
        ''' <summary>
        ''' Must give the same string for the same logical item across rebuilds, because
        ''' SetStateTreeView compares it to restore the selection.
        ''' </summary>
        Protected MustOverride Function GetItemComparingString(ByVal selectedItem As IT) As String
        Protected MustOverride Function GetItemText(ByVal item As IT) As String
        ''' <summary>
        ''' The base version assumes a non-null item.
        ''' </summary>
        Protected Overridable Function GetItemToolTipText(ByVal item As IT) As String
            Return item.ToolTipText
        End Function
        Protected Overridable Function GetItemStatusImage(ByVal item As IT) As System.Drawing.Bitmap
            If item Is Nothing Then Return Nothing
            Return item.StatusImage(True)
        End Function
        Protected Overridable Sub OnItemSelection(ByVal selectedItem As IT)
            'States setzen
            setStateButtons()

            ' Controls.Clear removes the previous info screen without disposing it, so it can be
            ' shown again later; a disposed screen is skipped below.
            _splitContainer.Panel2.Controls.Clear()

            If selectedItem IsNot Nothing Then
                Dim TInfo As TInfoScreen = Nothing
                TInfo = selectedItem.InfoScreen
                If TInfo Is Nothing = False AndAlso TInfo.IsDisposed = False Then
                    TInfo.Font = Me.Font

                    TInfo.Padding = New System.Windows.Forms.Padding(5)
                    TInfo.Dock = System.Windows.Forms.DockStyle.Fill

                    TInfo.Refresh()
                    _splitContainer.Panel2.Controls.Add(TInfo)
                End If
            End If

            'context menu
            Dim cm As ToolContextMenuBase = Nothing
            ' With nothing selected the collection's own menu is used, which assumes Items is set.
            If Me.selectedItem IsNot Nothing Then
                cm = Me.selectedItem.ContextMenu
            Else
                cm = Items.ContextMenu
            End If

            _treeView.ContextMenuStrip = cm
            Me.ContextMenuStrip = cm

        End Sub
        Protected Sub SetStateTreeView()
            ' Read before Nodes.Clear, because clearing the nodes drops the selection and
            ' selectedItem would then return Nothing.
            Dim selectedString As String = GetItemComparingString(selectedItem)

            'clear
            _treeView.Nodes.Clear()

            'toolTipps
            _treeView.ShowNodeToolTips = True

            'images
            If _treeView.ImageList IsNot Nothing Then
                ' The old image list is disposed and replaced, so each rebuild starts empty. Every
                ' node adds exactly one image, so the node at position k uses image k.
                _treeView.ImageList.Dispose()
                _treeView.ImageList = Nothing
            End If

            _treeView.ImageList = New System.Windows.Forms.ImageList
            For Each _item As IT In _items
                'node
                Dim tNode As New TreeNode
                'Tag
                tNode.Tag = _item

                'Text
                tNode.Text = GetItemText(_item)

                'tooltipTExt
                tNode.ToolTipText = GetItemToolTipText(_item)

                'add node
                _treeView.Nodes.Add(tNode)

                'image
                Dim bm As System.Drawing.Bitmap = GetItemStatusImage(_item)
                If bm IsNot Nothing Then
                    _treeView.ImageList.Images.Add(bm)
                    ' Points at the image just added. For example, with two images already in the
                    ' list the new one gets index 2. Items without an image get an empty one.
                    tNode.ImageIndex = _treeView.ImageList.Images.Count - 1 'image index
                    tNode.SelectedImageIndex = _treeView.ImageList.Images.Count - 1
                Else
                    ' A blank bitmap of the list's ImageSize keeps the one-image-per-node count,
                    ' so later nodes still line up with their images.
                    _treeView.ImageList.Images.Add(New System.Drawing.Bitmap(_treeView.ImageList.ImageSize.Width, _treeView.ImageList.ImageSize.Height))
                    tNode.ImageIndex = _treeView.ImageList.Images.Count - 1
                    tNode.SelectedImageIndex = _treeView.ImageList.Images.Count - 1
                End If

                'setting selection
                If selectedString IsNot Nothing Then If GetItemComparingString(_item) = selectedString Then _treeView.SelectedNode = tNode
            Next

            'select first item if selection is empty
            If _treeView.SelectedNode Is Nothing Then
                ' Falls back to the first node, so the selection stays empty only when the
                ' collection is empty. Setting SelectedNode raises AfterSelect, which runs
                ' OnItemSelection during the rebuild.
                If _treeView.Nodes.Count > 0 Then
                    _treeView.SelectedNode = _treeView.Nodes(0)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Tag holds the IT item stored by SetStateTreeView; returns Nothing when the tree is gone
        ''' or no node is selected.
        ''' </summary>
        Protected ReadOnly Property selectedItem() As IT
            Get
                If _treeView Is Nothing OrElse _treeView.IsDisposed = True Then Return Nothing

                If _treeView.SelectedNode Is Nothing Then Return Nothing

                Return _treeView.SelectedNode.Tag
            End Get
        End Property
#End Region

#End Region

#Region "_items"
        ''' <summary>
        ''' Declared WithEvents so the _Refreshed and _StatusChanged handlers move to each newly
        ''' assigned collection.
        ''' </summary>
        Private WithEvents _items As ITCollection
        Public Property Items() As ITCollection
            Get
                Return _items
            End Get
            Set(ByVal value As ITCollection)
                ' Setting Nothing clears T, the language source and the info window's manager;
                ' otherwise all three point at the collection's DeviceManager.
                _items = value
                If value Is Nothing Then
                    Me.T = Nothing
                    _deviceManager__lng = Nothing
                    If _infoWindow Is Nothing = False Then _infoWindow.DeviceManager__lng = Nothing
                Else
                    Me.T = value.DeviceManager
                    _deviceManager__lng = value.DeviceManager
                    If _infoWindow Is Nothing = False Then _infoWindow.DeviceManager__lng = value.DeviceManager
                End If

                RaiseEvent _itemsChanged(Me, System.EventArgs.Empty)
            End Set
        End Property

        Private WithEvents _infoWindow As DeviceManagerNotifyWindow__Info_noItemsFound
        Public Event _itemsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' A right click first selects the node under the pointer. Through AfterSelect this
        ''' switches ContextMenuStrip to that node's menu.
        ''' </summary>
        Private Sub _treeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _treeView.MouseDown
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim point As System.Drawing.Point = New System.Drawing.Point(e.X, e.Y)
                Dim tNode As TreeNode = _treeView.GetNodeAt(point)

                If tNode Is Nothing = False AndAlso tNode Is _treeView.SelectedNode = False Then
                    _treeView.SelectedNode = tNode
                End If
            End If
        End Sub
#End Region

#Region "window"
        ''' <summary>
        ''' Declared WithEvents so the language change handler follows whichever manager Items
        ''' supplies.
        ''' </summary>
        Private WithEvents _deviceManager__lng As IDeviceManager

#End Region

    End Class
End Namespace
