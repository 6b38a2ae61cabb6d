' Hosts a scrolling panel that builds one child control per parameter header of a device
' presentation and lays the children out either docked (stacked from the top, or from the right)
' or in a grid held by a nested TableLayoutPanelEx. The DevicePresentation held in _presentation
' owns the tool settings and the presented object, and this host re-raises its events as its own
' with itself as sender. Source-object events coming from the presentation decide whether the
' children are rebuilt (AddChildren), refreshed in place (UpdateChildren) or discarded
' (DisposeChildren). Every inserted child is kept in __childs, so that while __keeplive is set,
' removing a child only detaches it and AddChildren can reuse it for the same header. In grid
' mode, occupied cells are tracked in _matrix, whose size is set by
' InsertControlModeMatrixRowColumnCount.
Imports System.ComponentModel
Imports System.Windows.Forms.Control
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms
    <ToolboxItem(False), DebuggerDisplay("{ToString}"), System.Drawing.ToolboxBitmap(GetType(Panel))>
    Partial Public MustInherit Class DeviceContainerHost
        Inherits Panel
        Implements IDeviceDesignModeProperty
        Implements IDevicePresentationTool, IDevicePresentationToolSettings(Of DeviceParameterContainerSettings)
        ''' <summary>
        ''' Whether the container shows parameter controls, and the parameters it shows.
        ''' </summary>
        Public MustOverride ReadOnly Property CanPresentParameters As Boolean
        Public MustOverride ReadOnly Property PresentedParameters As ParameterHeader()
#Region "Property IDeviceDesignModeProperty"
        ''' <summary>
        ''' Overridable; the base implementation returns the panel itself.
        ''' </summary>
        Protected Overridable ReadOnly Property ToControl As Control
            Get
                Return Me
            End Get
        End Property
        Private ReadOnly Property IDeviceDesignModeProperty_DesignMode As Boolean Implements IDeviceDesignModeProperty.DesignMode
            Get
                ' The interface's DesignMode is not the control's own flag: that flag is passed to
                ' the presentation's default member, and the presentation's answer is returned.
                Return Presentation(DesignMode)
            End Get
        End Property
#End Region

#Region "Property Settings"

        ''' <summary>
        ''' Exposes the same object as Settings, typed as the wider DevicePresentationSettings.
        ''' </summary>
        Public Overridable ReadOnly Property DiscoverSettings As DevicePresentationSettings
            Get
                Return Settings
            End Get
        End Property

        Public Overridable Property Settings As DeviceParameterContainerSettings Implements IDevicePresentationToolSettings(Of DeviceParameterContainerSettings).Settings
            Get
                ' Settings are stored on the presentation, not on the host, so this is Nothing
                ' when there is no presentation or when its ToolSettings is of another type.
                Return If(Presentation Is Nothing, Nothing, If(TypeOf Presentation.ToolSettings Is DeviceParameterContainerSettings, CType(Presentation.ToolSettings, DeviceParameterContainerSettings), Nothing))
            End Get
            Set(value As DeviceParameterContainerSettings)
                If Not Presentation Is Nothing Then
                    ' Assigning the instance already held raises nothing; without a presentation,
                    ' the value is dropped silently.
                    If Not Presentation.ToolSettings Is value Then
                        Presentation.ToolSettings = value
                        RaisePresentationSettingsChanged()
                    End If
                End If
            End Set
        End Property
#End Region

#Region "Property IDeviceTable"
        ''' <summary>
        ''' Because the field is WithEvents, each Handles _presentation clause below follows
        ''' whatever instance is assigned, and reassigning it moves all four subscriptions to the
        ''' new presentation.
        ''' </summary>
        Friend WithEvents _presentation As DevicePresentation
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Overridable Property Presentation As DevicePresentation Implements IDevicePresentationTool.Presentation
            Get
                Return _presentation
            End Get
            Set(value As DevicePresentation)
                ' Only a different instance counts as a change; a new non-Nothing presentation is
                ' marked as a container tool and raises its own change before the host raises
                ' PresentationChanged, which is raised even when Nothing is assigned.
                If Not _presentation Is value Then
                    _presentation = value
                    If Not _presentation Is Nothing Then
                        Presentation.IsContainerTool = True
                        Presentation.RaisePresentationChanged()
                    End If
                    RaisePresentationChanged()
                End If
            End Set
        End Property

        Public Overridable Property PresentedObject As Object Implements IDevicePresentationTool.PresentedObject
            Get
                ' The presented object lives on the presentation; the setter ignores the value
                ' when there is no presentation and raises PresentedObjectChanged only for a
                ' different reference.
                Return If(Not Presentation Is Nothing, Presentation.PresentedObject, Nothing)
            End Get
            Set(value As Object)
                If Not Presentation Is Nothing Then
                    If Not Presentation.PresentedObject Is value Then
                        Presentation.PresentedObject = value
                        RaisePresentedObjectChanged()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shadowed only to hide Visible from the property grid, from code completion and from
        ''' designer serialization; reading and writing still go straight to the base property.
        ''' </summary>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Shadows Property Visible As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property
#End Region

#Region "_presentation_sourceObjectRaisingEvent"
        Protected Overridable Sub _presentation__sourceobjectraisingEvent(e As RaiseEventArgs) Handles _presentation.__sourceobjectraisingEvent
            ' Passes the presentation's event arguments on unchanged, with the host as sender.
            RaiseEvent PresentationSourceObjectRaiseEvent(Me, e)
        End Sub
        Public Event PresentationSourceObjectRaiseEvent(sender As Object, e As RaiseEventArgs) Implements IDevicePresentationTool.PresentationSourceObjectRaiseEvent

#End Region

#Region "RaisePresentationChanged"
        Public Overridable Sub RaisePresentationChanged()
            RaiseEvent PresentationChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentationChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationChanged
#End Region

#Region "RaisePresentedObjectChanged"
        Public Overridable Sub RaisePresentedObjectChanged()
            RaiseEvent PresentedObjectChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentedObjectChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentedObjectChanged

#End Region

#Region "PresentationSettingChanged"
        Private Sub _presentation_ToolSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            ' The same presentation event is also handled by _presentation_ToolSettingChanged_2,
            ' which may rebuild the children; both handlers run for each setting change.
            RaisePresentationSettingChanged(e)
        End Sub
        Public Overridable Sub RaisePresentationSettingChanged(e As DevicePresentationSettingChangedEventArgs)
            RaiseEvent PresentationSettingChanged(Me, e)
        End Sub
        Public Event PresentationSettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs) Implements IDevicePresentationTool.PresentationSettingChanged

#End Region

#Region "PresentationSettingsChanged"
        Public Overridable Sub RaisePresentationSettingsChanged()
            ' Raised by the Settings setter when a different settings object is installed on the
            ' presentation.
            RaiseEvent PresentationSettingsChanged(Me, EventArgs.Empty)
        End Sub
        Public Event PresentationSettingsChanged(sender As Object, e As EventArgs) Implements IDevicePresentationTool.PresentationSettingsChanged
#End Region


#Region "public sub new ()"
        Public Overrides Function ToString() As String
            ' Used by the DebuggerDisplay attribute, so the debugger shows the control's Name.
            Return String.Format("{0}", Name)
        End Function
        Public Sub New()
            ' Every constructor funnels into the two-argument one.
            Me.New(Nothing, Nothing)
        End Sub
        Public Sub New(py As Py)
            Me.New(py, Nothing)
        End Sub
        Public Sub New(elementtemplate As IDevicePresentationTool)
            Me.New(Nothing, elementtemplate)
        End Sub
        Public Sub New(py As Py, elementtemplate As IDevicePresentationTool)
            ' The presentation must exist before ctr runs, because InsertControlMode reads its
            ' Settings and ctr finally sets Presentation.IsContainerTool.
            Me.Presentation = CreatePresentation(py)
            ' The template is stored only for later element creation; nothing is built at
            ' construction time.
            Me.DeviceParameterElementTemplate = elementtemplate
            ctr()
        End Sub
#End Region

#Region "private overrides function New (py As Py) As DevicePresentation"
        Protected Overridable Function CreatePresentation(py As Py) As DevicePresentation
            ' The base presentation receives this host, py and fresh
            ' DeviceParameterContainerSettings, so Settings and InsertControlMode have an object
            ' to read right after construction.
            Return New DevicePresentation(Me, py, New DeviceParameterContainerSettings)
        End Function
#End Region


#Region "protected sub ctr ()"
        Protected Overridable Sub ctr()
            ' This must come first: RemoveChildren below reads TableLayoutPanel1.Controls, which
            ' needs the panel to exist.
            ctr_insert()
            BackColor = System.Drawing.Color.LightGray
            AutoScroll = True
            DoubleBuffered = True
            RemoveChildren()
            Presentation.IsContainerTool = True
        End Sub
#End Region

#Region "protected overrides sub dispose (disposing As Boolean)"
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Base disposal runs first; then, for managed disposal, the grid map and panel go,
            ' followed by every tracked child, including children that were only detached and are
            ' no longer in any Controls collection.
            MyBase.Dispose(disposing)
            If disposing Then
                dispose_grid()
                dispose_live()
            End If
        End Sub
#End Region


#Region "Property InsertControlMode rw"
        Public Overridable Property InsertControlMode As DeviceContainerHostInsertControlMode
            Get
                ' The mode is stored in Settings, so reading or writing it requires a presentation
                ' that holds container settings.
                Return Settings.InsertControlMode
            End Get
            Set(value As DeviceContainerHostInsertControlMode)
                Settings.InsertControlMode = value
            End Set
        End Property


#End Region


#Region "public property TableLayoutPanel1 As TableLayoutPanelEx rw"
        ''' <summary>
        ''' The grid container: created in ctr_insert, parented to the host only by
        ''' ShowTableLayoutPanel, and detached again by RemoveChildren and HideTableLayoutPanel.
        ''' </summary>
        Public WithEvents TableLayoutPanel1 As TableLayoutPanelEx


#End Region

#Region "dim _matrix(,) As Control ro"
        ''' <summary>
        ''' Row and column counts of the grid map; ClearMatrix and InsertNewElement use them as
        ''' 1-based loop bounds over _matrix.
        ''' </summary>
        Dim _matriy_row As Integer = 100
        Dim _matriy_column As Integer = 1

        ''' <summary>
        ''' Each cell holds the control placed in that grid position, or Nothing while the cell is
        ''' free.
        ''' </summary>
        Dim _matrix As Control(,) = New Control(_matriy_row, _matriy_column) {}

        ''' <summary>
        ''' A rebuild happens only when either count differs: children are removed, the map is
        ''' reallocated to row_count by clm_count cells, and the children are added again. For
        ''' example, (4, 2) gives cells (0..3, 0..1), so the first four elements fill column 0 from
        ''' top to bottom and the next four fill column 1.
        ''' </summary>
        Public Overridable Sub InsertControlModeMatrixRowColumnCount(row_count As UInt32, clm_count As UInt32)
            If _matriy_row <> row_count OrElse _matriy_column <> clm_count Then
                RemoveChildren()

                _matriy_row = row_count
                _matriy_column = clm_count
                _matrix = New Control(row_count - 1, clm_count - 1) {}

                AddChildren()
            End If
        End Sub


#End Region

#Region "dim _add_childern_count As Integer rw "
        ''' <summary>
        ''' Holds the header count of the last build; AddChildren and UpdateChildren set it before
        ''' inserting, and InsertNewElement uses it to size new grid columns.
        ''' </summary>
        Dim _add_childern_count As Integer
        ''' <summary>
        ''' When True, removing a child only detaches it so that it can be reused; DisposeChildren
        ''' clears this temporarily so that removal disposes instead.
        ''' </summary>
        Private __keeplive As Boolean = True
        ''' <summary>
        ''' Every element ever inserted, whether it is currently parented or not; dispose_live
        ''' disposes them all and sets the list to Nothing.
        ''' </summary>
        Friend __childs As New List(Of Control)
        ''' <summary>
        ''' Remembered from FileSaveBegin, so that the later FileStreamSaveBegin can tell whether
        ''' the save closes the project.
        ''' </summary>
        Private _filesavereason As FileSaveReason
        ''' <summary>
        ''' When set, this control is brought to the front after each build, so the parameter
        ''' elements do not cover it.
        ''' </summary>
        Private _menu As Control
#End Region

#Region "private sub ctr_grid()"
        Friend Sub ctr_insert()
            ' Only creates the panel; docking, parenting and visibility are handled later by
            ' ShowTableLayoutPanel.
            TableLayoutPanel1 = New TableLayoutPanelEx
        End Sub
#End Region

#Region "private sub dispose_grid"
        Friend Sub dispose_grid()
            ' Cells are cleared before the map reference is dropped; the controls in the cells are
            ' not disposed here.
            If Not _matrix Is Nothing Then
                ClearMatrix()
            End If

            If Not TableLayoutPanel1 Is Nothing Then
                TableLayoutPanel1.Dispose()
            End If
            _matrix = Nothing
            TableLayoutPanel1 = Nothing
        End Sub

#End Region


#Region "DisposeChildren"
        Public Overridable Sub DisposeChildren()
            ' Marshals the call synchronously to the control's thread and then returns, so the
            ' removal below always runs on the UI thread.
            If InvokeRequired Then
                Invoke(New System.Threading.ThreadStart(AddressOf DisposeChildren))
                Return
            End If
            ' The flag is saved and restored around the removal so that RemoveChildren disposes
            ' each parented child instead of detaching it. Children detached earlier are in
            ' neither collection, so they survive and remain in __childs.
            Dim keeplive = __keeplive
            __keeplive = False
            RemoveChildren()
            ' The null check is needed because dispose_live sets the list to Nothing; only entries
            ' that are now disposed are pruned.
            If Not __childs Is Nothing Then __childs.RemoveAll(Function(x) x.IsDisposed)
            __keeplive = keeplive
        End Sub
#End Region

#Region "RemoveChildren"
        ''' <summary>
        ''' Removes, or disposes, the first control and then recurses only while the collection
        ''' keeps shrinking, so a removal that leaves the count unchanged ends the recursion. With
        ''' three controls, the calls see counts 3, 2, 1 and 0. Disposing a WinForms control also
        ''' takes it out of its parent's collection, which is why both branches shrink the count.
        ''' </summary>
        Friend Sub RemoveChildren(collec As ControlCollection)
            If Not collec.Count = 0 Then
                Dim c = collec.Count

                If __keeplive Then
                    collec.RemoveAt(0)
                Else
                    collec(0).Dispose()
                End If

                If Not collec.Count = c Then RemoveChildren(collec)
            End If
        End Sub
        Protected Overridable Sub RemoveChildren()
            If InvokeRequired Then
                Invoke(New System.Threading.ThreadStart(AddressOf RemoveChildren))
                Return
            End If
            ' When the first direct child is the grid panel, the direct children are left in place
            ' and only the grid branch below empties the grid.
            If Controls.Count > 0 AndAlso Not Controls(0) Is TableLayoutPanel1 Then
                RemoveChildren(Controls)
            End If
            ' The grid is emptied in this order: panel detached, its children removed, cell map
            ' cleared, and row and column definitions reset to zero, so the next insert starts
            ' from column 1 and row 1. The panel stays unparented until ShowTableLayoutPanel
            ' attaches it again.
            If Not TableLayoutPanel1.Controls.Count = 0 Then
                HideTableLayoutPanel()
                RemoveChildren(TableLayoutPanel1.Controls)
                ClearMatrix()
                TableLayoutPanel1.RowCount = 0
                TableLayoutPanel1.RowStyles.Clear()
                TableLayoutPanel1.ColumnCount = 0
                TableLayoutPanel1.ColumnStyles.Clear()
                TableLayoutPanel1.Parent = Nothing

            End If
        End Sub

#Region "private sub clearMatrix"
        Friend Sub ClearMatrix()
            ' Frees every cell without disposing anything, using the current map dimensions as
            ' bounds.
            For i As Integer = 1 To _matriy_row
                For i2 As Integer = 1 To _matriy_column
                    _matrix(i - 1, i2 - 1) = Nothing
                Next
            Next
        End Sub

#End Region

#End Region

#Region "RemoveOldElement"
        ''' <summary>
        ''' Takes the control out of whichever collection the current mode uses; it stays in
        ''' __childs and is not disposed.
        ''' </summary>
        Friend Sub RemoveOldElement(c As Control)

            Select Case InsertControlMode
                Case DeviceContainerHostInsertControlMode.DockHorizontal, DeviceContainerHostInsertControlMode.DockVertical
                    Controls.Remove(c)
                    Return
                Case DeviceContainerHostInsertControlMode.Grid
                    TableLayoutPanel1.Controls.Remove(c)
                    Return
            End Select

        End Sub
#End Region
#Region "InsertNewElement"
        Protected Overridable Sub InsertNewElement(c As Control)
            ' The index is used only for the two-digit suffix of the element's name set at the
            ' end.
            Dim _InsertIndex = 0
            Select Case InsertControlMode
                Case DeviceContainerHostInsertControlMode.DockHorizontal, DeviceContainerHostInsertControlMode.DockVertical
                    If InsertControlMode = DeviceContainerHostInsertControlMode.DockVertical Then
                        c.Dock = DockStyle.Top
                    ElseIf InsertControlMode = DeviceContainerHostInsertControlMode.DockHorizontal Then
                        c.Dock = DockStyle.Right
                    End If
                    Me.Controls.Add(c)
                    ' WinForms docks controls from the highest child index down to the lowest, and
                    ' each new element goes to index 0. So elements appear in insertion order: top
                    ' to bottom for Top, and rightmost first for Right.
                    Me.Controls.SetChildIndex(c, 0)
                    ' After SetChildIndex, Count - 1 equals the number of earlier children, so the
                    ' third element added gets 2 and is named with suffix 03.
                    _InsertIndex = Me.Controls.Count - 1

                Case DeviceContainerHostInsertControlMode.Grid
                    ' Cells are scanned column by column, from top to bottom, and the first free
                    ' one is taken; if no cell is free, the control is not placed in the grid but
                    ' is still tracked and renamed below.
                    For clm As Integer = 1 To _matriy_column
                        For row As Integer = 1 To _matriy_row
                            If _matrix(row - 1, clm - 1) Is Nothing Then
                                _matrix(row - 1, clm - 1) = c

                                Dim rowcount = _matriy_row Mod _add_childern_count + 1


                                Dim clmcount As Double = CDbl(_matriy_row Mod _add_childern_count)
                                ' A percent column style is added only when the target column
                                ' differs from the current count, and a row style only when a row
                                ' beyond the current count is reached, so each new column or row
                                ' gets its style on its first use.
                                If Not TableLayoutPanel1.ColumnCount = clm Then
                                    TableLayoutPanel1.ColumnCount = clm
                                    TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, TableLayoutPanel1.Width / rowcount))
                                End If
                                If TableLayoutPanel1.RowCount < row Then
                                    TableLayoutPanel1.RowCount = row
                                    TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, TableLayoutPanel1.Height / 2))
                                End If
                                c.Dock = DockStyle.Fill

                                TableLayoutPanel1.Controls.Add(c, clm - 1, row - 1)

                                ' The index in the table's own collection feeds the name suffix
                                ' below.
                                _InsertIndex = TableLayoutPanel1.Controls.IndexOf(c)
                                GoTo Exitpoint
                            End If
                        Next row
                    Next clm
            End Select
Exitpoint:

            ' A control is tracked only once, even when it is reinserted after being detached.
            If Not __childs.Contains(c) Then __childs.Add(c)

            ' Replaces any name set by the caller with host name, two underscores, type name and a
            ' 1-based two-digit index; for example, host Host1 with a DeviceParameterLabel at
            ' index 0 gives Host1__DeviceParameterLabel01. The Tag mirrors this final name.
            c.Name = String.Format(String.Format("{0}__{1}{2}", Name, c.GetType.Name, (_InsertIndex + 1).ToString("00")))
            c.Font = c.Font
            c.Tag = c.Name
        End Sub
#End Region

#Region "ShowTableLayoutPanel"
        ''' <summary>
        ''' Only in grid mode, and only while the panel is detached, does this dock it to fill the
        ''' host, parent it and make it visible; both build methods call it after inserting their
        ''' elements.
        ''' </summary>
        Friend Sub ShowTableLayoutPanel()
            Select Case InsertControlMode
                Case DeviceContainerHostInsertControlMode.Grid
                    If TableLayoutPanel1.Parent Is Nothing Then
                        TableLayoutPanel1.Dock = DockStyle.Fill
                        TableLayoutPanel1.Parent = Me
                        TableLayoutPanel1.Visible = True
                    End If

            End Select
        End Sub

#End Region

#Region "HideTableLayoutPanel"
        ''' <summary>
        ''' In the dock modes, nothing happens; in grid mode, the panel is detached from the host.
        ''' </summary>
        Friend Sub HideTableLayoutPanel()
            Select Case InsertControlMode
                Case DeviceContainerHostInsertControlMode.Grid
                    TableLayoutPanel1.Parent = Nothing
            End Select
        End Sub

#End Region

#Region "private sub _presentation_SourceObjectRaisingEvent (e As RaiseEventArgs)"

        Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
            If InvokeRequired Then
                ' Re-enters this handler on the UI thread, passing the event arguments as the
                ' single invoke argument, and returns so the work is not done twice.
                Invoke(New System.Threading.WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), {e})
                Return
            End If
            ' Dispatches on the event name; many of the listed names take no action here, and
            ' every event, handled or not, then reaches the overridable hook at the end.
            Select Case e.EventName
                Case Enums.EventName.Disposing
                    DisposeChildren()
                Case Enums.EventName.FileSaveBegin

                    ' The payload is cast directly, so this case relies on FileSaveBegin events
                    ' carrying FileSaveBeginEventArgs.
                    Dim saveArgs = CType(e.e, FileSaveBeginEventArgs)

                    _filesavereason = saveArgs.Reason

                Case Enums.EventName.FileStreamSaveBegin



                    ' Each element that is itself a presentation tool writes its own presentation
                    ' to the save stream; only elements in the current mode's collection are
                    ' visited.
                    For Each c As Control In ControlsEx
                        If TypeOf c Is IDevicePresentationTool Then
                            CType(c, IDevicePresentationTool).Presentation.SaveBeginToStream(CType(e.e, FileStreamSaveBeginEventArgs))
                        End If
                    Next


                    ' Uses the reason stored at FileSaveBegin: only a save that closes the project
                    ' discards the children once they have been written.
                    If _filesavereason = FileSaveReason.CloseProject Then
                        DisposeChildren()
                    End If




                Case Enums.EventName.UpdatePresentation
                    ' A change of the presented object comes as UpdatePresentation; before the
                    ' handle exists the presentation keeps only the latest of these, whatever its
                    ' reason, so each one rebuilds the children for the object presented now.
                    ' Without an object there is nothing to show.
                    If PresentedObject Is Nothing Then
                        RemoveChildren()
                    Else
                        AddChildren()
                    End If
                ' Disconnecting, a sensor reset and stopping the sensor observers all discard the
                ' current children through DisposeChildren.
                Case Enums.EventName.PREPARE_TO_DISCONNECT
                    DisposeChildren()
                Case Enums.EventName.SENSOR_RESET_BEGIN, Enums.EventName.STOP_SENSOR_OBSERVERS
                    DisposeChildren()
                Case Enums.EventName.PARAMETER_UPDATE_BEGIN
                Case Enums.EventName.PARAMETER_UPDATE_END
                Case Enums.EventName.PARAMETER_UPDATE_PROGRESS
                Case Enums.EventName.PID_CONFIGURATION_BEGIN
                Case Enums.EventName.USB_SERVICE_CONNECTED
                Case Enums.EventName.PARAMETER_CHANGED_PROGRESS
                Case Enums.EventName.PARAMETER_READ_BEGIN
                Case Enums.EventName.PARAMETER_READ_END
                Case Enums.EventName.PARAMETER_READ_PROGRESS
                Case Enums.EventName.PARAMETER_WRITE_BEGIN
                Case Enums.EventName.PARAMETER_WRITE_END
                Case Enums.EventName.PARAMETER_WRITE_PROGRESS
                Case Enums.EventName.PARAMETER_UPDATES_END
                Case Enums.EventName.PARAMETER_UPDATES_PROGRESS
                Case Enums.EventName.SENSOR_CHANGED_PROGRESS
                Case Else
                    Dim hmm = e.EventName
            End Select
            _presentation_SourceObjectRaisingEvent_handler(e)
        End Sub

        ''' <summary>
        ''' An empty overridable hook, called on the UI thread after the built-in handling of every
        ''' source-object event.
        ''' </summary>
        Protected Overridable Sub _presentation_SourceObjectRaisingEvent_handler(e As RaiseEventArgs)

        End Sub
#End Region

#Region "PresentationSettingChanged"
        Private Sub _presentation_ToolSettingChanged_2(sender As Object, e As DevicePresentationSettingChangedEventArgs) Handles _presentation.ToolSettingChanged
            ' Only these settings change how elements are created, so they dispose the current
            ' children and let UpdateChildren create new ones with the current ShowOption; other
            ' setting changes are ignored here.
            Select Case e.SettingName
                Case SettingName.ParamContainerShowOption, SettingName.AutoGainControl, SettingName.DeviceParameterContainerShowOptionHide
                    DisposeChildren()
                    UpdateChildren()
            End Select

        End Sub

#End Region

#Region "ControlsEx"
        Public Overridable ReadOnly Property ControlsEx As ControlCollection
            Get
                ' Returns the collection that holds the elements in the current mode; an unknown
                ' mode throws NotImplementedException.
                Select Case InsertControlMode
                    Case DeviceContainerHostInsertControlMode.DockHorizontal, DeviceContainerHostInsertControlMode.DockVertical
                        Return Controls
                    Case DeviceContainerHostInsertControlMode.Grid
                        Return TableLayoutPanel1.Controls
                    Case Else
                        Throw New NotImplementedException
                End Select
            End Get
        End Property

#End Region

#Region "UpdateChildren"

        ''' <summary>
        ''' Unlike AddChildren, this updates in place: first, controls that show none of the
        ''' presented headers are removed (menu strips are kept), then each header reuses its
        ''' existing control with a Refresh or gets a new one, and each control is made visible.
        ''' </summary>
        Protected Overridable Sub UpdateChildren()


            If Me.CanPresentParameters AndAlso Not PresentedParameters Is Nothing Then

                Do
                    ' Each pass finds only the first stray control, so the loop repeats until none
                    ' is left.
                    Dim c = FindPahdByControls(PresentedParameters)
                    If c Is Nothing Then Exit Do
                    RemoveOldElement(c)
                Loop

                Dim _param = PresentedParameters

                _add_childern_count = _param.Length
                Dim add As Integer = 0
                For Each pahd In _param
                    Dim c = FindControlByPahd(pahd)
                    If c Is Nothing Then
                        c = CreateDeviceParameterElement(pahd)
                        ' This name is overwritten by the naming inside InsertNewElement.
                        c.Name = String.Format("{0}_{1}", c.GetType.Name, pahd.ShortName)
                        c.Tag = c.Name
                        InsertNewElement(c)

                    Else
                        c.Refresh()
                    End If
                    c.Visible = True
                    add += 1
                Next
                ShowTableLayoutPanel()
                If Not _menu Is Nothing Then _menu.BringToFront()
            End If
        End Sub
#End Region


#Region "AddChildren"
        ''' <summary>
        ''' Full rebuild: all current children are removed first, then each header gets a tracked
        ''' control that already shows it (while keep-live is on) or a newly created one, and each
        ''' is inserted in header order.
        ''' </summary>
        Protected Overridable Sub AddChildren()
            RemoveChildren()

            If Me.CanPresentParameters AndAlso Not PresentedParameters Is Nothing Then
                Dim _param = PresentedParameters

                _add_childern_count = _param.Length
                For Each pahd In _param
                    ' With __keeplive off, nothing is reused, so every header gets a new element.
                    Dim c As Control = If(__keeplive, FindControlByPahd(pahd, __childs), Nothing)
                    If c Is Nothing Then
                        c = CreateDeviceParameterElement(pahd)
                    End If
                    c.Name = String.Format("{0}", c.GetType.Name)
                    c.Tag = c.Name
                    InsertNewElement(c)
                Next
                ShowTableLayoutPanel()
                If Not _menu Is Nothing Then _menu.BringToFront()
            End If

        End Sub
#End Region

#Region "IsParameterHeaderExists (c As Control, pahd As ParameterHeader, Optional ByVal searchrangeX As ControlCollection = Nothing) As Control"
        ''' <summary>
        ''' Searches the current mode's collection and returns the first control whose presentation
        ''' shows this exact header object.
        ''' </summary>
        Protected Overridable Function FindControlByPahd(pahd As ParameterHeader) As Control
            For Each c As Control In ControlsEx
                If FindControlByPahd(c, pahd) Then Return c
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' The same search over a given list, used by AddChildren to find detached controls that
        ''' can be reused.
        ''' </summary>
        Protected Overridable Function FindControlByPahd(pahd As ParameterHeader, childs As List(Of Control)) As Control
            For Each c In childs
                If FindControlByPahd(c, pahd) Then Return c
            Next
            Return Nothing
        End Function
        Protected Overridable Function FindControlByPahd(c As Control, pahd As ParameterHeader) As Boolean
            ' A match requires the control to be a presentation tool whose presentation is a
            ' DeviceParameterPresentation holding the very same header instance; an equal but
            ' distinct header does not match.
            If TypeOf c Is IDevicePresentationTool AndAlso _
                 TypeOf CType(c, IDevicePresentationTool).Presentation Is DeviceParameterPresentation AndAlso CType(CType(c, IDevicePresentationTool).Presentation, DeviceParameterPresentation).PresentedParameterHeader Is pahd Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' True when the control shows any one of the given headers.
        ''' </summary>
        Protected Overridable Function FindPahdByControl(c As Control, parameters As ParameterHeader()) As Boolean
            For Each p In parameters
                If FindControlByPahd(c, p) Then Return True
            Next
            Return False
        End Function
        Protected Overridable Function FindPahdByControls(parameters As ParameterHeader()) As Control
            ' Returns the first control in the current collection that shows none of the given
            ' headers, skipping menu strips, or Nothing when every control matches.
            For Each c As Control In ControlsEx
                If FindPahdByControl(c, parameters) = False Then
                    If Not TypeOf c Is System.Windows.Forms.MenuStrip Then
                        Return c
                    End If
                End If
            Next
            Return Nothing
        End Function

#End Region


#Region "Create Device ParameterElement"
        ''' <summary>
        ''' The element type follows Settings.ShowOption; the Finally block then copies the
        ''' template's BorderStyle when both the new element and the template are UserControls.
        ''' </summary>
        Protected Overridable Function CreateDeviceParameterElement(pahd As ParameterHeader) As Control
            Dim c As Control = Nothing

            Try
                Select Case Settings.ShowOption

                    Case DeviceParameterContainerToolShowOption.ComboBox
                        c = New DeviceParameterComboBox(pahd)
                    Case DeviceParameterContainerToolShowOption.ComboBoxV2
                        c = New DeviceParameterComboBoxV2(pahd)
                    Case DeviceParameterContainerToolShowOption.NumericUpDown
                        c = New DeviceParameterNumericUpDown(pahd)
                    Case DeviceParameterContainerToolShowOption.Label
                        c = New DeviceParameterLabel(pahd)
                    Case DeviceParameterContainerToolShowOption.TextBox
                        c = New DeviceParameterTextBox(pahd)
                    Case DeviceParameterContainerToolShowOption.Display
                        c = New DeviceParameterDisplay(pahd)
                    Case DeviceParameterContainerToolShowOption.DisplaysWithThresholds
                        c = New DeviceParameterDisplayWithThresholds(pahd)
                    Case DeviceParameterContainerToolShowOption.Template
                        If DeviceParameterElementTemplate Is Nothing Then
                            ' With the Template option but no template set, the element falls back
                            ' to a label.
                            c = New DeviceParameterLabel(pahd)
                        Else
                            ' A new instance of the template's runtime type is created, which
                            ' needs a public constructor taking a ParameterHeader; the template
                            ' object itself is never inserted.
                            c = Activator.CreateInstance(DeviceParameterElementTemplate.GetType, pahd)
                        End If
                    Case Else
                        Throw New NotImplementedException
                End Select

            Finally
                ' This also runs when construction throws; c is then still Nothing, the type test
                ' fails, and the exception propagates.
                If TypeOf c Is UserControl AndAlso TypeOf DeviceParameterElementTemplate Is UserControl Then
                    CType(c, UserControl).BorderStyle = CType(DeviceParameterElementTemplate, UserControl).BorderStyle
                End If
            End Try
            Return c
        End Function
#End Region

#Region "DeviceParameterElementTemplate"
        ''' <summary>
        ''' The template is used only for its runtime type and its BorderStyle in
        ''' CreateDeviceParameterElement.
        ''' </summary>
        Private _DeviceParameterElementtemplate As IDevicePresentationTool
        Public Overridable Property DeviceParameterElementTemplate As IDevicePresentationTool
            Get
                Return _DeviceParameterElementtemplate
            End Get
            Set(value As IDevicePresentationTool)
                _DeviceParameterElementtemplate = value
            End Set
        End Property

#End Region

#Region "private sub _live dispose"
        Friend Sub dispose_live()
            ' Every tracked control is disposed, parented or detached, and the list is then
            ' dropped; DisposeChildren checks for Nothing because of this.
            If Not __childs Is Nothing Then
                For Each c As Control In __childs
                    c.Dispose()
                Next
                __childs = Nothing
            End If
        End Sub
#End Region

#Region "class TableLayoutPanelEx"
        ''' <summary>
        ''' TableLayoutPanel with double buffering, painting done entirely in WM_PAINT, and full
        ''' redraw on resize, which cuts flicker when many elements are laid out.
        ''' </summary>
        Public Class TableLayoutPanelEx
            Inherits TableLayoutPanel
            Public Sub New()
                DoubleBuffered = True
                SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                         ControlStyles.UserPaint Or _
                         ControlStyles.OptimizedDoubleBuffer, True)
                ResizeRedraw = True

            End Sub
        End Class
#End Region
    End Class

End Namespace
