' Lists one row per trend channel of a point-stream viewer. For each channel it shows the colour,
' name, visibility and Y-scaling cells. It also shows the sample nearest the mouse, or the
' copy-clip sample: its number, time, value and the time gap to the previous unflagged point.
' SetViewer and SetExplorer attach the grid, and SetState clears and rebuilds all columns and
' rows, letting the viewer's Reader add its own when it implements IPointStreamInfo. Viewer events
' update single cells, while grid edits push visibility, channel selection and the comment draw
' tool back to the viewer. The shared _BlockEvents flag is raised around programmatic changes so
' neither side echoes the other's updates back.
Imports DALDATOR.Core
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures
Imports System.ComponentModel

<DebuggerDisplay("{ToString}"), ToolboxBitmap(GetType(DataGridView))> _
Partial Public Class DaldatorPointStreamTrendViewerDGV
    Inherits DataGridView
    Implements IPointStreamInfo
    Implements ILanguageProperty

#Region "construction"
    ''' <summary>
    ''' Each constructor attaches CellValueChanged by AddHandler rather than a Handles clause, so a
    ''' new constructor must repeat that line or visibility edits will not reach the channels.
    ''' </summary>
    Public Sub New()
        createInstance(Nothing, Nothing)
        AddHandler Me.CellValueChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_CellValueChanged
    End Sub
    Public Sub New(ByVal viewer As IPointStreamViewerOffline)
        createInstance(viewer, Nothing)
        AddHandler Me.CellValueChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_CellValueChanged
    End Sub
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        createInstance(Nothing, explorer)
        AddHandler Me.CellValueChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_CellValueChanged
    End Sub
    ''' <summary>
    ''' Shared setup for the constructors. The viewer is set before the explorer, and the explorer's
    ''' selected viewer then replaces it when an explorer is given. The closing
    ''' PerformLanguageChanged raises _LanguageChanged, whose handler loads the header texts and
    ''' calls SetState, so the grid is built with the right captions.
    ''' </summary>
    Private Sub createInstance(ByVal viewer As IPointStreamViewerOffline, ByVal explorer As IPointStreamViewerExplorer)
        Me.BorderStyle = Windows.Forms.BorderStyle.None
        Me.SetViewer(viewer)
        Me.SetExplorer(explorer)
        Me.PerformLanguageChanged()
    End Sub
#End Region
#Region "dispose"
    ''' <summary>
    ''' Detaching through SetViewer and SetExplorer clears the WithEvents fields, which unhooks
    ''' every Handles-based handler from the viewer and explorer. SetViewer also removes the manual
    ''' MouseMove handler. Both happen before the base class releases the grid.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Me.SetViewer(Nothing)
        Me.SetExplorer(Nothing)
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "private variables"
    ''' <summary>
    ''' WithEvents: assigning a new value automatically moves the Handles-based event handlers below
    ''' to the new object.
    ''' </summary>
    Private WithEvents _explorer As IPointStreamViewerExplorer
    Private WithEvents _viewer As IPointStreamViewerOffline


    ''' <summary>
    ''' Last sample index shown per channel, in channel order. SetStateDataGridViewCells compares
    ''' against it and only rewrites rows whose index changed. It is refilled with
    ''' Helper.Constants.OutOfRange whenever rows are rebuilt.
    ''' </summary>
    Private _IndexArray As New List(Of Integer)
    ''' <summary>
    ''' Raised while the grid or viewer is changed from code, so that the resulting grid and viewer
    ''' events return without acting on them.
    ''' </summary>
    Private _BlockEvents As Boolean
    Private _SpecialColumnName As New PointStreamTrendDataGridViewSpecialColumnName

    ''' <summary>
    ''' Draw area of a comment-capable viewer. It is held WithEvents so that tool changes made on
    ''' the viewer side are mirrored into the comment column.
    ''' </summary>
    Private WithEvents _DrawArea As IDrawAreaBase

    ''' <summary>
    ''' Captions of the comment combo box. OnCellValueChanged_Comment maps a chosen item back to a
    ''' DrawToolType by comparing against these same strings, so items and mapping must stay in
    ''' step.
    ''' </summary>
    Private _msgCommentTitle As String = "Add comment"
    Private _msgCommentOff As String = "Off"
    Private _msgAddCommentPointer As String = DrawToolType.Pointer.ToString
    Private _msgAddCommentPoint As String = DrawToolType.DrawPoint.ToString
    Private _msgAddCommentLabel As String = DrawToolType.DrawCaption.ToString
    Private _msgAddCommentRectangle As String = DrawToolType.DrawRectangle.ToString
    Private _msgAddCommentEllipse As String = DrawToolType.DrawEllipse.ToString
    Private _imageAddComment As Bitmap = My.Resources.AddComment_16

    ''' <summary>
    ''' Earliest time the throttled Refresh(Boolean) may repaint again.
    ''' </summary>
    Private _refreshDate As DateTime
    ''' <summary>
    ''' True while the mouse is held down on a Y-scaling control; the Refresh override does nothing
    ''' until the button is released.
    ''' </summary>
    Private _blockRefresh As Boolean
    ''' <summary>
    ''' True only during the base OnCellMouseDown for a header click, so the resulting
    ''' SelectionChanged is ignored.
    ''' </summary>
    Private _SortingRunning As Boolean

    Private WithEvents _CheckBoxHeaderCell As DataGridViewCheckBoxHeaderCell
    ''' <summary>
    ''' Set while visibility is pushed to all channels from the header check box, so the viewer's
    ''' ChannelVisibleChanged events are not turned back into cell updates.
    ''' </summary>
    Private _IsBusy_CheckBoxHeaderCell As Boolean

    Private _Language As ILanguage

    Private _msgNr As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelNumber.ToString
    Private _msgColor As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelColor.ToString
    Private _msgTime As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleDate.ToString
    Private _msgFrom As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingFrom.ToString
    Private _msgName As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelName.ToString
    ''' <summary>
    ''' Replace with Nothing removes the text, so the enum name "SampleNr" becomes the caption
    ''' "Sample".
    ''' </summary>
    Private _msgSampleNr As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleNr.ToString.Replace("Nr", Nothing)
    Private _msgValue As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleValue.ToString
    Private _msgTo As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingTo.ToString
    Private _msgVisible As String = Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelVisible.ToString


    ''' <summary>
    ''' Y-scaling controls of the explorer. Their mouse buttons pause and resume grid repainting
    ''' while the user drags a scale.
    ''' </summary>
    Private WithEvents _yScalingR As Control
    Private WithEvents _yScalingL As Control
#End Region
#Region "viewer events"
    ''' <summary>
    ''' Follows the explorer's selection by switching the grid to the newly selected viewer, which
    ''' rebuilds everything via SetViewer.
    ''' </summary>
    Private Sub _ViewerExplorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _explorer._SelectedViewerChanged
        If Me._BlockEvents Then Exit Sub
        Call Me.SetViewer(Me._explorer.SelectedViewer)
    End Sub
    Private Sub _viewer__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._Closed
        Call Me.SetState()
    End Sub
    Private Sub _Viewer__LogoDisposing(ByVal sender As Object, ByVal e As PointStreamViewerOfflineCancelEventArgs) Handles _viewer._LogoDisposing

    End Sub
    ''' <summary>
    ''' Live sample updates only apply in Online and Demo mode. The event is also ignored unless it
    ''' comes for the channel the viewer reports as LastChannel(UniqueState.Unique). Invoke runs the
    ''' cell update synchronously on the UI thread when the event arrives from another thread.
    ''' </summary>
    Private Sub _Viewer__Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs) Handles _viewer._Sampled
        If Me._BlockEvents Then Exit Sub
        If e.Channel Is Nothing Then Exit Sub

        Select Case DirectCast(Me.Viewer, IOsiControl).OpenMode
            Case OsiOpenMode.Online, OsiOpenMode.Demo
            Case OsiOpenMode.Offline
                Exit Sub
            Case Else
                Exit Sub
        End Select

        If e.Channel IsNot DirectCast(Me.Viewer, IOsiControl).LastChannel(UniqueState.Unique) Then Exit Sub

        If Me.InvokeRequired Then
            Me.Invoke(New Threading.ThreadStart(AddressOf Me.SetStateDataGridViewCells))
        Else
            Call Me.SetStateDataGridViewCells()
        End If
    End Sub
    ''' <summary>
    ''' Attached by hand in SetViewer, so moving the mouse over the viewer re-reads the nearest
    ''' sample of every channel.
    ''' </summary>
    Private Sub _ViewerControl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Me._BlockEvents Then Exit Sub
        Call Me.SetStateDataGridViewCells()
    End Sub
    ''' <summary>
    ''' BeginInvoke queues the repaint without waiting when the event comes from a worker thread.
    ''' </summary>
    Private Sub _ViewerControl__RangeYoverridedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._RangeYoverridedChanged
        If Me._BlockEvents Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Threading.ThreadStart(AddressOf Me.Refresh))
        Else
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Repaints only for Y-axis range changes raised by a channel control. Other directions and
    ''' sources are ignored.
    ''' </summary>
    Private Sub _ViewerControl__RangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _viewer._RangeTotalChanged
        If Me._BlockEvents Then Exit Sub
        If Me._SpecialColumnName Is Nothing Then Exit Sub
        If e.Direction <> Axis.Y Then Exit Sub
        If Not e.IsChannelControl Then Exit Sub
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Setting the same explorer again does nothing. A new explorer pulls its SelectedViewer in
    ''' through SetViewer, and clearing it also clears the viewer. The Y-scaling controls are then
    ''' rebound to the new explorer.
    ''' </summary>
    Public Sub SetExplorer(ByVal value As IPointStreamViewerExplorer)
        If Me._explorer Is value Then Exit Sub
        Me._explorer = value
        If value Is Nothing Then
            Me.SetViewer(Nothing)
        Else
            Me.SetViewer(value.SelectedViewer)
        End If
        Call Me.setExplorer_yScalingMouse(value)
    End Sub
    ''' <summary>
    ''' Attaching the same viewer again is a no-op. The MouseMove handler is removed before it is
    ''' added, so repeated attachment never subscribes it twice. The order that follows matters: the
    ''' index cache is reset first, then the comment draw area follows the new viewer, and finally
    ''' SetState rebuilds columns and rows for it.
    ''' </summary>
    Public Sub SetViewer(ByVal value As IPointStreamViewerOffline)
        If Me._viewer Is value Then Exit Sub
        If Me._viewer IsNot Nothing Then
            RemoveHandler DirectCast(Me._viewer, Control).MouseMove, AddressOf Me._ViewerControl_MouseMove
        End If
        Me._viewer = value
        If Me._viewer IsNot Nothing Then
            RemoveHandler DirectCast(Me._viewer, Control).MouseMove, AddressOf Me._ViewerControl_MouseMove
            AddHandler DirectCast(Me._viewer, Control).MouseMove, AddressOf Me._ViewerControl_MouseMove
        End If
        Call Me.createIndexArray()
        Call Me.OnSetViewerControl_Comment(value)
        Call Me.SetState()
    End Sub
#End Region
#Region "private methods"
    ''' <summary>
    ''' Builds one OutOfRange entry per channel of a successfully loaded viewer. With no viewer or a
    ''' failed load the list stays empty, and SetStateDataGridViewCells then skips its work because
    ''' the count no longer matches the trend channels.
    ''' </summary>
    Private Sub createIndexArray()
        Me._IndexArray = New List(Of Integer)
        If Me._viewer Is Nothing Then Exit Sub
        If Not Me._viewer.IsLoadSuccess Then Exit Sub
        For i As Integer = 1 To Me._viewer.OsiChannels.Count
            Me._IndexArray.Add(Helper.Constants.OutOfRange)
        Next
    End Sub
    ''' <summary>
    ''' Rows and columns are created only by code, so adding, deleting and reordering are switched
    ''' off. Only column widths stay user-adjustable.
    ''' </summary>
    Protected Overridable Sub SetDefaultProperties()
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.AllowUserToOrderColumns = False
        Me.AllowUserToResizeColumns = True
        Me.AllowUserToResizeRows = False
        Me.MultiSelect = False
        Me.ShowCellToolTips = False
    End Sub

    ''' <summary>
    ''' When called off the UI thread, this marshals a call to SetState, which calls back here on
    ''' the UI thread while rebuilding. On the UI thread it empties rows, columns and the index
    ''' cache.
    ''' </summary>
    Private Sub ClearColumnsRows()
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Threading.ThreadStart(AddressOf Me.SetState))
            Catch ex As Exception
                Call Basics.HandleException(Me, ex)
            End Try
        Else
            If Me.Rows.Count > 0 Then Me.Rows.Clear()
            If Me.Columns.Count > 0 Then Me.Columns.Clear()
            If Me._IndexArray.Count > 0 Then Me._IndexArray.Clear()
        End If
    End Sub
    Public ReadOnly Property Viewer() As IPointStreamViewerOffline
        <DebuggerNonUserCode()> _
        Get
            Return Me._viewer
        End Get
    End Property

    ''' <summary>
    ''' Columns.Add(name, header) makes the column Name equal to dataPropertyName, which is why
    ''' other methods can look columns up by the special column names. The scaling columns get their
    ''' own cell templates so SetStateDataGridViewRows can bind each of those cells to its channel.
    ''' </summary>
    Private Sub AddColumn(ByVal dataPropertyName As String, ByVal headerText As String, ByVal [readOnly] As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal AutoSizeMode As DataGridViewAutoSizeColumnMode)
        Me.Columns.Add(dataPropertyName, headerText)
        With Me.Columns(Me.Columns.Count - 1)
            .DataPropertyName = dataPropertyName
            .ToolTipText = dataPropertyName
            .HeaderText = headerText
            Select Case dataPropertyName
                Case Me._SpecialColumnName.ScalingFrom
                    .CellTemplate = New FromDataGridViewTextBoxCell
                Case Me._SpecialColumnName.ScalingTo
                    .CellTemplate = New ToDataGridViewTextBoxCell
            End Select
            .ReadOnly = [readOnly]
            .DefaultCellStyle.Alignment = alignment
            .AutoSizeMode = AutoSizeMode
            .DataPropertyName = dataPropertyName
            .AutoSizeMode = AutoSizeMode
        End With
    End Sub
    ''' <summary>
    ''' Only one check-box column carries the header cell. Its header is kept in _CheckBoxHeaderCell
    ''' and hooked WithEvents, so clicking it toggles every channel at once.
    ''' </summary>
    Private Sub AddCheckBoxColumn(ByVal dataPropertyName As String, ByVal headerText As String, ByVal alignment As DataGridViewContentAlignment, ByVal AutoSizeMode As DataGridViewAutoSizeColumnMode)
        Dim column As New DataGridViewCheckBoxColumn
        column.Name = dataPropertyName
        column.DataPropertyName = dataPropertyName
        column.DefaultCellStyle.Alignment = alignment
        column.AutoSizeMode = AutoSizeMode
        Me._CheckBoxHeaderCell = New DataGridViewCheckBoxHeaderCell
        Me._CheckBoxHeaderCell.CheckBoxAlignment = HorizontalAlignment.Left
        column.HeaderCell = Me._CheckBoxHeaderCell
        column.HeaderText = headerText
        column.ToolTipText = dataPropertyName
        Me.Columns.Add(column)
    End Sub
    Private Sub AddComboBoxColumn(ByVal dataPropertyName As String, ByVal headerText As String, ByVal alignment As DataGridViewContentAlignment, ByVal AutoSizeMode As DataGridViewAutoSizeColumnMode)
        Dim column As New DataGridViewComboBoxColumn
        column.Name = dataPropertyName
        column.DataPropertyName = dataPropertyName
        column.HeaderText = headerText
        column.ToolTipText = dataPropertyName
        column.DefaultCellStyle.Alignment = alignment
        column.AutoSizeMode = AutoSizeMode
        Me.Columns.Add(column)
    End Sub
    Private Sub DaldatorPointStreamTrendViewerDGV_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles Me.CellPainting

    End Sub
#End Region

#Region "property _comment"
    ''' <summary>
    ''' Resets the comment captions to their built-in defaults (the Off entry becomes empty) and
    ''' then lets the language replace each one, using the default as the fallback.
    ''' </summary>
    Protected Overridable Sub OnLanguageChanged_Comment(ByVal e As LanguageChangedEventArgs)
        Me._msgCommentTitle = "Add comment"
        Me._msgCommentOff = ""
        Me._msgAddCommentPointer = "Edit"
        Me._msgAddCommentPoint = DrawToolType.DrawPoint.ToString
        Me._msgAddCommentLabel = DrawToolType.DrawCaption.ToString
        Me._msgAddCommentRectangle = DrawToolType.DrawRectangle.ToString
        Me._msgAddCommentEllipse = DrawToolType.DrawEllipse.ToString

        If e.Language IsNot Nothing Then

            Me._msgCommentTitle = e.Language.Get(Translate.trAddComment, Me._msgCommentTitle)
            Me._msgCommentOff = e.Language.Get(Translate.trOff, Me._msgCommentOff)
            Me._msgAddCommentPointer = e.Language.Get(Translate.trAddCommentEdit, Me._msgAddCommentPointer)
            Me._msgAddCommentPoint = e.Language.Get(Translate.trAddCommentPoint, Me._msgAddCommentPoint)
            Me._msgAddCommentLabel = e.Language.Get(Translate.trAddCommentCaption, Me._msgAddCommentLabel)
            Me._msgAddCommentRectangle = e.Language.Get(Translate.trAddCommentRectangle, Me._msgAddCommentRectangle)
            Me._msgAddCommentEllipse = e.Language.Get(Translate.trAddCommentEllipse, Me._msgAddCommentEllipse)

        End If

    End Sub
    ''' <summary>
    ''' Returns True to tell DataGridView1_CellContentClick to stop: either events are blocked or
    ''' the click was in the comment column. A Nothing column yields False.
    ''' </summary>
    Protected Overridable Function OnCellContentClick_Comment(ByVal e As DataGridViewCellEventArgs) As Boolean
        If Me._BlockEvents Then Return True

        If Me.Columns(e.ColumnIndex) Is Nothing Then Return False
        If Me.Columns(e.ColumnIndex).DataPropertyName = Me._SpecialColumnName.Comment Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns True when the change was consumed here, which makes the CellValueChanged handler
    ''' exit. That includes every change while _BlockEvents is set. A text that matches no caption
    ''' leaves tool at its default value.
    ''' </summary>
    Protected Overridable Function OnCellValueChanged_Comment(ByVal e As DataGridViewCellEventArgs) As Boolean
        If Me._BlockEvents Then Return True
        If Me.Columns(e.ColumnIndex) Is Nothing Then Return False
        If Not Me.Columns(e.ColumnIndex).DataPropertyName = Me._SpecialColumnName.Comment Then Return False
        If Me.ViewerComment Is Nothing Then Return False

        Dim tool As DrawToolType
        Select Case Me.CurrentCell.Value
            Case Me._msgCommentOff
                tool = DrawToolType.None
            Case Me._msgAddCommentPointer
                tool = DrawToolType.Pointer
            Case Me._msgAddCommentPoint
                tool = DrawToolType.DrawPoint
            Case Me._msgAddCommentLabel
                tool = DrawToolType.DrawCaption
            Case Me._msgAddCommentRectangle
                tool = DrawToolType.DrawRectangle
            Case Me._msgAddCommentEllipse
                tool = DrawToolType.DrawEllipse
        End Select

        ' The row's Tag is the channel set in SetStateDataGridViewRows; a row without one is
        ' treated as handled but changes nothing.
        Dim channel As IOsiChannel = Nothing
        If TypeOf Me.CurrentRow.Tag Is IOsiChannel Then
            channel = DirectCast(Me.CurrentRow.Tag, IOsiChannel)
        End If
        If channel Is Nothing Then Return True

        ' Selecting the channel and switching the tool raise viewer and draw-area events. Blocking
        ' events here stops those events from rewriting the combo box mid-edit.
        Try
            Me._BlockEvents = True
            Me.Viewer.SelectChannel(channel)
            Me.ViewerComment.ActiveTool(channel.Unique) = tool
        Finally
            Me._BlockEvents = False
        End Try

        ' Off and Edit show the same tool on every row. A drawing tool is shown only on matching
        ' rows, and the other rows show Off.
        Select Case tool
            Case DrawToolType.None, DrawToolType.Pointer
                Me.SetState_Comment_Rows()
            Case Else
                Me.SetState_Comment_Sync()
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Returns True when the current cell is in the comment column, so the selection handler leaves
    ''' channel selection alone while the combo box is used.
    ''' </summary>
    Protected Overridable Function OnSelectionChanged_Comment(ByVal e As System.EventArgs) As Boolean
        If Me._BlockEvents Then Return True
        If Me.CurrentCell IsNot Nothing Then
            If Me.Columns(Me.CurrentCell.ColumnIndex).DataPropertyName = Me._SpecialColumnName.Comment Then
                Return True
            End If
        End If
        Return False
    End Function
    Protected Overridable Function OnCurrentCellDirtyStateChanged_Comment(ByVal e As System.EventArgs) As Boolean

    End Function
    ''' <summary>
    ''' Only viewers implementing IPointStreamViewerComment provide a draw area. Any other viewer,
    ''' or Nothing, clears _DrawArea and with it the tool-change handler.
    ''' </summary>
    Protected Sub OnSetViewerControl_Comment(ByVal value As IPointStreamViewerOffline)
        If Not TypeOf value Is IPointStreamViewerComment Then
            Me._DrawArea = Nothing
        Else
            Me._DrawArea = DirectCast(DirectCast(value, IPointStreamViewerComment), ICarSystem).DrawArea
        End If
    End Sub
    ''' <summary>
    ''' Mirrors a tool change made on the viewer side into the comment column, using the same
    ''' Off/Edit versus drawing-tool split as OnCellValueChanged_Comment.
    ''' </summary>
    Private Sub _DrawAreaFile__ActiveToolChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DrawArea._ActiveToolChanged
        If Me._BlockEvents Then Exit Sub
        If Me.ViewerComment Is Nothing Then Exit Sub

        Select Case Me.ViewerComment.ActiveTool
            Case DrawToolType.None, DrawToolType.Pointer
                Me.SetState_Comment_Rows()
            Case Else
                Me.SetState_Comment_Sync()
        End Select
    End Sub
    ''' <summary>
    ''' Adds nothing when the viewer cannot take comments, so the Comment column only exists for
    ''' comment-capable viewers.
    ''' </summary>
    Protected Sub AddCommentColumn()
        If Me.ViewerComment Is Nothing Then Return

        Call Me.AddComboBoxColumn(Me._SpecialColumnName.Comment, Me._msgCommentTitle, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
        Call Me.InitComboBoxComment(DirectCast(Me.Columns(Me.Columns.Count - 1), DataGridViewComboBoxColumn))

    End Sub
    ''' <summary>
    ''' The order of items here is the order shown in the drop-down. Each item must equal a string
    ''' tested in OnCellValueChanged_Comment and SetState_Comment_Row.
    ''' </summary>
    Protected Overridable Sub InitComboBoxComment(ByVal column As DataGridViewComboBoxColumn)
        column.Items.Clear()
        column.Items.Add(Me._msgCommentOff)
        column.Items.Add(Me._msgAddCommentPointer)
        column.Items.Add(Me._msgAddCommentPoint)
        column.Items.Add(Me._msgAddCommentLabel)
        column.Items.Add(Me._msgAddCommentRectangle)
        column.Items.Add(Me._msgAddCommentEllipse)
    End Sub
    ''' <summary>
    ''' Passing Nothing for off means False, so every row shows the viewer's current tool.
    ''' </summary>
    Protected Sub SetState_Comment_Rows()
        If Me.ViewerComment Is Nothing Then Exit Sub
        Dim row As DataGridViewRow
        For Each row In Me.Rows
            Call SetState_Comment_Row(row, Nothing)
        Next
    End Sub
    ''' <summary>
    ''' A row shows the active tool when its channel's Unique equals ViewerComment.IsUnique. Every
    ''' other row is set to the Off caption.
    ''' </summary>
    Protected Sub SetState_Comment_Sync()
        Dim isunique As Boolean = Me.ViewerComment.IsUnique
        Dim row As DataGridViewRow
        For Each row In Me.Rows
            If TypeOf row.Tag Is IOsiChannel Then
                Call SetState_Comment_Row(row, Not (DirectCast(row.Tag, IOsiChannel).Unique = isunique))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Raises _BlockEvents so writing the cell does not run OnCellValueChanged_Comment again. The
    ''' Finally block resets the flag to False even on the early exits.
    ''' </summary>
    Protected Sub SetState_Comment_Row(ByVal row As DataGridViewRow, Optional ByVal off As Boolean = Nothing)
        Dim value As String
        Try
            Me._BlockEvents = True
            If Me.ViewerComment Is Nothing Then Exit Sub
            If Me.ViewerComment.IsClosing Then Exit Sub

            If off Then
                value = Me._msgCommentOff
            Else
                Select Case Me.ViewerComment.ActiveTool
                    Case DrawToolType.DrawCaption
                        value = Me._msgAddCommentLabel
                    Case DrawToolType.DrawPoint
                        value = Me._msgAddCommentPoint
                    Case DrawToolType.Pointer
                        value = Me._msgAddCommentPointer
                    Case DrawToolType.DrawRectangle
                        value = Me._msgAddCommentRectangle
                    Case DrawToolType.DrawEllipse
                        value = Me._msgAddCommentEllipse
                    Case Else
                        value = Me._msgCommentOff
                End Select
            End If

            ' The value goes into the cell at position 4 of the row, and only when a column named
            ' for the comment exists.
            If Me.Columns(Me._SpecialColumnName.Comment) IsNot Nothing Then
                row.Cells(4).Value = value
            End If
        Finally
            Me._BlockEvents = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Nothing unless the current viewer implements IPointStreamViewerComment. Every comment method
    ''' checks this before acting.
    ''' </summary>
    Public ReadOnly Property ViewerComment() As IPointStreamViewerComment
        <DebuggerNonUserCode()> _
        Get
            If Not TypeOf Me.Viewer Is IPointStreamViewerComment Then Return Nothing
            Return DirectCast(Me.Viewer, IPointStreamViewerComment)
        End Get
    End Property
#End Region
#Region "implements IPointStreamInfo"
    ''' <summary>
    ''' Online and Demo viewers get no Comment or SampleNr column. Columns are added in the enum's
    ''' value order, skipping hidden names. AutoResizeColumns runs first and then the fixed widths
    ''' are applied, so the widths below win for each column that exists.
    ''' </summary>
    Public Overridable Sub SetStateDataGridViewColumns(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal language As ILanguage) Implements IPointStreamInfo.SetStateDataGridViewColumns
        Dim hidden As New List(Of String)
        If Me._viewer IsNot Nothing Then
            Select Case DirectCast(Me._viewer, IOsiControl).OpenMode
                Case OsiOpenMode.Offline, OsiOpenMode.History
                Case OsiOpenMode.Online, OsiOpenMode.Demo
                    hidden.Add(Enums.PointStreamTrendDataGridViewSpecialColumnName.Comment.ToString)
                    hidden.Add(Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleNr.ToString)
            End Select
        End If
        For Each value As Enums.PointStreamTrendDataGridViewSpecialColumnName In [Enum].GetValues(GetType(Enums.PointStreamTrendDataGridViewSpecialColumnName))
            If hidden.Contains(value.ToString) Then Continue For
            Select Case value
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelNumber
                    Me.AddColumn(value.ToString, Me._msgNr, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.Comment
                    Call Me.AddCommentColumn()
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelVisible
                    Me.AddCheckBoxColumn(value.ToString, Me._msgVisible, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelName
                    Me.AddColumn(value.ToString, Me._msgName, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ChannelColor
                    Me.AddColumn(value.ToString, Me._msgColor, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingFrom
                    Me.AddColumn(value.ToString, Me._msgFrom, False, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.ScalingTo
                    Me.AddColumn(value.ToString, Me._msgTo, False, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleNr
                    Me.AddColumn(value.ToString, Me._msgSampleNr, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.tDelta
                    ' The time-gap column has a fixed header that is not translated.
                    Me.AddColumn(value.ToString, "∆t", True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleDate
                    Me.AddColumn(value.ToString, Me._msgTime, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
                Case Enums.PointStreamTrendDataGridViewSpecialColumnName.SampleValue
                    Me.AddColumn(value.ToString, Me._msgValue, True, DataGridViewContentAlignment.MiddleLeft, DataGridViewAutoSizeColumnMode.Fill)
            End Select
        Next

        Me.AutoResizeColumns()

        If Me.Columns(Me._SpecialColumnName.ChannelColor) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ChannelColor).Width = 30
        If Me.Columns(Me._SpecialColumnName.ChannelVisible) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ChannelVisible).Width = 30
        If Me.Columns(Me._SpecialColumnName.ChannelNumber) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ChannelNumber).Width = 40
        If Me.Columns(Me._SpecialColumnName.SampleNr) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.SampleNr).Width = 40
        If Me.Columns(Me._SpecialColumnName.tDelta) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.tDelta).Width = 40
        If Me.Columns(Me._SpecialColumnName.ChannelName) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ChannelName).Width = 90
        If Me.Columns(Me._SpecialColumnName.Comment) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.Comment).Width = 90
        If Me.Columns(Me._SpecialColumnName.ScalingFrom) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ScalingFrom).Width = 60
        If Me.Columns(Me._SpecialColumnName.ScalingTo) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.ScalingTo).Width = 60
        If Me.Columns(Me._SpecialColumnName.SampleDate) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.SampleDate).Width = 110
        If Me.Columns(Me._SpecialColumnName.SampleValue) IsNot Nothing Then Me.Columns(Me._SpecialColumnName.SampleValue).Width = 110
    End Sub
    ''' <summary>
    ''' Creates one row per channel, in channel order, so row index and channel index match. That
    ''' match is relied on by SetStateCheckBoxCell and the selected-channel handler.
    ''' SelectionChanged is detached while each row is added, so a new row cannot select a channel.
    ''' Sample cells start empty and are filled by SetStateDataGridViewCells.
    ''' </summary>
    Public Sub SetStateDataGridViewRows(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData) Implements IPointStreamInfo.SetStateDataGridViewRows
        Dim index As Integer
        With openData
            For index = 1 To sender.OsiChannelCount
                RemoveHandler Me.SelectionChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_SelectionChanged
                Rows.Add(New DataGridViewRow)
                Me.Rows((index - 1)).Tag = DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1))
                AddHandler Me.SelectionChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_SelectionChanged

                If Me.Columns(Me._SpecialColumnName.ChannelVisible) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.ChannelVisible).Value = DirectCast(DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1)), Control).Visible

                If Me.Columns(Me._SpecialColumnName.ChannelNumber) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.ChannelNumber).Value = index

                If Me.Columns(Me._SpecialColumnName.ChannelName) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.ChannelName).Value = DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1)).RangeYtext

                ' The scaling cells are only bound when they are of the custom types set as
                ' templates in AddColumn.
                If Me.Columns(Me._SpecialColumnName.ScalingFrom) IsNot Nothing Then
                    If TypeOf Me.Rows((index - 1)).Cells(specialColumnName.ScalingFrom) Is FromDataGridViewTextBoxCell Then
                        DirectCast(Me.Rows((index - 1)).Cells(specialColumnName.ScalingFrom), FromDataGridViewTextBoxCell).SetOsiChannel(Me.Viewer, DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1)))
                    End If
                End If

                If Me.Columns(Me._SpecialColumnName.ScalingTo) IsNot Nothing Then
                    If TypeOf Me.Rows((index - 1)).Cells(specialColumnName.ScalingTo) Is ToDataGridViewTextBoxCell Then
                        DirectCast(Me.Rows((index - 1)).Cells(specialColumnName.ScalingTo), ToDataGridViewTextBoxCell).SetOsiChannel(Me.Viewer, DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1)))
                    End If
                End If

                If Me.Columns(Me._SpecialColumnName.SampleDate) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.SampleDate).Value = ""
                If Me.Columns(Me._SpecialColumnName.SampleValue) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.SampleValue).Value = ""

                If Me.Columns(Me._SpecialColumnName.ChannelColor) IsNot Nothing Then
                    With DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(index - 1)).Pen
                        Call setStateColorCell(Me.Rows(index - 1).Cells(specialColumnName.ChannelColor), .Color)
                    End With
                End If
                If Me.Columns(Me._SpecialColumnName.SampleNr) IsNot Nothing Then Me.Rows((index - 1)).Cells(specialColumnName.SampleNr).Value = ""

            Next

            ' Clearing the current cell leaves no row highlighted after the rebuild. The check
            ' boxes and the header cell are then synchronised with the channels' actual
            ' visibility.
            Me.CurrentCell = Nothing
            Call Me.SetStateCheckBoxCell()
            Call Me.SetStateCheckBoxHeaderCell()
        End With
    End Sub
    ''' <summary>
    ''' The cell shows no text, only the pen colour as background. The selection background uses the
    ''' same colour so a selected row does not hide it. The whole row's text is drawn in the channel
    ''' colour.
    ''' </summary>
    Private Sub setStateColorCell(ByVal cell As DataGridViewCell, ByVal value As Color)
        cell.Value = ""
        cell.Style.ForeColor = Color.Red
        cell.Style.BackColor = value
        cell.Style.SelectionForeColor = Color.Red
        cell.Style.SelectionBackColor = value
        Me.Rows(cell.RowIndex).DefaultCellStyle.ForeColor = value
    End Sub
    ''' <summary>
    ''' Copies each channel control's Visible into its row's check box. Both flags are raised around
    ''' each write so the CellValueChanged handler exits early and the value is not written back to
    ''' the channel. The loop stops at the last existing row when there are fewer rows than
    ''' channels.
    ''' </summary>
    Public Sub SetStateCheckBoxCell()

        If Me._viewer Is Nothing Then Exit Sub
        If DirectCast(Me._viewer, ITrendControl).TrendChannels Is Nothing Then Exit Sub

        Dim _Index As Integer
        For _Index = 1 To DirectCast(Me._viewer, ITrendControl).TrendChannels.Count
            Try
                Me._IsBusy_CheckBoxHeaderCell = True
                Me._BlockEvents = True
                If Me.Rows.Count < _Index Then Exit For
                If Me.Columns(Me._SpecialColumnName.ChannelVisible) IsNot Nothing Then
                    Me.Rows(_Index - 1).Cells(Me._SpecialColumnName.ChannelVisible).Value = DirectCast(Me.Rows(_Index - 1).Tag, Control).Visible
                End If
            Finally
                Me._IsBusy_CheckBoxHeaderCell = Nothing
                Me._BlockEvents = Nothing
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Counts the visible channels to pick the header state. For example, 0 of 5 gives Unchecked, 5
    ''' of 5 gives Checked and 3 of 5 gives Indeterminate. With no channels, the first case matches
    ''' and the state is Unchecked. The click handler is detached while the state is set and
    ''' reattached in Finally, so this update is not taken as a user click.
    ''' </summary>
    Public Sub SetStateCheckBoxHeaderCell()

        If Me._CheckBoxHeaderCell Is Nothing Then Exit Sub

        Dim _VisibleCount As Integer
        Dim control As Control
        For Each control In DirectCast(Me._viewer, ITrendControl).TrendChannels
            If control.Visible Then _VisibleCount += 1
        Next

        Try
            RemoveHandler Me._CheckBoxHeaderCell._CheckBoxClicked, AddressOf Me._CheckBoxHeaderCell_CheckBoxClicked
            Select Case _VisibleCount
                Case 0
                    Me._CheckBoxHeaderCell.CheckState = CheckState.Unchecked
                Case DirectCast(Me._viewer, ITrendControl).TrendChannels.Count
                    Me._CheckBoxHeaderCell.CheckState = CheckState.Checked
                Case Else
                    Me._CheckBoxHeaderCell.CheckState = CheckState.Indeterminate
            End Select
        Finally
            AddHandler Me._CheckBoxHeaderCell._CheckBoxClicked, AddressOf Me._CheckBoxHeaderCell_CheckBoxClicked
        End Try

    End Sub
    ''' <summary>
    ''' A missing viewer clears the grid. The update is also skipped while the viewer is loading, a
    ''' zoom is running, columns are absent, or the index cache is out of step with the channel
    ''' count. The open-data object depends on the open mode, and only channels whose chosen sample
    ''' index differs from the cached one have their row rewritten.
    ''' </summary>
    Public Sub SetStateDataGridViewCells()
        If Me._viewer Is Nothing Then
            Call ClearColumnsRows()
            Exit Sub
        End If
        If Not Me._viewer.IsLoadSuccess Then Exit Sub
        If DirectCast(Me._viewer, IZoomControl).ZoomNetRunning Then Exit Sub
        If Me.Columns.Count = 0 Then Exit Sub
        If Me._IndexArray.Count <> DirectCast(Me._viewer, ITrendControl).TrendChannels.Count Then Exit Sub

        Dim openData As OsiOpenData = Nothing
        Select Case DirectCast(Me._viewer, IOsiControl).OpenMode

            Case OsiOpenMode.Demo
                openData = DirectCast(Me._viewer, DaldatorPointStreamTrendViewerDemo).DemoData

            Case OsiOpenMode.Offline
                openData = DirectCast(Me._viewer, IOsiControl).OfflineData

            Case OsiOpenMode.History
                openData = DirectCast(Me._viewer, IOsiControl).HistoryData

            Case OsiOpenMode.Online
                openData = DirectCast(Me._viewer, IOsiControl).OnlineData
        End Select
        If openData Is Nothing Then Exit Sub

        Dim count As Integer = DirectCast(Me._viewer, ITrendControl).TrendChannels.Count
        Dim index As Integer = 0

        Dim anyRefreshRequired As Boolean
        For Each channel As ITrendChannel In DirectCast(Me._viewer, ITrendControl).TrendChannels
            index += 1

            ' In copy mode, set either by the viewer or by the explorer, a channel's saved
            ' copy-clip sample is used when it has one. Otherwise the point nearest the mouse is
            ' used.
            Dim considerCopyingMode As Boolean = Me._viewer.CopyingClip OrElse (Me._explorer IsNot Nothing AndAlso Me._explorer.CopingMode > PointStreamTrendCopingMode.None)
            Dim isvalid As Boolean = (considerCopyingMode AndAlso
                channel.BackupCopyClipMousePointSampleAvailable)
            Dim sampleIndex As Integer
            If isvalid Then
                sampleIndex = channel.BackupCopyClipMousePointSample.SampleIndex
            Else
                sampleIndex = channel.GetMouseNeighborPointIndex
            End If

            If sampleIndex <> Me._IndexArray(index - 1) Then
                Me._IndexArray(index - 1) = sampleIndex
                anyRefreshRequired = True
                ' A value is shown only for a non-negative index on a visible channel whose point
                ' exists. The time is the channel's X start date plus the point's X in
                ' milliseconds. The index is then made 1-based for display, so index 0 is shown as
                ' sample 1. Otherwise everything is reset, with -1 as the sample number.
                Dim valuePresent As Boolean = sampleIndex > -1 AndAlso
                                              DirectCast(channel, Control).Visible
                Dim sampleDate As DateTime
                Dim sampleValue As Single
                If valuePresent AndAlso
                   sampleIndex < channel.Points.Count Then
                    Dim sampleP As OsiPointF = channel.Points(sampleIndex, False, channel.RangeXshift)
                    Dim pointXstart As DateTime = channel.RangeXstartDatebase
                    sampleDate = pointXstart.AddMilliseconds(sampleP.X)
                    sampleValue = sampleP.Y
                    sampleIndex += 1
                Else
                    sampleDate = Nothing
                    sampleValue = Nothing
                    sampleIndex = -1
                    valuePresent = False
                End If

                ' Finds the channel's row by reference to its Tag. The row stays Nothing if no row
                ' carries this channel.
                Dim row As DataGridViewRow = Nothing
                For Each drow As DataGridViewRow In Me.Rows
                    If drow.Tag Is channel Then
                        row = drow
                        Exit For
                    End If
                Next

                Dim data As New PointStreamReaderSampleData(count, index, sampleIndex,
                                                              sampleDate,
                                                              sampleValue)
                SetStateDataGridViewCells(Me.Viewer, Me, row, Me._SpecialColumnName, openData, valuePresent, data)

                ' The grid's own cell texts are written first, and then a Reader that implements
                ' IPointStreamInfo may add to or overwrite the same row.
                If TypeOf Me._viewer.Reader Is IPointStreamInfo Then
                    DirectCast(Me._viewer.Reader, IPointStreamInfo).SetStateDataGridViewCells(Me.Viewer, Me, row,
                    Me._SpecialColumnName, openData, valuePresent, data)
                End If
            End If
        Next

        Me.Refresh(anyRefreshRequired)
    End Sub
    ''' <summary>
    ''' Allows at most one repaint per 210 ms. The window is restarted even when no refresh is
    ''' needed or the grid is hidden. Calls inside the window are dropped, so a change that arrives
    ''' then is painted by a later update.
    ''' </summary>
    Private Overloads Sub Refresh(ByVal refreshRequired As Boolean)

        If Me.Viewer Is Nothing Then Exit Sub

        If DateTime.Now > Me._refreshDate Then
            Me._refreshDate = DateTime.Now.AddMilliseconds(210)
            If Not refreshRequired Then Exit Sub
            If Not Me.Visible Then Exit Sub
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Fills the sample, value, time and time-gap cells for one row, and shows "-" where no sample
    ''' is present or the channel is hidden. Hidden grids, missing viewers and missing or disposed
    ''' open data leave the row untouched.
    ''' </summary>
    Public Sub SetStateDataGridViewCells(ByVal sender As IOsiControl, ByVal dataGridView As DataGridView, ByVal channelRow As DataGridViewRow, ByVal specialColumnName As PointStreamTrendDataGridViewSpecialColumnName, ByVal openData As OsiOpenData, ByVal samplePresented As Boolean, ByVal sampleData As PointStreamReaderSampleData) Implements IPointStreamInfo.SetStateDataGridViewCells
        If Not Me.Visible Then Exit Sub
        If Me._viewer Is Nothing Then Exit Sub
        If openData Is Nothing Then Exit Sub
        If openData.IsDisposed Then Exit Sub

        Dim sampleNrstr As String = "-"
        Dim sampleValuestr As String = "-"
        Dim sampleDatestr As String = "-"
        Dim timeDiffstr As String = "-"

        If samplePresented AndAlso DirectCast(DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(sampleData.ChannelNr - 1)), Control).Visible Then

            Dim sampleNr As Integer = sampleData.SampleNr
            sampleNrstr = sampleNr.ToString("0")


            ' Without an explorer, the Single is converted to text by implicit conversion. With an
            ' explorer, its DoubleFormat is used.
            If Me._explorer Is Nothing Then
                sampleValuestr = sampleData.SampleValue
            Else
                sampleValuestr = sampleData.SampleValue.ToString(Me._explorer.DoubleFormat)
            End If

            Dim noFlagFound As Boolean = True
            ' If the formatted value is one of the channel's flag values, the flag's text replaces
            ' the number. A unit from openData.RangeYunitarray is appended only when no flag
            ' matched.
            With DirectCast(Me._viewer, IOsiControl).OsiChannel(sampleData.ChannelNr - 1).Flags
                If .Contains(sampleValuestr) Then
                    sampleValuestr = .Flag(Single.Parse(sampleValuestr)).Text
                    noFlagFound = False
                End If
            End With

            If noFlagFound AndAlso openData.RangeYunitarray IsNot Nothing Then sampleValuestr &= openData.RangeYunitarray(sampleData.ChannelNr - 1)

            ' The time is shown as the long time string, a space, and the milliseconds padded to
            ' three digits, so 7 ms shows as 007.
            sampleDatestr = sampleData.SampleDate.ToLongTimeString & " " & sampleData.SampleDate.Millisecond.ToString("000")

            ' The first sample has no predecessor and keeps "-", and a negative number leaves it
            ' as well. Otherwise the search walks back from the previous point and stops at the
            ' first point whose Y is not a flag value. The gap is the X difference to that point
            ' in milliseconds, formatted by DateEx.ElapsedTimeToString.
            If CDbl(sampleNrstr) = 1 Then
                timeDiffstr = timeDiffstr
            ElseIf CDbl(sampleNrstr) < 0 Then
            Else
                Dim channel As IOsiChannel = sender.OsiChannel(sampleData.ChannelNr - 1)
                If CDbl(sampleNrstr) < channel.PointCount Then
                    Dim searchIndex As Integer = -1
                    For i As Double = 1 To CDbl(sampleNrstr) - 1
                        If channel.Flags.Contains(channel.Point(CInt(CDbl(sampleNrstr) - 1 - i)).Y) Then
                        Else
                            searchIndex = CInt(i)
                            Exit For
                        End If
                    Next
                    ' Nothing is 0 here, so the gap is only computed when an unflagged earlier
                    ' point was found. For example, sample 5 with point 3 unflagged gives
                    ' searchIndex 1, and the gap is X of point 4 minus X of point 3.
                    If searchIndex > Nothing Then
                        timeDiffstr = channel.Point(CInt(CDbl(sampleNrstr) - 1 - Nothing)).X - channel.Point(CInt(CDbl(sampleNrstr) - 1 - searchIndex)).X
                        Dim dt0 As New DateTime
                        Dim t As New DateTime
                        t = t.AddMilliseconds(Math.Abs(Double.Parse(timeDiffstr)))
                        timeDiffstr = DateEx.ElapsedTimeToString(dt0, t)
                    End If
                End If
            End If

        End If

        If Me.Columns(Me._SpecialColumnName.SampleDate) IsNot Nothing Then channelRow.Cells(specialColumnName.SampleDate).Value = sampleDatestr
        If Me.Columns(Me._SpecialColumnName.SampleValue) IsNot Nothing Then channelRow.Cells(specialColumnName.SampleValue).Value = sampleValuestr
        If Me.Columns(Me._SpecialColumnName.SampleNr) IsNot Nothing Then channelRow.Cells(specialColumnName.SampleNr).Value = sampleNrstr
        If Me.Columns(Me._SpecialColumnName.tDelta) IsNot Nothing Then channelRow.Cells(specialColumnName.tDelta).Value = timeDiffstr
    End Sub
#End Region
#Region "implement viewer"
    ''' <summary>
    ''' Repaints are suppressed while a Y-scaling control is being dragged, and also while the grid
    ''' is hidden.
    ''' </summary>
    Public Overrides Sub Refresh()
        If Me._blockRefresh Then Exit Sub
        If Not Me.Visible Then Exit Sub
        MyBase.Refresh()
    End Sub

    Private Sub _yScalingL_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _yScalingL.MouseDown, _yScalingR.MouseDown
        Me._blockRefresh = True
    End Sub
    ''' <summary>
    ''' Releasing the mouse re-enables repainting and catches up with the changes made during the
    ''' drag.
    ''' </summary>
    Private Sub _yScalingL_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _yScalingL.MouseUp, _yScalingR.MouseUp
        Me._blockRefresh = False
        Me.Refresh()
    End Sub
    Private Sub setExplorer_yScalingMouse(ByVal value As IPointStreamViewerExplorer)
        If value Is Nothing Then
            Me._yScalingL = Nothing
            Me._yScalingR = Nothing
        Else
            Me._yScalingL = DirectCast(value.RangeYcontrolLeft, Control)
            Me._yScalingR = DirectCast(value.RangeYcontrolRight, Control)
        End If
    End Sub

    ''' <summary>
    ''' Ignored while the header check box is applying visibility to all channels. Otherwise the row
    ''' check boxes and the header state are re-read from the channels.
    ''' </summary>
    Private Sub _ViewerControl__ChannelVisibleChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _viewer._ChannelVisibleChanged
        If Me._IsBusy_CheckBoxHeaderCell Then Exit Sub
        Call Me.SetStateCheckBoxCell()
        Call Me.SetStateCheckBoxHeaderCell()
    End Sub

    ''' <summary>
    ''' Sets every row's check box and every channel's visibility to the header's state, then
    ''' refreshes viewer and cells. _IsBusy_CheckBoxHeaderCell keeps the viewer's per-channel
    ''' visibility events from re-reading the cells in the middle of this.
    ''' </summary>
    Private Sub _CheckBoxHeaderCell_CheckBoxClicked(ByVal sender As Object, ByVal e As DataGridViewCheckBoxHeaderCellEventArgs) Handles _CheckBoxHeaderCell._CheckBoxClicked
        If Me._BlockEvents Then Exit Sub

        Try
            Me._IsBusy_CheckBoxHeaderCell = True
            Me._CheckBoxHeaderCell.CheckUncheckEntireColumn(e.Checked)
            Me._viewer.SetChannelsVisible(e.Checked)
            Me.handleTrendVisibleChaningEnd()
        Finally
            Me._IsBusy_CheckBoxHeaderCell = False
        End Try
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' A changed visibility check box shows or hides its row's channel (the row's Tag); changes in
    ''' the comment column go to OnCellValueChanged_Comment.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerDGV_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Comment-column changes, and any change while _BlockEvents is set, end here, so
        ' code-driven check-box updates never write back to the channels.
        If Me.OnCellValueChanged_Comment(e) Then Exit Sub
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        If Me.Columns(e.ColumnIndex).DataPropertyName <> Me._SpecialColumnName.ChannelVisible Then Exit Sub
        Dim channel As Control = TryCast(Me.Rows(e.RowIndex).Tag, Control)
        If channel Is Nothing Then Exit Sub
        channel.Visible = CBool(Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        Me.SetStateCheckBoxHeaderCell()
        Me.handleTrendVisibleChaningEnd()
    End Sub
    ''' <summary>
    ''' Comment-column clicks are left to the combo box. A click in the visibility column makes the
    ''' header cell re-check its state. Nothing happens while the viewer has no channels.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellContentClick
        If Me.OnCellContentClick_Comment(e) Then Exit Sub

        If Me._BlockEvents Then Exit Sub
        If Me.Viewer.OsiChannelCount = 0 Then Exit Sub
        If e.ColumnIndex = Me._CheckBoxHeaderCell.ColumnIndex Then Me._CheckBoxHeaderCell.RefreshCheckState()
    End Sub
    ''' <summary>
    ''' After visibility changes, the viewer is repainted and the index cache is reset. Because
    ''' every cached entry is then OutOfRange, SetStateDataGridViewCells rewrites all rows, clearing
    ''' values of channels that just became hidden.
    ''' </summary>
    Private Sub handleTrendVisibleChaningEnd()
        Call SetStateTrendsVisible()
        Call Me.Viewer.Refresh()
        Call Me.createIndexArray()
        Call Me.SetStateDataGridViewCells()
    End Sub
    Private Sub SetStateTrendsVisible()
    End Sub
    ''' <summary>
    ''' Non-scaling cells are committed at once with EndEdit, so a check-box or combo-box click
    ''' raises CellValueChanged immediately. Scaling cells stay in edit mode until the user finishes
    ''' typing.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerDGV_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles Me.CurrentCellDirtyStateChanged
        If Me.OnCurrentCellDirtyStateChanged_Comment(e) Then Exit Sub

        If Me._BlockEvents Then Exit Sub

        Select Case Me.Columns(Me.CurrentCell.ColumnIndex).Name
            Case Me._SpecialColumnName.ScalingFrom, Me._SpecialColumnName.ScalingTo
            Case Else
                Me.EndEdit()
        End Select
    End Sub
#End Region
#Region "language"
    <DebuggerNonUserCode()> _
    Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
        Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
    End Sub

    ''' <summary>
    ''' A repeated call with the same language does nothing. A new language raises _LanguageChanged,
    ''' whose handler rebuilds the grid.
    ''' </summary>
    Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
        If Me._Language Is value Then Exit Sub
        Me._Language = value
        Me.OnLanguageChanged(New LanguageChangedEventArgs(value))
    End Sub

    Private Sub DaldatorPointStreamTrendViewerDGV_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If Me.IsDisposed Then Exit Sub
        Me._Language = Nothing
    End Sub

    ''' <summary>
    ''' Header captions are read only when columns are created, so after the captions are reset and
    ''' translated, SetState rebuilds the columns to show them.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerDGV__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles Me._LanguageChanged

        Call Me.OnLanguageChanged_Comment(e)

        Me._msgColor = "Color"
        Me._msgTime = "Time stamp"
        Me._msgFrom = "From"
        Me._msgName = "Name"
        Me._msgNr = "No."
        Me._msgSampleNr = "Sample"
        Me._msgValue = "Value"
        Me._msgTo = "To"
        Me._msgVisible = "Visible"

        If e.Language IsNot Nothing Then
            Me._msgColor = e.Language.Get(Translate.trChannelColorColumn, Me._msgColor)
            Me._msgTime = e.Language.Get(Translate.trDateTime, Me._msgTime)
            Me._msgFrom = e.Language.Get(Translate.trScalingFrom, Me._msgFrom)
            Me._msgName = e.Language.Get(Translate.trChannelNameColumn, Me._msgName)
            Me._msgNr = e.Language.Get(Translate.trChannelNrColumn, Me._msgNr)
            Me._msgSampleNr = e.Language.Get(Translate.trChannelSampleNrColumn, Me._msgSampleNr)
            Me._msgValue = e.Language.Get(Translate.trClipValue, Me._msgValue)
            Me._msgTo = e.Language.Get(Translate.trScalingTo, Me._msgTo)
            Me._msgVisible = e.Language.Get(Translate.trChannelVisibleColumn, Me._msgVisible)
        End If

        Call Me.SetState()
        Me.Refresh()

    End Sub
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
        RaiseEvent _LanguageChanged(Me, e)
    End Sub
    Public Event _LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements ILanguageProperty._LanguageChanged
    <DebuggerNonUserCode()> _
    Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
        Get
            Return Me._Language
        End Get
    End Property
    ''' <summary>
    ''' Channel creation, header load, load end and scaling-mode changes can each change the channel
    ''' list or its scaling, so each one triggers a full rebuild unless events are blocked.
    ''' </summary>
    Private Sub _Viewer__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._ChannelsCreated
        If Me._BlockEvents Then Exit Sub
        Call Me.SetState()
    End Sub
    Private Sub _viewer__StreamHeaderLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._StreamHeaderLoaded
        If Me._BlockEvents Then Exit Sub
        Call Me.SetState()
    End Sub
    Private Sub _viewer__LoadEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._LoadEnd
        If Me._BlockEvents Then Exit Sub
        Call Me.SetState()
    End Sub
    Private Sub _viewer__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _viewer._SameScalingForAllChannelsEnabledChanged
        If Me._BlockEvents Then Exit Sub
        Call Me.SetState()
    End Sub
    Private Sub _viewer__RangeYoverridedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs) Handles _viewer._RangeYoverridedChanged
        If Me._BlockEvents Then Exit Sub
        If e.Direction <> Axis.Y Then Exit Sub
    End Sub
    ''' <summary>
    ''' Updates only the name cell of the channel whose range text changed, instead of rebuilding
    ''' the grid.
    ''' </summary>
    Private Sub _viewer__RangeTextChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.CarSystemEventArgs) Handles _viewer._RangeTextChanged
        If Me._BlockEvents Then Exit Sub
        Call Me.SetStateCell(DirectCast(e.Control, IOsiChannel), Me._SpecialColumnName.ChannelName, DirectCast(e.Control, ICarSystem).RangeYtext)
    End Sub
    Private Sub _viewer__PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _viewer._PenColorChanged, _viewer._PenChanged
        If Me._BlockEvents Then Exit Sub
        Call Me.SetStateCell(e.Channel, Me._SpecialColumnName.ChannelColor, e.Channel.PenColor)
    End Sub
    ''' <summary>
    ''' Writes to the first row whose Tag is the given channel and then stops. The colour column
    ''' goes through setStateColorCell, and other cells are only written when the value differs.
    ''' </summary>
    Public Sub SetStateCell(ByVal channel As IOsiChannel, ByVal columnName As String, ByVal value As Object)
        For Each row As DataGridViewRow In Me.Rows
            If row.Tag Is channel AndAlso row.Cells(columnName) IsNot Nothing Then
                If columnName = Me._SpecialColumnName.ChannelColor Then
                    Me.setStateColorCell(row.Cells(columnName), value)
                Else
                    If row.Cells(columnName).Value <> value Then
                        row.Cells(columnName).Value = value
                    End If
                End If
                Exit Sub
            End If
        Next
    End Sub
#End Region
#Region "private methods control"
    ''' <summary>
    ''' Rebuilds the grid completely. It does nothing without a parent, or when the parent has a
    ''' handle and the grid is hidden. Calls from other threads are marshalled with Invoke. Events
    ''' are blocked for the whole rebuild, and the Finally block resets the flag to False, including
    ''' on the early exits. The order is: clear, set defaults, pick the open data, add columns, add
    ''' rows, reset the index cache, fill the sample cells, and set the comment cells. The reader's
    ''' columns and rows are added after the grid's own in History and Offline mode.
    ''' </summary>
    Public Sub SetState()
        If Me.Parent Is Nothing Then Exit Sub
        If Me.Parent.IsHandleCreated AndAlso Not Me.Visible Then Exit Sub

        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Threading.ThreadStart(AddressOf SetState))
            Catch ex As Exception
                Call Basics.HandleException(Me, ex)
            End Try
        Else
            Try
                Me._BlockEvents = True

                Call ClearColumnsRows()

                If Me._viewer Is Nothing Then Exit Sub

                If CType(Me._viewer, IOsiControl).IsClosing Then Exit Sub

                Dim reader = Me._viewer.Reader

                Call Me.SetDefaultProperties()

                With Me._viewer

                    Dim openData As OsiOpenData = Nothing
                    Select Case DirectCast(Me._viewer, IOsiControl).OpenMode

                        Case OsiOpenMode.Demo
                            openData = DirectCast(Me._viewer, DaldatorPointStreamTrendViewerDemo).DemoData

                        Case OsiOpenMode.Offline
                            openData = DirectCast(Me._viewer, IOsiControl).OfflineData

                        Case OsiOpenMode.History
                            openData = DirectCast(Me._viewer, IOsiControl).HistoryData

                        Case OsiOpenMode.Online
                            openData = DirectCast(Me._viewer, IOsiControl).OnlineData
                    End Select
                    If openData Is Nothing Then Exit Sub

                    Me.SetStateDataGridViewColumns(Me.Viewer, Me, _SpecialColumnName, Me.Language)

                    Select Case DirectCast(Me._viewer, IOsiControl).OpenMode
                        Case OsiOpenMode.History, OsiOpenMode.Offline
                            If TypeOf .Reader Is IPointStreamInfo Then
                                DirectCast(.Reader, IPointStreamInfo).SetStateDataGridViewColumns(Me.Viewer, Me, _SpecialColumnName, Me.Language)
                            End If
                    End Select

                    Me.SetStateDataGridViewRows(Me.Viewer, Me, Me._SpecialColumnName, openData)

                    Select Case DirectCast(Me._viewer, IOsiControl).OpenMode
                        Case OsiOpenMode.History, OsiOpenMode.Offline
                            If TypeOf .Reader Is IPointStreamInfo Then
                                DirectCast(.Reader, IPointStreamInfo).SetStateDataGridViewRows(Me.Viewer, Me, Me._SpecialColumnName, openData)
                            End If
                    End Select

                    For Each row As DataGridViewRow In Me.Rows

                        Dim index As Integer = row.Index
                        If index >= Nothing AndAlso
                           index <= DirectCast(Me._viewer, ITrendControl).TrendChannels.Count - 1 Then

                            Dim channel As ITrendChannel = Nothing
                            If DirectCast(Me._viewer, IOsiControl).OsiChannelCount > Nothing Then channel = DirectCast(Me._viewer, ITrendControl).TrendChannel(CUShort(row.Index))
                            If channel Is Nothing Then Continue For

                            If channel.Pen Is Nothing Then Continue For
                        End If
                    Next

                    Call createIndexArray()

                    Call Me.SetStateDataGridViewCells()

                    Call Me.SetState_Comment_Rows()

                End With

            Catch ex As Exception
                Call Basics.HandleException(Me, ex)
            Finally
                Me._BlockEvents = Nothing
            End Try
        End If
    End Sub
#End Region
#Region "cell selectionchanged"
    ''' <summary>
    ''' Mirrors the viewer's selected channel into the grid. All rows are deselected, and the first
    ''' cell of the row at the channel's index is selected. The index follows TrendChannels order,
    ''' which matches row order. Events stay blocked so that this selection does not select the
    ''' channel again.
    ''' </summary>
    Private Sub _ViewerControl__SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs) Handles _viewer._SelectedChannelChanged
        If Me._BlockEvents Then Exit Sub

        Dim index As Integer
        Try
            Me._BlockEvents = True

            For Each row As DataGridViewRow In Me.Rows
                row.Selected = Nothing
            Next
            index = DirectCast(Me._viewer, ITrendControl).TrendChannels.IndexOf(e.Channel)
            If index = -1 Then Exit Sub
            If index + 1 > Me.Rows.Count Then Exit Sub
            Me._BlockEvents = True
            Me.Rows(index).Cells(0).Selected = True

        Finally
            Me._BlockEvents = Nothing
            Me.Refresh()
        End Try

    End Sub
    ''' <summary>
    ''' Turns a user's cell selection into a channel selection on the viewer. Header clicks and
    ''' comment-column selections are ignored. ClearSelection then runs with the handler detached,
    ''' so the grid shows no highlighted cell and does not re-enter this method.
    ''' </summary>
    Private Sub DaldatorPointStreamTrendViewerDGV_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectionChanged
        If Me._SortingRunning Then Exit Sub
        If Me.OnSelectionChanged_Comment(e) Then Exit Sub
        If Me._BlockEvents Then Exit Sub

        Dim rowIndex As Integer
        Dim columnIndex As Integer
        Try
            Me._BlockEvents = True

            If Me.CurrentCell Is Nothing Then Exit Sub

            Dim singleSelectionChange As Boolean = True
            Select Case Me.Columns(Me.CurrentCell.ColumnIndex).Name
                ' In a scaling column, when the grid's Tag holds a cell, the current cell is
                ' restored to it if it still belongs to a row. The Tag is cleared first, and the
                ' method exits after repainting the viewer.
                Case Me._SpecialColumnName.ScalingFrom, Me._SpecialColumnName.ScalingTo
                    If TypeOf Me.Tag Is DataGridViewCell Then
                        Dim cell As DataGridViewCell = DirectCast(Me.Tag, DataGridViewCell)
                        Me.Tag = Nothing
                        Dim singleSelectionChangeRequired As Boolean
                        For Each row As DataGridViewRow In Me.Rows
                            If row.Cells.Contains(cell) Then
                                singleSelectionChangeRequired = True
                                Exit For
                            End If
                        Next
                        If singleSelectionChangeRequired Then Me.CurrentCell = cell
                        DirectCast(Me._viewer, IOsiControl).Refresh()
                        Exit Sub
                    End If

                ' Clicking a visibility check box must not also select the channel. Nothing here
                ' means False.
                Case Me._SpecialColumnName.ChannelVisible
                    singleSelectionChange = Nothing

            End Select

            rowIndex = -1
            columnIndex = -1
            If Me.CurrentCell IsNot Nothing Then rowIndex = Me.CurrentCell.RowIndex
            If Me.CurrentCell IsNot Nothing Then columnIndex = Me.CurrentCell.ColumnIndex

            RemoveHandler Me.SelectionChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_SelectionChanged
            Me.ClearSelection()
            AddHandler Me.SelectionChanged, AddressOf Me.DaldatorPointStreamTrendViewerDGV_SelectionChanged

            ' Nothing is 0, so this exits when there is no current cell or its row has no channel.
            If rowIndex < Nothing Then Exit Sub
            If Me._viewer Is Nothing Then Exit Sub
            If rowIndex + 1 > DirectCast(Me._viewer, ITrendControl).TrendChannels.Count Then Exit Sub

            If Me.Columns(columnIndex).Name = Me._SpecialColumnName.ChannelVisible Then
            End If

            Dim channel As IOsiChannel
            If singleSelectionChange Then
                channel = DirectCast(Me.Rows(rowIndex).Tag, IOsiChannel)
                If channel IsNot Nothing Then
                    Me.Viewer.SelectChannel(channel)
                End If
            End If

            Call DirectCast(Me._viewer, IOsiControl).Refresh()
        Finally
            Me._BlockEvents = Nothing
            Me.Refresh()
        End Try
    End Sub
#End Region
#Region "sorting"
    ''' <summary>
    ''' e.RowIndex = -1 is a comparison, so _SortingRunning is True only while the base class
    ''' handles a click on the column header row. Finally resets it to False even if the base
    ''' handler throws.
    ''' </summary>
    Protected Overrides Sub OnCellMouseDown(e As DataGridViewCellMouseEventArgs)
        Try
            Me._SortingRunning = e.RowIndex = -1
            MyBase.OnCellMouseDown(e)
        Finally
            Me._SortingRunning = False
        End Try
    End Sub
#End Region
#Region "events"
    Private Sub DaldatorPointStreamTrendViewerDGV_DefaultCellStyleChanged(sender As Object, e As System.EventArgs) Handles Me.DefaultCellStyleChanged

    End Sub
    Private Sub DaldatorPointStreamTrendViewerDGV_FontChanged(sender As Object, e As System.EventArgs) Handles Me.FontChanged
    End Sub

#End Region

End Class
