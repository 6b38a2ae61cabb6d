' A Windows Forms dialog that hosts an explorer of offline point stream trend viewers, with a menu
' strip, a context menu, a data grid and status labels, and that loads files dropped on it. The
' constructor order matters: the file manager is built before the menus and context menu that take
' it, and the language is applied before the first state refresh. The explorer's selection and
' load events all lead to setState, which rebuilds the status labels and title from the selected
' viewer. A language change raises _LanguageChanged, which the form handles itself to translate
' messages and menus and then refresh the state. The mouse wheel zooms the selected viewer, and a
' held X or Y key picks the axis.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports System.Drawing.Drawing2D
Imports System.Threading

Public Class DaldatorPointStreamTrendViewerDialog
   Implements ILanguageProperty

#Region "Variables"

   Private _Language As ILanguage
   Private _msgViewer As String
   Private _msgDevice As String
   Private _msgDevices As String
   Private _msgSamples As String
   ''' <summary>
   ''' Assigned in ctrFileManager; its _FileClose event closes the dialog, and the Disposed handler
   ''' uses it as a run-once marker.
   ''' </summary>
   Private WithEvents _FileManager As IFileManager
   Private WithEvents _ToolContext As ToolContextMenuCarSystemTools
   Private WithEvents _ToolDragDropFile As ToolDragDropFile
   ''' <summary>
   ''' Follows the explorer's selected viewer; reassigning it moves the _SelectedChannelChanged and
   ''' _ChannelsCreated handlers to the new viewer.
   ''' </summary>
   Private WithEvents _Viewer As DaldatorPointStreamTrendViewerOffline
   Private _nameFile As String = "File"
   Private _nameZoom As String = "Zoom"
   Private _nameComments As String = "Comments"
   Private _nameOptions As String = "Options"
   ''' <summary>
   ''' The full key data of the last key pressed, or Keys.None after any key is released; the mouse
   ''' wheel handler reads it.
   ''' </summary>
   Private _ModifierKeys As Keys
   ''' <summary>
   ''' The last window state seen by OnSizeChanged, used to detect maximize, minimize and restore.
   ''' </summary>
   Private _WindowsState As FormWindowState
   Private _WindowsStateChanged As Boolean


#End Region '#Region "Variables"

#Region "Constructor"

   Public Sub New()
      Me.New(Nothing, Nothing, Nothing, Nothing)
   End Sub

   Public Sub New(ByVal lastOpenDir As String, Optional ByVal recentUsedFiles As String() = Nothing, Optional ByVal readerArray As IPointStreamReader() = Nothing, Optional ByVal language As ILanguage = Nothing)

      ' Assigning this WithEvents field wires the _FilesDropped handler, so dropped files go to
      ' the explorer.
      _ToolDragDropFile = New ToolDragDropFile(Me)

      InitializeComponent()
      Me.ShowIcon = True
      Me.Icon = My.Resources.Viewer

      _StatusStrip.AutoSize = False 'Workaround 
      ' The status strip height is fixed at 24, and setStateSplitterBounds subtracts it when
      ' sizing the split container.
      _StatusStrip.Size = New Size(0, 24)

      ' Default values for the optional arguments. ctrFileManager checks the directory again and
      ' falls back to CurDir if it does not exist.
      If lastOpenDir Is Nothing Then
         lastOpenDir = CurDir()
      End If

      If recentUsedFiles Is Nothing Then
         recentUsedFiles = New String() {}
      End If

      ctrReaders(readerArray)
      ' Must run before ctrMenuItems and ctrContext, because both pass the file manager to the
      ' menu items they create.
      ctrFileManager(lastOpenDir, recentUsedFiles)
      ctrMenuItems()
      ctrContext()
      ctrDGV()

      ctrExplorer()
      ' SetLanguage returns early when the value equals the current language, so passing Nothing
      ' at start raises no event. PerformLanguageChanged below then makes sure the menu texts and
      ' messages are set at least once.
      SetLanguage(language)
      Me.KeyPreview = True
      setState()
      ' Places the split container between the menu strip and the status strip before the form is
      ' first shown.
      setStateSplitterBounds()
      PerformLanguageChanged()

   End Sub


#End Region '#Region "Constructor"

#Region "Properties"

   Public ReadOnly Property DataGridView As IPointStreamInfo
      Get
         Return _DGV
      End Get
   End Property

   Public ReadOnly Property FileManager() As IFileManager
      Get
         Return _FileManager
      End Get
   End Property

   Public ReadOnly Property MenuStrip As System.Windows.Forms.MenuStrip
      Get
         Return _MenuStrip
      End Get
   End Property

   Public ReadOnly Property Explorer As IPointStreamViewerExplorer
      <DebuggerNonUserCode()> _
      Get
         Return _Explorer
      End Get
   End Property

   ''' <summary>
   ''' Nothing until the explorer exists; otherwise whatever viewer the explorer has selected, which
   ''' may also be Nothing.
   ''' </summary>
   Public ReadOnly Property SelectedViewer As IPointStreamViewerOffline
      <DebuggerNonUserCode()> _
      Get
         If _Explorer Is Nothing Then
            Return Nothing
         End If
         Return _Explorer.SelectedViewer
      End Get
   End Property

#End Region '#Region "Properties"

#Region "Events"

#Region "Language"

   ''' <summary>
   ''' Resets every text to its English default first, so a Nothing language restores the defaults.
   ''' Each translation lookup passes that default as its fallback.
   ''' </summary>
   Private Sub Me__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged

      _msgViewer = "Output graphic"
      _msgDevice = "Device"
      _msgDevices = "Devices"
      _msgSamples = "Samples"

      Dim textFile As String = "File"
      Dim textZoom As String = "Zoom"
      Dim textComment As String = "Comments"
      Dim textOption As String = "Options"


      If Not e.Language Is Nothing Then
         _msgViewer = e.Language.Get(Translate.mTrendViewer, _msgViewer)
         _msgDevice = e.Language.Get(Translate.mDevice, _msgDevice)
         _msgDevices = e.Language.Get(Translate.mDevices, _msgDevices)
         _msgSamples = e.Language.Get(Translate.mSamples, _msgSamples)

         textFile = e.Language.Get(Translate.mFile, textFile)
         textZoom = e.Language.Get(Translate.mZoom, textZoom)
         textComment = e.Language.Get(Translate.mComment, textComment)
         textOption = e.Language.Get(Translate.mOptions, textOption)
      End If

      ' Items that implement ILanguageProperty translate themselves. Plain menu items are matched
      ' by Name against the four _name fields, and only their direct drop-down items are passed
      ' the language, one level deep.
      For Each item As ToolStripItem In _MenuStrip.Items
         If TypeOf item Is ILanguageProperty Then
            DirectCast(item, ILanguageProperty).SetLanguage(e.Language)
         ElseIf TypeOf item Is ToolStripMenuItem Then
            Dim txtTool As String = item.Name
            If txtTool = _nameFile Then
               item.Text = textFile
            ElseIf txtTool = _nameZoom Then
               item.Text = textZoom
            ElseIf txtTool = _nameComments Then
               item.Text = textComment
            ElseIf txtTool = _nameOptions Then
               item.Text = textOption
            End If

            For Each subItem As ToolStripItem In DirectCast(item, ToolStripMenuItem).DropDownItems
               If TypeOf subItem Is ILanguageProperty Then
                  DirectCast(subItem, ILanguageProperty).SetLanguage(e.Language)
               End If
            Next
         End If
      Next

      ' e.Language is passed on as is, so a Nothing language also reaches the context menu,
      ' explorer and grid.
      _ToolContext.SetLanguage(e.Language)

      _Explorer.SetLanguage(e.Language)
      _DGV.SetLanguage(e.Language)

      ' Refreshes the status labels so the device and sample suffixes use the new texts.
      setState()

   End Sub

   <DebuggerNonUserCode()> _
   Public Sub PerformLanguageChanged() Implements INTERFACEs.ILanguageProperty.PerformLanguageChanged
      ' Raises the event again with the current language even when it has not changed, to force
      ' all texts to refresh.
      Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
   End Sub

   Public Sub SetLanguage(ByVal value As ILanguage) Implements INTERFACEs.ILanguageProperty.SetLanguage
      ' A reference comparison, so the same language object never raises the event twice.
      If _Language Is value Then
         Return
      End If

      If Not value Is Nothing Then
         If String.IsNullOrEmpty(value.Name) AndAlso value.Collection.Count = 0 Then
         End If
      End If

      _Language = value
      Me.OnLanguageChanged(New LanguageChangedEventArgs(value))

   End Sub

   <DebuggerNonUserCode()> _
   Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
      RaiseEvent _LanguageChanged(Me, e)
   End Sub

   Public Event _LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Implements INTERFACEs.ILanguageProperty._LanguageChanged

   Public ReadOnly Property Language() As ILanguage Implements INTERFACEs.ILanguageProperty.Language
      <DebuggerNonUserCode()> _
      Get
         Return _Language
      End Get
   End Property

#End Region '#Region "Language"

#Region "MenuStrip"

   Private Sub _MenuStrip_Paint(sender As Object, e As PaintEventArgs) Handles _MenuStrip.Paint

      ' Paints the menu strip's clip rectangle with a vertical gradient that runs from transparent
      ' to a faint blue with an alpha of 20.
      Using brush As New LinearGradientBrush(e.ClipRectangle, Color.Transparent, Color.FromArgb(20, Color.Blue), LinearGradientMode.Vertical)

         Using pen As New Pen(Me.BackColor)
            e.Graphics.FillRectangle(brush, e.ClipRectangle)
         End Using
      End Using

   End Sub

   Private Sub ctrMenuItems()
      ' Name and Text start out equal. The language handler finds the item by Name and replaces
      ' only its Text.
      Dim menuFile As New ToolStripMenuItem() With {.Name = _nameFile, .Text = _nameFile}
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileOpen(Me.FileManager))
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileLastUsedFiles(Me.FileManager))
      menuFile.DropDownItems.Add(New ToolStripSeparator())
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileSave(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileSaveAs(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolStripSeparator())
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFilePrint(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileFastPrint(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFilePreview(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileCopyClip(Me.FileManager, _Explorer))
      menuFile.DropDownItems.Add(New ToolStripSeparator())
      menuFile.DropDownItems.Add(New ToolMenuItemCarSystemFileExitFile(Me.FileManager, _Explorer))


      Dim menuZoom As New ToolStripMenuItem() With {.Name = _nameZoom, .Text = _nameZoom}
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomOff(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomOn(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomX(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomY(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomIn(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomOut(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomStepforward(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomStepbackward(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomStepup(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemZoomStepdown(_Explorer))
      menuZoom.DropDownItems.Add(New ToolMenuItemCarSystemShowTotalView(_Explorer))

      Dim menuComment As New ToolStripMenuItem() With {.Name = _nameComments, .Text = _nameComments}
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentEditOff(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentEditOn(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentEllipse(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentLabel(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentPoint(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentRectangle(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentDeleteAll(_Explorer))
      menuComment.DropDownItems.Add(New ToolMenuItemCarSystemCommentDeleteSelected(_Explorer))

      Dim menuOption As New ToolStripMenuItem() With {.Name = _nameOptions, .Text = _nameOptions}
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemSameScalingOff(_Explorer))
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemSameScalingOn(_Explorer))
      menuOption.DropDownItems.Add(New ToolStripSeparator())
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemRangeXcounted(_Explorer))
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemRangeXstepped(_Explorer))
      menuOption.DropDownItems.Add(New ToolStripSeparator())
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemFocusSelectedChannel(_Explorer))
      menuOption.DropDownItems.Add(New ToolStripSeparator())
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemShowCursors(_Explorer))
      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemFlagInfo(_Explorer))

      menuOption.DropDownItems.Add(New ToolMenuItemCarSystemShowBars(_Explorer))

      AddMenuItem(menuFile)
      AddMenuItem(menuZoom)
      AddMenuItem(menuComment)
      AddMenuItem(menuOption)

      ' Runs after all four menus are added, so the recursion clears the tooltips of every nested
      ' ITool item.
      setToolTipNull(_MenuStrip.Items)
   End Sub

   Protected Overridable Sub AddMenuItem(item As ToolStripMenuItem)
      _MenuStrip.Items.Add(item)
   End Sub

   ''' <summary>
   ''' Recurses through ToolStripMenuItem drop-downs at any depth and clears the tooltip of each
   ''' ITool item.
   ''' </summary>
   Private Sub setToolTipNull(ByVal item As ICollection)
      Dim e As IEnumerable = Nothing

      If TypeOf item Is IEnumerable Then
         e = DirectCast(item, IEnumerable)
      End If

      If e Is Nothing Then
         Return
      End If

      For Each item1 As ToolStripItem In e

         If TypeOf item1 Is ITool Then
            DirectCast(item1, ITool).SetToolTipText(Nothing)
         End If
         If TypeOf item1 Is ToolStripMenuItem Then
            setToolTipNull(DirectCast(item1, ToolStripMenuItem).DropDownItems)
         End If
      Next

   End Sub

#End Region '#Region "MenuStrip"

#Region "Viewer"

   Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
      ' Stores KeyData, which includes modifiers, so the checks for Keys.X or Keys.Y match only
      ' when that letter is held without Ctrl, Shift or Alt.
      _ModifierKeys = e.KeyData
   End Sub

   Private Sub Me_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
      _ModifierKeys = Keys.None
   End Sub

   Private Sub Me_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

      If _Explorer Is Nothing Then
         Return
      End If
      If SelectedViewer Is Nothing Then
         Return
      End If

      ' Only a delta of exactly +120 or -120 zooms. Any other delta skips the zoom, but the viewer
      ' is still refreshed below.
      Select Case e.Delta
         Case 120
            ' Y alone steps the Y range up by 0.25 and X alone steps the X range forward by 0.25.
            ' Without either key, both axes zoom in by 0.1.
            If _ModifierKeys = Keys.Y Then
               SelectedViewer.SetRangeYzoomStepUp(0.25)
            ElseIf _ModifierKeys = Keys.X Then
               SelectedViewer.SetRangeXzoomStepForward(0.25)
            Else
               SelectedViewer.SetRangeXzoomIn(0.1)
               SelectedViewer.SetRangeYzoomIn(0.1)
            End If


         Case -120

            If _ModifierKeys = Keys.Y Then
               SelectedViewer.SetRangeYzoomStepDown(0.25)
            ElseIf _ModifierKeys = Keys.X Then
               SelectedViewer.SetRangeXzoomStepBackword(0.25)
            Else
               SelectedViewer.SetRangeXzoomOut(0.1)
               SelectedViewer.SetRangeYzoomOut(0.1)
            End If

      End Select

      SelectedViewer.Refresh()

   End Sub

   ''' <summary>
   ''' The viewer is focused first and the form is then focused and activated, so the form keeps
   ''' receiving the keys and wheel events that its own handlers read.
   ''' </summary>
   Private Sub _SelectedViewer__SelectedChannelChanged(sender As Object, e As SelectedChannelChangedEventArgs) Handles _Viewer._SelectedChannelChanged

      DirectCast(SelectedViewer, Control).Focus()
      Me.Focus()
      Activate()
   End Sub

#End Region '#Region "Viewer"

#Region "Explorer"

   Private Sub _Explorer__SelectedViewerChanged(sender As Object, e As System.EventArgs) Handles _Explorer._SelectedViewerChanged
      ' Reassigning _Viewer moves the WithEvents handlers to the new viewer. The selected viewer
      ' must be a DaldatorPointStreamTrendViewerOffline or Nothing, or the cast throws.
      _Viewer = DirectCast(SelectedViewer, DaldatorPointStreamTrendViewerOffline)
      setState()
      ' Clears the wait cursor that the _SelectedViewerChanging handler turned on before the
      ' switch.
      HideWaitSignal()
   End Sub

   Private Sub _Explorer__ViewerStreamHeaderLoaded(sender As Object, e As PointStreamViewerHeaderLoadedEventArgs) Handles _Explorer._ViewerStreamHeaderLoaded
      setState()
   End Sub

   Private Sub Me_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
      setState()
      setStateSplitterBounds()
   End Sub

   Private Sub _Explorer__ViewerLoadBegin(sender As Object, e As System.EventArgs) Handles _Explorer._ViewerLoadBegin
      setState()
   End Sub

   Private Sub _Explorer__ViewerLoadEnd(sender As Object, e As System.EventArgs) Handles _Explorer._ViewerLoadEnd
      setState()
   End Sub

#End Region '#Region "Explorer"

#End Region '#Region "Events"

#Region "Methods"

#Region "States"

   Private Sub _Viewer__ChannelsCreated(sender As Object, e As System.EventArgs) Handles _Viewer._ChannelsCreated
   End Sub

   ''' <summary>
   ''' Explorer events can arrive on other threads during asynchronous loading, so the call is sent
   ''' to the UI thread with Invoke. Exceptions from Invoke go to Basics.HandleException and are not
   ''' rethrown.
   ''' </summary>
   Private Sub setState()
      If InvokeRequired Then
         Try
            Invoke(New ThreadStart(AddressOf setState))
         Catch ex As Exception
            Basics.HandleException(Me, ex)
         End Try

      Else
         Dim filename As String = Nothing
         Dim deviceCount As Integer = 0
         Dim sampleCount As Integer = 0
         Dim duration As String = Nothing

         If Not SelectedViewer Is Nothing Then
            ' While the explorer is still switching viewers, every value keeps its empty default,
            ' so the labels are hidden.
            If Not _Explorer.SelectingViewer Then
               filename = SelectedViewer.FullFilename

               If Not SelectedViewer.OfflineData Is Nothing Then
                  ' The channel count is read from the data cast to OsiOpenData, and the sample
                  ' count from the data itself.
                  deviceCount = CType(SelectedViewer.OfflineData, OsiOpenData).ChannelCount
                  sampleCount = SelectedViewer.OfflineData.SampleCount

                  ' A duration from the start date to the end date is shown only when the X range
                  ' is not counted.
                  If Not _Explorer.SelectedViewer.RangeXcounted Then
                     duration = DateEx.ElapsedTimeToString(SelectedViewer.OfflineData.StartDate, SelectedViewer.OfflineData.EndDate)
                  End If
               End If
            End If
         End If

         _Label_FullFilename.Text = filename
         _Label_FullFilename.Visible = Not String.IsNullOrEmpty(filename)

         ' The integer is shown as text. For example, 1 becomes "1 [Device]", 3 becomes "3
         ' [Devices]", and 0 hides the label.
         _Label_DeviceCount.Text = deviceCount
         _Label_DeviceCount.Visible = deviceCount > 0
         If deviceCount > 0 Then
            _Label_DeviceCount.Text += " [" & IIf(deviceCount = 1, _msgDevice, _msgDevices) & "]"
         End If

         _Label_SampleCount.Text = sampleCount
         _Label_SampleCount.Visible = sampleCount > 0
         If sampleCount > 0 Then
            _Label_SampleCount.Text += " [" & _msgSamples & "]"
         End If

         _Label_Duration.Text = duration
         _Label_Duration.Visible = Not String.IsNullOrEmpty(duration)

         ' The window title is only the translated viewer message in angle brackets, passed
         ' through the string helper.
         Me.Text = Helper.Strings.BelriLorTechnologiesGmbHStringBuilder(String.Format( _
            "{0}", _
            "   <" & _msgViewer & ">"))

         ' With no viewer selected, the whole split container is hidden.
         SplitContainer1.Visible = SelectedViewer IsNot Nothing
      End If

   End Sub

   Private Sub setStateSplitterBounds()
      SplitContainer1.Location = New Point(0, _MenuStrip.Bottom + 0)
      ' Location.X is 0, so the width equals the client width. The height is the client height
      ' minus the menu bottom and the status strip. For example, a 800x600 client with a menu
      ' bottom of 24 and a 24-pixel strip gives 800x552.
      SplitContainer1.Size = Me.ClientRectangle.Size - New Size(SplitContainer1.Location.X * 2, SplitContainer1.Location.Y) - New Size(0, _StatusStrip.Height)
   End Sub

   ''' <summary>
   ''' Shows the wait cursor before the explorer switches viewers. The _SelectedViewerChanged
   ''' handler hides it again.
   ''' </summary>
   Private Sub DaldatorPointStreamTrendViewerExplorer__SelectedViewerChanging(sender As Object, e As PointStreamSelectedViewerChangingEventArgs) Handles _Explorer._SelectedViewerChanging
      ShowWaitSignal()
      setState()
      setStateSplitterBounds()
   End Sub

#End Region '#Region "States"

   Private Sub ShowWaitSignal()
      setWaitSignal(True)
   End Sub

   Private Sub HideWaitSignal()
      setWaitSignal(False)
   End Sub

   Private Sub setWaitSignal(ByVal value As Boolean)
      ' The wait cursor is set on the top-level form, which may be this dialog or a form that
      ' hosts it.
      If TypeOf Me.TopLevelControl Is Form Then
         DirectCast(Me.TopLevelControl, Form).UseWaitCursor = value
      End If
   End Sub

   Private Sub ctrDGV()

      ' Links the grid to the explorer. FormClosing removes the link before the explorer is
      ' closed.
      _DGV.SetExplorer(_Explorer)

      _DGV.Size = New Size(50, 50)
      _DGV.Location = New Size(0, 0)
   End Sub

   ''' <summary>
   ''' On each repaint, the explorer gets the grid's rows only while a sort column is active;
   ''' otherwise it gets Nothing.
   ''' </summary>
   Private Sub _DGV_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _DGV.Paint
      With _Explorer
         If _DGV.SortedColumn Is Nothing Then
            ._DataGridViewRows = Nothing
         Else
            ._DataGridViewRows = _DGV.Rows
         End If
      End With
   End Sub

   Private Sub _ToolDragDropFile__FilesDropped(sender As Object, e As FilesDroppedEventArgs) Handles _ToolDragDropFile._FilesDropped
      ' Loading is asynchronous, and progress reaches the status labels through the explorer's
      ' load events.
      _Explorer.LoadFileArrayAsync(e.FileArray)
   End Sub

   Private Sub _FileManager__FileExit(sender As Object, e As FileCancelEventArgs) Handles _FileManager._FileClose
      Me.Close()
   End Sub

   Private Sub TestForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
      ' The grid is unlinked first, so it does not keep referring to the explorer after the
      ' explorer closes.
      _DGV.SetExplorer(Nothing)
      _Explorer.Close()
   End Sub

   ''' <summary>
   ''' Maximize, minimize and restore change the size without a resize drag. In that case
   ''' OnResizeEnd is called by hand so the state and splitter bounds are recalculated, with
   ''' _WindowsStateChanged True only during that call.
   ''' </summary>
   Protected Overrides Sub OnSizeChanged(e As System.EventArgs)
      If _WindowsState <> Me.WindowState Then
         _WindowsState = Me.WindowState
         _WindowsStateChanged = True
         Me.OnResizeEnd(e)
         _WindowsStateChanged = False
      End If
      MyBase.OnSizeChanged(e)
   End Sub

   Private Sub DaldatorPointStreamTrendViewerDialog_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

      ' The first run sets _FileManager to Nothing, so a second Disposed event returns here and
      ' disposes nothing twice.
      If _FileManager Is Nothing Then
         Return
      End If

      _FileManager.Dispose()
      _FileManager = Nothing
      _Language = Nothing

      ' Clearing this WithEvents field detaches the viewer event handlers.
      _Viewer = Nothing

      _ToolDragDropFile.Dispose()
      _ToolDragDropFile = Nothing

   End Sub

   Private Sub ctrExplorer()
      _Explorer.Font = Me.Font
   End Sub

   Private Sub ctrContext()

      ' Needs both the explorer and the file manager, so it runs after ctrFileManager.
      _ToolContext = New ToolContextMenuCarSystemTools(New ToolMenuItemCarSystemTools(_Explorer, _FileManager))

      Me.ContextMenuStrip = _ToolContext

   End Sub

   ''' <summary>
   ''' Each reader is added to the explorer in array order. A Nothing array adds none.
   ''' </summary>
   Private Sub ctrReaders(ByVal readerArray As IPointStreamReader())
      If readerArray Is Nothing Then
         Return
      End If

      For Each reader As IPointStreamReader In readerArray
         _Explorer.AddReader(reader)
      Next

   End Sub

   Private Sub ctrFileManager(ByVal lastOpenDir As String, ByVal recentUsedFiles As String())
      If recentUsedFiles Is Nothing Then
         recentUsedFiles = New String() {}
      End If

      ' Falls back to the current directory when lastOpenDir does not exist on disk.
      Dim fileLoadPath As String = CurDir()
      If IO.Directory.Exists(lastOpenDir) Then
         fileLoadPath = lastOpenDir
      End If

      ' The filter is built from DaldatorPointStreamTrendViewerOffline.ReaderCollection, not from
      ' the readers passed to this dialog.
      Dim fileExtentionList As New List(Of Structures.FileExtention)
      ' The filter lists each reader's extension and description, and ".*" for "All files" comes
      ' last.
      For Each pointStreamReader As IPointStreamReader In DaldatorPointStreamTrendViewerOffline.ReaderCollection
         fileExtentionList.Add(New Structures.FileExtention(pointStreamReader.FileExtention, pointStreamReader.FileExtentionDescription))
      Next
      fileExtentionList.Add(New Structures.FileExtention(".*", "All files"))
      Dim fileExtentionCollection As New FileExtentionCollection(fileExtentionList.ToArray())

      Dim filter As String = fileExtentionCollection.Filter

      _FileManager = CreateFileManager(New FileManagerData("", filter, fileLoadPath, recentUsedFiles, True, 20), _Explorer)

   End Sub

   ''' <summary>
   ''' Subclasses can override this to supply a different file manager. It runs inside the
   ''' constructor, before the menus that use the result are built.
   ''' </summary>
   Protected Overridable Function CreateFileManager(ByVal fileManagerData As FileManagerData, ByVal explorer As IPointStreamViewerExplorer) As IFileManager
      Return New PointStreamViewerFileManager(fileManagerData, explorer)
   End Function

#End Region '#Region "Methods"
End Class
