' Hosts a point-stream explorer, its data grid, a menu strip, a context menu and a status strip in
' one user control that COM hosts can also create. The constructor stores the language manager,
' sets the visibility flags and builds both menus through ctrMenuItems. It then selects a language
' and draws the status strip. Each visibility setter rebuilds the menus, or refreshes the status
' strip, only when its value changes. A language change pushes captions to the explorer, the grid,
' every menu item and the status words. The status strip is refreshed on explorer events and on a
' one-second timer, and calls from other threads are marshalled to the UI thread first.
Imports System.Threading
Imports System.ComponentModel
Imports System.Text
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports Microsoft.Win32
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports System.Runtime.InteropServices
Imports System.Reflection


''' <summary>
''' Makes the control visible to COM with an automatically generated dual interface and a ProgId, so
''' COM hosts can create it by that name as well as by its class id.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ProgId("DALDATOR.ExplorerEx")> _
Public Class ExplorerEx
    Inherits UserControl

    ''' <summary>
    ''' Declared WithEvents so that _LanguageManager__SelectedLanguageChanged follows whichever
    ''' manager SetLanguageManager stores here. The constructor needs it before menus and languages
    ''' are built.
    ''' </summary>
    Friend WithEvents _languageManager As LanguageManager
    ''' <summary>
    ''' Replaced with a new instance on every ctrMenuItems run, so the file menu items always
    ''' receive a manager whose dialog filter lists the current readers.
    ''' </summary>
    Friend WithEvents _fileManager As DALDATOR.Core.INTERFACEs.IPointStreamViewerFileManager
    ''' <summary>
    ''' Points at the shared reader collection. Its _ReaderAdded event is wired by AddHandler in the
    ''' constructor, so adding a reader rebuilds the menus.
    ''' </summary>
    Friend WithEvents _readerCollection As PointStreamReaderCollection
    ''' <summary>
    ''' Blue heading labels for the context menu sections. They are recreated on every rebuild and
    ''' get their captions only from the language handler, which checks each one for Nothing.
    ''' </summary>
    Private _contextLabelFile As ToolStripLabel
    Private _contextLabelZoom As ToolStripLabel
    Private _contextLabelComment As ToolStripLabel
    Private _contextLabelOptions As ToolStripLabel
    ''' <summary>
    ''' Top-level menu strip items. Each is created only when its effective visibility holds and is
    ''' Nothing otherwise, which is why the language handler tests each before use.
    ''' </summary>
    Private _menuItemFile As ToolStripMenuItem
    Private _menuItemZoom As ToolStripMenuItem
    Private _menuItemComment As ToolStripMenuItem
    Private _menuItemOptions As ToolStripMenuItem
    Private _menuItemLanguage As ToolStripMenuItem
    ''' <summary>
    ''' Raw user choices. Most public visibility properties combine them with the visibility of a
    ''' parent, so the stored value and the value a getter returns can differ.
    ''' </summary>
    Private _dataGridViewVisible As Boolean
    Private _menuItemFileVisible As Boolean
    Private _menuItemZoomVisible As Boolean
    Private _menuItemCommentVisible As Boolean
    Private _menuItemOptionsVisible As Boolean
    Private _menuItemLanguageVisible As Boolean
    Private _menuItemLanguageEditVisible As Boolean
    Private _menuItemExitVisible As Boolean
    Private _menuItemsShortCutVisible As Boolean
    Private _menuStripVisible As Boolean
    Private _statusStripVisible As Boolean
    Private _menuItemLastUsedFilesVisible As Boolean
    Private _contextVisible As Boolean
    Private _statusSampleRateVisible As Boolean
    Private _menuItemZoomStepVisible As Boolean
    Private _menuItemCommentMoveVisible As Boolean

#Region "COM registration"

    ''' <summary>
    ''' Runs during COM registration with the full registry path of the class key. It adds an empty
    ''' Control subkey, which marks the class as an ActiveX control for hosts, and writes CodeBase
    ''' under InprocServer32 so the assembly can be found by file path.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterClass(ByVal key As String)
        ' Strip off HKEY_CLASSES_ROOT\ from the passed key as I don't need it
        Dim sb As StringBuilder = New StringBuilder(key)
        ' Registry.ClassesRoot opens paths relative to the hive, so the prefix is removed;
        ' "HKEY_CLASSES_ROOT\CLSID\{id}" becomes "CLSID\{id}".
        sb.Replace("HKEY_CLASSES_ROOT\", "")
        ' Open the key and add a SubKey to the InProcServer32 Key
        Dim k As RegistryKey = Registry.ClassesRoot.OpenSubKey(sb.ToString(), True)
        ' add a subkey named 'Control'
        Dim controlKey As RegistryKey = k.CreateSubKey("Control")
        ' Only the presence of the Control key matters, so it is closed at once without values.
        controlKey.Close()
        ' Relies on the standard registration having already written InprocServer32 under the
        ' class key before this function runs.
        Dim ctrl As RegistryKey = k.OpenSubKey("InprocServer32", True)
        ctrl.SetValue("CodeBase", Assembly.GetExecutingAssembly.CodeBase)
        ctrl.Close()
        k.Close()
    End Sub

    ''' <summary>
    ''' Reverses RegisterClass. It passes False to DeleteSubKey and DeleteValue so that a missing
    ''' Control key or CodeBase value does not throw, and it skips InprocServer32 when that key is
    ''' already gone.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterClass(ByVal key As String)
        Dim sb As StringBuilder = New StringBuilder(key)
        sb.Replace("HKEY_CLASSES_ROOT\", "")
        ' Open HKCR\CLSID\{<your CLSID>}\Control under the key and remove it   
        Dim k As RegistryKey
        k = Registry.ClassesRoot.OpenSubKey(sb.ToString(), True)
        k.DeleteSubKey("Control", False)
        Dim ctrl As RegistryKey = k.OpenSubKey("InprocServer32", True)
        If Not (ctrl Is Nothing) Then
            ctrl.DeleteValue("CodeBase", False)
            ctrl.Close()
        End If
        k.Close()
    End Sub

#End Region

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Parameterless constructor for the designer and for COM creation. It delegates to the main
    ''' constructor with a fresh LanguageManager.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.New(New LanguageManager)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' The order of steps matters: the language manager must be set before ctrMenuItems and
    ''' ctrLanguage use it, and the menus must exist before ctrLanguage sets the language item's
    ''' Visible. The timer is assigned first because it is WithEvents, so _timer_Tick is hooked, and
    ''' it stays disabled until setState_StatusStrip enables it.
    ''' </summary>
    Public Sub New(ByVal lngManager As ILanguageManager)

        Me._timer = New System.Windows.Forms.Timer With {.Interval = 1000}

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ContextMenuStrip = New ContextMenuStrip()
        ' A fresh ContextMenuStrip is created here, and ctrMenuItems later fills it and searches
        ' it for item references.
        BackColor = Color.White

        ' Only stores the manager; loading languages and applying captions happen in the calls
        ' further down.
        SetLanguageManager(lngManager)

        ' Alpha 30 of 255 gives the range controls a faint translucent black. DirectCast requires
        ' each range control to be a Control.
        DirectCast(Explorer.RangeXcontrol, Control).BackColor = Color.FromArgb(30, Color.Black)
        DirectCast(Explorer.RangeYcontrolLeft, Control).BackColor = Color.FromArgb(30, Color.Black)
        DirectCast(Explorer.RangeYcontrolRight, Control).BackColor = Color.FromArgb(30, Color.Black)

        ' Sets the field directly instead of the DataGridViewVisible property, whose setter would
        ' exit early anyway, and links the grid to the explorer to match the visible state.
        _dataGridViewVisible = True
        _dgv.SetExplorer(_explorer)

        ' Defaults go to the fields, not the properties, so the menus are not rebuilt once per
        ' flag. Last-used files, Exit, language editing and comment moving start off; everything
        ' else starts on. A single rebuild follows.
        _menuItemFileVisible = True
        _menuItemZoomVisible = True
        _menuItemCommentVisible = True
        _menuItemOptionsVisible = True
        _menuItemLanguageVisible = True
        _menuItemsShortCutVisible = True
        _menuStripVisible = True
        _contextVisible = True
        _statusStripVisible = True
        _menuItemLastUsedFilesVisible = False
        _menuItemExitVisible = False
        _statusSampleRateVisible = True
        _menuItemLanguageEditVisible = False
        _menuItemZoomStepVisible = True
        _menuItemCommentMoveVisible = False

        ' Builds the menus before ctrLanguage, whose Finally block sets Visible on the language
        ' item created here. The first status strip refresh also enables the timer when the strip
        ' is visible.
        ctrMenuItems()
        ctrLanguage()
        Me.setState_StatusStrip()

        ' Uses the shared reader collection. A new reader means a new file extension, so the
        ' handler rebuilds the menus to refresh the file dialog filter.
        _readerCollection = DaldatorPointStreamTrendViewerOffline.ReaderCollection
        AddHandler _readerCollection._ReaderAdded, AddressOf _ReaderCollection__ReaderAdded

    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Clears tooltips on ITool items only two levels deep: items directly in the collection and
    ''' the direct dropdown children of menu items. Non-menu top-level items and deeper levels are
    ''' not touched.
    ''' </summary>
    Private Sub ctrRemoveToolTipInfo(ByVal items As ToolStripItemCollection)
        'Für Datei Items
        For Each item As ToolStripItem In items
            If TypeOf item Is ToolStripMenuItem Then
                If TypeOf item Is ITool Then
                    CType(item, ITool).SetToolTipText(Nothing)
                End If


                For Each subItem As ToolStripItem In CType(item, ToolStripMenuItem).DropDownItems
                    If TypeOf subItem Is ITool Then
                        CType(subItem, ITool).SetToolTipText(Nothing)
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Disposes the four section labels, then removes the remaining context items one at a time.
    ''' Each pass disposes the first item and calls itself again, and Exit For ends the loop after
    ''' that one item. This relies on a disposed item leaving its owner's Items, so the recursion
    ''' stops once the collection is empty.
    ''' </summary>
    Private Sub disposeContextMenuItems()

        If Not (_contextLabelFile Is Nothing) Then
            _contextLabelFile.Dispose()
        End If
        If Not (_contextLabelZoom Is Nothing) Then
            _contextLabelZoom.Dispose()
        End If
        If Not (_contextLabelComment Is Nothing) Then
            _contextLabelComment.Dispose()
        End If
        If Not (_contextLabelOptions Is Nothing) Then
            _contextLabelOptions.Dispose()
        End If

        _contextLabelFile = Nothing
        _contextLabelZoom = Nothing
        _contextLabelComment = Nothing
        _contextLabelOptions = Nothing

        For Each item As ToolStripItem In ContextMenuStrip.Items
            If TypeOf item Is ToolStripMenuItem Then
                ' Menu items go through disposeMenuItem so that their first dropdown child is
                ' handled before the item itself.
                disposeMenuItem(CType(item, ToolStripMenuItem))
                item = CType(item, ToolStripMenuItem)
                disposeContextMenuItems()
            Else
                item.Dispose()
                item = Nothing
                disposeContextMenuItems()
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Disposes the four top-level menus through disposeMenuItem, then empties _menuStrip by
    ''' disposing its first item and recursing, which also covers the language item. The loop
    ''' variable is typed ToolStripMenuItem, which matches what ctrMenuItems adds to the strip.
    ''' </summary>
    Private Sub disposeMenuItems()

        If Not (_menuItemFile Is Nothing) Then
            disposeMenuItem(_menuItemFile)
        End If
        If Not (_menuItemZoom Is Nothing) Then
            disposeMenuItem(_menuItemZoom)
        End If
        If Not (_menuItemComment Is Nothing) Then
            disposeMenuItem(_menuItemComment)
        End If
        If Not (_menuItemOptions Is Nothing) Then
            disposeMenuItem(_menuItemOptions)
        End If


        _menuItemFile = Nothing
        _menuItemZoom = Nothing
        _menuItemComment = Nothing
        _menuItemOptions = Nothing

        For Each menuItem As ToolStripMenuItem In _menuStrip.Items

            menuItem.Dispose()
            menuItem = Nothing

            disposeMenuItems()
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Handles only the first dropdown child explicitly, recursing into it when it is a menu item,
    ''' because of Exit For; it then disposes the item itself. ByRef lets the final assignment clear
    ''' a field passed in, such as _menuItemFile.
    ''' </summary>
    Private Sub disposeMenuItem(ByRef menuItem As ToolStripMenuItem)
        For Each item As ToolStripItem In menuItem.DropDownItems
            If TypeOf item Is ToolStripMenuItem Then
                disposeMenuItem(CType(item, ToolStripMenuItem))
            Else
                item.Dispose()
                item = Nothing
            End If
            Exit For
        Next
        menuItem.Dispose()
        menuItem = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds every menu from scratch. It disposes the old items, creates labels and top-level
    ''' items, and recreates the file manager with the current readers' filter. It then fills the
    ''' context menu, fills the menu strip, applies the shortcut and tooltip rules, reapplies the
    ''' language and looks up the public item references. Every visibility setter and a newly added
    ''' reader lead here.
    ''' </summary>
    Private Sub ctrMenuItems()

        disposeContextMenuItems()
        disposeMenuItems()

        ' Labels are created even when the context menu is hidden; they are simply not added then.
        _contextLabelFile = New ToolStripLabel With {.ForeColor = Color.Blue}
        _contextLabelZoom = New ToolStripLabel With {.ForeColor = Color.Blue}
        _contextLabelComment = New ToolStripLabel With {.ForeColor = Color.Blue}
        _contextLabelOptions = New ToolStripLabel With {.ForeColor = Color.Blue}

        ' The getters already fold in parent visibility. With the menu strip hidden but the
        ' context menu shown, _menuItemFile is still created, but it is never filled or added,
        ' because that only happens inside the MenuStripVisible branch.
        If MenuItemFileVisible Then
            _menuItemFile = New ToolStripMenuItem
        End If
        If MenuItemZoomVisible Then
            _menuItemZoom = New ToolStripMenuItem
        End If
        If MenuItemCommentVisible Then
            _menuItemComment = New ToolStripMenuItem
        End If
        If MenuItemOptionsVisible Then
            _menuItemOptions = New ToolStripMenuItem
        End If

        ' Each reader contributes its extension and description, and an "All files" entry is
        ' appended last, so it is the final choice in the dialog filter.
        Dim listOfFileExtention As New List(Of DALDATOR.Core.Structures.FileExtention)()

        For Each reader As IPointStreamReader In DaldatorPointStreamTrendViewerOffline.ReaderCollection
            listOfFileExtention.Add(New DALDATOR.Core.Structures.FileExtention(reader.FileExtention, reader.FileExtentionDescription))
        Next
        listOfFileExtention.Add(New DALDATOR.Core.Structures.FileExtention(DALDATOR.Core.Enums.FileExtention.All, "All files"))

        ' A new file manager is built on every rebuild, starting in the current directory (CurDir)
        ' with an empty file name and an empty file list. The file items created below are given
        ' this instance.
        setFileManager(New PointStreamViewerFileManager(New FileManagerData("", New FileExtentionCollection(listOfFileExtention.ToArray() _
                                                                                                    ).Filter,
                                                                            CurDir, New String() {},
                                                                       True, 20), _explorer))

        ' A separator is added before a section only when something already precedes it, so the
        ' menu never starts with one. With File hidden and Zoom shown, the context menu begins
        ' directly with the Zoom label.
        Me.ContextMenuStrip.Items.Clear()
        If ContextVisible Then

            If MenuItemFileVisible Then
                If Me.ContextMenuStrip.Items.Count > 0 Then
                    Me.ContextMenuStrip.Items.Add(New ToolStripSeparator)
                End If

                Me.ContextMenuStrip.Items.Add(_contextLabelFile)

                ctrNewMenuItemFile(Me.ContextMenuStrip.Items)
            End If
            If MenuItemZoomVisible Then

                If Me.ContextMenuStrip.Items.Count > 0 Then
                    Me.ContextMenuStrip.Items.Add(New ToolStripSeparator)
                End If

                Me.ContextMenuStrip.Items.Add(_contextLabelZoom)

                ' In the context menu the zoom step items follow MenuItemZoomStepVisible, while
                ' the menu strip always gets them (True is passed below). The comment move items
                ' work the same way with MenuItemCommentMoveVisible.
                ctrNewMenuItemZoom(Me.ContextMenuStrip.Items, MenuItemZoomStepVisible)

            End If
            If MenuItemCommentVisible Then

                If Me.ContextMenuStrip.Items.Count > 0 Then
                    Me.ContextMenuStrip.Items.Add(New ToolStripSeparator)
                End If

                Me.ContextMenuStrip.Items.Add(_contextLabelComment)

                ctrNewMenuItemComment(Me.ContextMenuStrip.Items, MenuItemCommentMoveVisible)

            End If
            If MenuItemOptionsVisible Then

                If Me.contextMenuStrip.Items.Count > 0 Then
                    Me.ContextMenuStrip.Items.Add(New ToolStripSeparator)
                End If

                Me.ContextMenuStrip.Items.Add(_contextLabelOptions)

                ctrNewMenuItemOptions(Me.ContextMenuStrip.Items)

            End If

        End If


        ' Dropdowns are filled before their parents are added, and the strip order is File, Zoom,
        ' Comment, Options, Language.
        If MenuStripVisible Then
            If MenuItemFileVisible Then
                ctrNewMenuItemFile(_menuItemFile.DropDownItems)
            End If
            If MenuItemZoomVisible Then
                ctrNewMenuItemZoom(_menuItemZoom.DropDownItems, True)
            End If
            If MenuItemCommentVisible Then
                ctrNewMenuItemComment(_menuItemComment.DropDownItems, True)
            End If
            If MenuItemOptionsVisible Then
                ctrNewMenuItemOptions(_menuItemOptions.DropDownItems)
            End If
            If MenuItemLanguageVisible Then
                _menuItemLanguage = ctrMenuItemLangauge()
            End If

            If MenuItemFileVisible Then
                _menuStrip.Items.Add(_menuItemFile)
            End If
            If MenuItemZoomVisible Then
                _menuStrip.Items.Add(_menuItemZoom)
            End If
            If MenuItemCommentVisible Then
                _menuStrip.Items.Add(_menuItemComment)
            End If
            If MenuItemOptionsVisible Then
                _menuStrip.Items.Add(_menuItemOptions)
            End If
            If MenuItemLanguageVisible Then
                _menuStrip.Items.Add(_menuItemLanguage)
            End If

            ' An enabled menu strip with no visible sections is hidden instead of shown empty.
            _menuStrip.Visible = _menuStrip.Items.Count > 0
        Else
            _menuStrip.Visible = False
        End If

        ' Uses the raw flag. When shortcuts are off, keys are cleared recursively on both strips
        ' after all items exist.
        If Not _menuItemsShortCutVisible Then
            setShortCutNull(_menuStrip.Items)
            setShortCutNull(Me.ContextMenuStrip.Items)
        End If

        ' Tooltips are stripped from both strips each rebuild, because new items are created every
        ' time.
        ctrRemoveToolTipInfo(Me.ContextMenuStrip.Items)
        ctrRemoveToolTipInfo(_menuStrip.Items)

        ' Runs only after every item exists, so any language update it triggers covers the new
        ' items.
        _languageManager.PerformLanguageChanged()
        ' Must follow the context menu fill, because the references are searched only in
        ' ContextMenuStrip.Items.
        setStateMenuItemReference()


    End Sub
    ''' <summary>
    ''' Adds the file commands in a fixed order. Every item shares the _fileManager created just
    ''' before, and most also receive the explorer. Last-used files and Exit, with its separator,
    ''' are optional; Exit is given this control.
    ''' </summary>
    Private Sub ctrNewMenuItemFile(ByVal items As ToolStripItemCollection)
        items.Add(New ToolMenuItemCarSystemFileOpen(_fileManager))
        If MenuItemLastUsedFilesVisible Then
            items.Add(New ToolMenuItemCarSystemFileLastUsedFiles(_fileManager))
        End If
        items.Add(New ToolMenuItemCarSystemFileSaveAs(_fileManager, _explorer))
        items.Add(New ToolMenuItemCarSystemFilePreview(_fileManager, _explorer))
        items.Add(New ToolMenuItemCarSystemFilePrint(_fileManager, _explorer))
        items.Add(New ToolMenuItemCarSystemFileFastPrint(_fileManager, _explorer))
        items.Add(New ToolMenuItemCarSystemFileCopyClip(_fileManager, _explorer))
        items.Add(New ToolMenuItemCarSystemFileViewHistory(_fileManager, _explorer))

        If MenuItemExitVisible Then
            items.Add(New ToolStripSeparator)
            items.Add(New ToolMenuItemExplorerExExit(Me))
        End If

    End Sub
    ''' <summary>
    ''' isMenu inserts the four step items between Zoom In and Show Total View; all items act on
    ''' _explorer.
    ''' </summary>
    Private Sub ctrNewMenuItemZoom(ByVal items As ToolStripItemCollection, ByVal isMenu As Boolean)

        items.Add(New ToolMenuItemCarSystemZoomOff(_explorer))
        items.Add(New ToolMenuItemCarSystemZoomOn(_explorer))
        items.Add(New ToolMenuItemCarSystemZoomX(_explorer))
        items.Add(New ToolMenuItemCarSystemZoomY(_explorer))
        items.Add(New ToolMenuItemCarSystemZoomOut(_explorer))
        items.Add(New ToolMenuItemCarSystemZoomIn(_explorer))

        If isMenu Then
            items.Add(New ToolMenuItemCarSystemZoomStepbackward(_explorer))
            items.Add(New ToolMenuItemCarSystemZoomStepforward(_explorer))
            items.Add(New ToolMenuItemCarSystemZoomStepup(_explorer))
            items.Add(New ToolMenuItemCarSystemZoomStepdown(_explorer))

        End If
        items.Add(New ToolMenuItemCarSystemShowTotalView(_explorer))
        
    End Sub
    ''' <summary>
    ''' isMenu inserts the four move-selection items before the two delete items.
    ''' </summary>
    Private Sub ctrNewMenuItemComment(ByVal items As ToolStripItemCollection, ByVal isMenu As Boolean)

        items.Add(New ToolMenuItemCarSystemCommentEditOff(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentEditOn(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentPoint(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentLabel(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentEllipse(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentRectangle(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentLine(_explorer))

        If isMenu Then
            items.Add(New ToolMenuItemCarSystemCommentMoveSelectionUp(_explorer))
            items.Add(New ToolMenuItemCarSystemCommentMoveSelectionRight(_explorer))
            items.Add(New ToolMenuItemCarSystemCommentMoveSelectionLeft(_explorer))
            items.Add(New ToolMenuItemCarSystemCommentMoveSelectionDown(_explorer))

        End If

        items.Add(New ToolMenuItemCarSystemCommentDeleteSelected(_explorer))
        items.Add(New ToolMenuItemCarSystemCommentDeleteAll(_explorer))
        
    End Sub
    ''' <summary>
    ''' Separators split the options into display, x-range/focus, scaling and marking groups. The
    ''' last item receives this control, not the explorer, because it toggles DataGridViewVisible.
    ''' </summary>
    Private Sub ctrNewMenuItemOptions(ByVal items As ToolStripItemCollection)
        items.Add(New ToolMenuItemCarSystemShowBars(_explorer))
        items.Add(New ToolMenuItemCarSystemShowCursors(_explorer))
        items.Add(New ToolMenuItemCarSystemFlagInfo(_explorer))
        items.Add(New ToolStripSeparator)
        items.Add(New ToolMenuItemCarSystemRangeXcounted(_explorer))
        items.Add(New ToolMenuItemCarSystemRangeXstepped(_explorer))
        items.Add(New ToolMenuItemCarSystemFocusSelectedChannel(_explorer))
        items.Add(New ToolStripSeparator)
        items.Add(New ToolMenuItemCarSystemSameScalingOn(_explorer))
        items.Add(New ToolMenuItemCarSystemSameScalingOff(_explorer))
        items.Add(New ToolStripSeparator)
        items.Add(New ToolMenuItemCarSystemMarkPoints(_explorer))
        items.Add(New ToolMenuItemExplorerExDataGridViewVisible(Me))
    End Sub


    ''' <summary>
    ''' Builds a language item and adds an edit sub-item only when the language-edit visibility
    ''' holds, which itself needs the language item to be visible. The edit item is given every
    ''' Translate enum name as its list of keys.
    ''' </summary>
    Private Function ctrMenuItemLangauge() As ToolStripMenuItem

        If MenuItemLanguageُEditVisible Then
            Return New ToolMenuItemLanguageManager(_languageManager, New ToolMenuItemLanguageEdit(_languageManager, [Enum].GetNames(GetType(Translate))))

        End If

        Return New ToolMenuItemLanguageManager(_languageManager)

        
    End Function
    ''' <summary>
    ''' Loads language files from the Languages folder beside the program, wherever it was started
    ''' from, and only when none are loaded yet. A language is then chosen by exact match of the
    ''' thread culture name, then en-US, then none.
    ''' </summary>
    Private Sub ctrLanguage()
        ' On an exception the catch applies the default captions and leaves, but Finally still
        ' runs before the exit. Example: with culture de-DE and files for de-DE and en-US, de-DE
        ' is chosen; with fr-FR, en-US is chosen; with neither, nothing is selected.
        Try

            'Language laden
            If _languageManager.Languages.Count = 0 Then

                'Lade alle vorhanden Language-Dateien
                _languageManager.Load(My.Application.Info.DirectoryPath & "\Languages")
            End If

        Catch ex As Exception
            'No Language-Files, Standard Language certainly!
            _languageManager.PerformLanguageChanged()
            Exit Sub

        Finally
            ' Shows the language item only when at least one language is loaded. This relies on
            ' ctrMenuItems having created the item, which the constructor's defaults and call
            ' order provide.
            _menuItemLanguage.Visible = (Not (_languageManager.Languages) Is Nothing AndAlso (_languageManager.Languages.Count > 0))

        End Try

        ' Matching is exact by culture name, so a thread culture of "de-AT" does not match a
        ' "de-DE" file and falls through to en-US.
        Dim cultureName As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name

        For Each language As ILanguage In _languageManager.Languages
            If language.CultureInfo.Name = cultureName Then
                _languageManager.SelectLanguage(language)
                Exit For
            End If
        Next

        'Thread mit der aktuellen Language
        If Not (_languageManager.SelectedLanguage Is Nothing) Then
            Exit Sub
        End If

        'Select Language ist noch nicht gesetzt worden, also Default: Language EN
        'Language en setzen
        For Each language As ILanguage In _languageManager.Languages
            If language.CultureInfo.Name = "en-US" Then
                _languageManager.SelectLanguage(language)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the language only on items directly in the collection, without recursing. For that
    ''' reason the language handler passes each top-level dropdown separately.
    ''' </summary>
    Private Sub setMenuItemLangauge(ByVal items As ToolStripItemCollection, ByVal e As LanguageChangedEventArgs)
        For Each item As ToolStripItem In items
            If TypeOf item Is ILanguageProperty Then
                CType(item, ILanguageProperty).SetLanguage(e.Language)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The filter is baked into the file manager and the file manager into the file items, so the
    ''' whole menu set is rebuilt rather than just the filter.
    ''' </summary>
    Private Sub _ReaderCollection__ReaderAdded(
                   ByVal sender As Object,
                   ByVal e As System.EventArgs)
        ' updatet das ContextMenuItem für die File Dialoge
        ctrMenuItems()
    End Sub
#End Region


    ''' <summary>
    ''' Closes the explorer and then stops and releases the status timer, so no tick can fire
    ''' against a disposed control. The Boolean from Close is ignored here.
    ''' </summary>
    Private Sub ExplorerEx_Disposed(
        ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.Close()
        Me.dispose_StatusStrip()
    End Sub

    ''' <summary>
    ''' Returns whatever the explorer reports from its own Close.
    ''' </summary>
    Public Function Close() As Boolean
        Return Me._explorer.Close
    End Function

    ''' <summary>
    ''' Wraps the single path in a one-element array for the explorer's array loader and returns the
    ''' first entry of its result.
    ''' </summary>
    Public Function LoadFile(ByVal fullFilename As String) As IPointStreamViewerOffline
        Return _explorer.LoadFileArrayAsync(New String() {fullFilename})(0)
    End Function

    ''' <summary>
    ''' Same as the single-path overload, but forwards tab page settings with the file.
    ''' </summary>
    Public Function LoadFile(
            ByVal fullFilename As String,
            ByVal tabpageSettings As OsiTabpageSettings) As IPointStreamViewerOffline
        Return _explorer.LoadFileArrayAsync(
                            New String() {fullFilename},
                            tabpageSettings)(0)
    End Function

    ''' <summary>
    ''' Passes the reload straight to the explorer and returns the viewer it yields.
    ''' </summary>
    Public Function ReloadFile(
            ByVal fullFilename As String) As IPointStreamViewerOffline
        Return _explorer.ReLoadFileAsync(fullFilename)
    End Function

    Public Function ReloadFile(
        ByVal fullFilename As String,
        ByVal tabpageSettings As OsiTabpageSettings) As IPointStreamViewerOffline
        Return _explorer.ReLoadFileAsync(fullFilename, tabpageSettings)
    End Function

    ''' <summary>
    ''' Opens a viewer from online data instead of a file and returns it.
    ''' </summary>
    Public Function Open(ByVal onlineData As OpenOnlineData) As IPointStreamViewerOffline
        Return _explorer.OpenViewer(onlineData)

    End Function

    ''' <summary>
    ''' The viewer must implement IOsiControl. The sample is stamped with the local time at which
    ''' this call runs, so callers supply only the channel and the value.
    ''' </summary>
    Public Sub SetSample(
        ByVal viewer As IPointStreamViewerOffline,
        ByVal channelIndex As Int32,
        ByVal SampleValue As Single)

        CType(viewer, IOsiControl).setSample(channelIndex, Date.Now, SampleValue)

    End Sub

    ''' <summary>
    ''' Same casting and timestamping as SetSample, but uses the viewer's SpreadSample.
    ''' </summary>
    Public Sub SpreadSample(
        ByVal viewer As IPointStreamViewerOffline,
        ByVal channelIndex As Int32,
        ByVal SampleValue As Single)

        CType(viewer, IOsiControl).SpreadSample(channelIndex, Date.Now, SampleValue)

    End Sub

    ''' <summary>
    ''' Rejects Nothing with ExNullParamException. This overload goes through ICarSystemControl with
    ''' an interval, while the one below uses IOsiControl's parameterless Refresh.
    ''' </summary>
    Public Sub RefreshViewer(
            ByVal viewer As IPointStreamViewerOffline,
            ByVal refreshInterval As Int32)
        If viewer Is Nothing Then
            Throw New ExNullParamException("viewer")
        End If

        CType(viewer, ICarSystemControl).Refresh(refreshInterval)

    End Sub

    Public Sub RefreshViewer(
        ByVal viewer As IPointStreamViewerOffline)

        If viewer Is Nothing Then
            Throw New ExNullParamException("viewer")
        End If

        CType(viewer, IOsiControl).Refresh()

    End Sub

    ''' <summary>
    ''' Rejects Nothing, then lets the explorer close that viewer.
    ''' </summary>
    Public Sub CloseViewer(
        ByVal viewer As IPointStreamViewerOffline)

        If viewer Is Nothing Then
            Throw New ExNullParamException("viewer")
        End If

        _explorer.CloseViewer(viewer)

    End Sub

    ''' <summary>
    ''' These Show and Hide methods only set properties, so each one rebuilds the menus, or
    ''' refreshes the status strip, only when the value actually changes.
    ''' </summary>
    Public Sub ShowMenuStrip()
        MenuStripVisible = True
    End Sub
    Public Sub HideMenuStrip()
        MenuStripVisible = False
    End Sub

    Public Sub ShowContext()
        ContextVisible = True
    End Sub
    Public Sub HideContext()
        ContextVisible = False
    End Sub

    ''' <summary>
    ''' Goes through DataGridViewVisible, which reorders, shows or hides, and links or unlinks the
    ''' grid without rebuilding any menu.
    ''' </summary>
    Public Sub ShowDataGridView()
        DataGridViewVisible = True
    End Sub
    Public Sub HideDataGridView()
        DataGridViewVisible = False
    End Sub

    Public Sub ShowMenuItemFile()
        MenuItemFileVisible = True
    End Sub
    Public Sub HideMenuItemFile()
        MenuItemFileVisible = False
    End Sub

    Public Sub ShowMenuItemZoom()
        MenuItemZoomVisible = True
    End Sub
    Public Sub HideMenuItemExit()
        MenuItemExitVisible = False
    End Sub

    Public Sub ShowMenuItemExit()
        MenuItemExitVisible = True
    End Sub

    Public Sub HideMenuItemZoom()
        MenuItemZoomVisible = False
    End Sub

    Public Sub ShowMenuItemComment()
        MenuItemCommentVisible = True
    End Sub
    Public Sub HideMenuItemComment()
        MenuItemCommentVisible = False

    End Sub

    Public Sub ShowMenuItemOptions()
        MenuItemOptionsVisible = True
    End Sub
    Public Sub HideMenuItemOptions()
        MenuItemOptionsVisible = False

    End Sub
    Public Sub ShowMenuItemLanguage()
        MenuItemLanguageVisible = True
    End Sub
    Public Sub HideMenuItemLanguage()
        MenuItemLanguageVisible = False
    End Sub
    Public Sub ShowMenuItemsShortCut()
        MenuItemsShortCutVisible = True
    End Sub
    Public Sub HideMenuItemLanguageُEdit()
        MenuItemLanguageُEditVisible = False
    End Sub
    Public Sub ShowMenuItemLanguageُEdit()
        MenuItemLanguageُEditVisible = True
    End Sub
    Public Sub HideMenuItemsShortCut()
        MenuItemsShortCutVisible = False
    End Sub
    ''' <summary>
    ''' The status strip setters refresh the strip itself instead of rebuilding the menus.
    ''' </summary>
    Public Sub ShowStatusStrip()
        StatusStripVisible = True
    End Sub
    Public Sub HideStatusStrip()
        StatusStripVisible = False
    End Sub
    Public Sub ShowMenuItemLastUsedFiles()
        MenuItemLastUsedFilesVisible = True
    End Sub
    Public Sub HideMenuItemLastUsedFiles()
        MenuItemLastUsedFilesVisible = False
    End Sub
    ''' <summary>
    ''' The sample rate setter rebuilds the menus. Once the timer is running, the label change
    ''' appears by the next one-second tick at the latest.
    ''' </summary>
    Public Sub ShowStatusSampleRate()
        StatusSampleRateVisible = True
    End Sub
    Public Sub HideStatusSampleRate()
        StatusSampleRateVisible = False
    End Sub

    ''' <summary>
    ''' Returns the shared reader collection assigned in the constructor.
    ''' </summary>
    Public ReadOnly Property ReaderCollection() As PointStreamReaderCollection
        Get
            Return (_readerCollection)
        End Get

    End Property
    ''' <summary>
    ''' Exposes the hosted explorer through its interface; the constructor and handleFontChanged
    ''' cast it back to Control where needed.
    ''' </summary>
    Public ReadOnly Property Explorer() As IPointStreamViewerExplorer
        Get
            Return _explorer
        End Get

    End Property

    Public ReadOnly Property DataGridView() As DaldatorPointStreamTrendViewerDGV
        Get
            Return _dgv
        End Get

    End Property


    ''' <summary>
    ''' Rebuilds the menus on change because several item visibility getters depend on this value.
    ''' </summary>
    Public Property MenuStripVisible() As Boolean
        Get
            Return _menuStripVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuStripVisible = value Then
                Exit Property
            End If
            _menuStripVisible = value
            ctrMenuItems()
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as MenuStripVisible: the context menu state feeds the item getters, so a change
    ''' triggers a rebuild.
    ''' </summary>
    Public Property ContextVisible() As Boolean
        Get
            Return _contextVisible
        End Get
        Set(ByVal value As Boolean)
            If _contextVisible = value Then
                Exit Property
            End If
            _contextVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Only a real change does any work. When the grid is shown, the splitter is moved in front of
    ''' it in Controls, then both are shown or hidden together, and the grid is linked to or
    ''' unlinked from the explorer.
    ''' </summary>
    Public Property DataGridViewVisible() As Boolean
        Get
            Return _dataGridViewVisible
        End Get
        Set(ByVal value As Boolean)
            ' Named constants let the Select Case below read as on and off instead of True and
            ' False.
            Const State_On As Boolean = True
            Const State_Off As Boolean = False

            If _dataGridViewVisible = value Then
                Exit Property
            End If

            _dataGridViewVisible = value

            If value Then
                ' Docked controls are laid out from the highest Controls index down, so the
                ' splitter needs a lower index than the grid to sit next to it. Example: grid at 1
                ' and splitter at 2 moves the splitter to 1 and the grid to 2.
                Dim idxDGV As Integer = Me.Controls.IndexOf(_dgv)
                Dim idxSplitter As Integer = Me.Controls.IndexOf(_splitter)

                If idxSplitter > idxDGV Then
                    'Reihenfolge ändern
                    Me.Controls.SetChildIndex(_splitter, idxDGV)
                End If
            End If

            _dgv.Visible = value
            _splitter.Visible = value

            ' A hidden grid is detached from the explorer, so it no longer tracks it until it is
            ' shown and linked again.
            Select Case value
                Case State_Off
                    _dgv.setExplorer(Nothing)
                Case State_On
                    _dgv.setExplorer(_explorer)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Effective visibility is the flag and at least one of menu strip or context menu. Example:
    ''' flag True with both hidden gives False, so ctrMenuItems creates no File menu.
    ''' </summary>
    Public Property MenuItemFileVisible() As Boolean
        Get
            Return _menuItemFileVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemFileVisible = value Then
                Exit Property
            End If
            _menuItemFileVisible = value
            ctrMenuItems()
        End Set
    End Property
    ''' <summary>
    ''' Exit can only appear inside the File section, so it also requires MenuItemFileVisible.
    ''' </summary>
    Public Property MenuItemExitVisible() As Boolean
        Get
            Return _menuItemExitVisible AndAlso MenuItemFileVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuItemExitVisible = value Then
                Exit Property
            End If
            _menuItemExitVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as the File section: the flag counts only while the menu strip or the context menu
    ''' is shown.
    ''' </summary>
    Public Property MenuItemZoomVisible() As Boolean
        Get
            Return _menuItemZoomVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemZoomVisible = value Then
                Exit Property
            End If
            _menuItemZoomVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Only the context menu reads this; the menu strip always includes the zoom step items.
    ''' </summary>
    Public Property MenuItemZoomStepVisible() As Boolean
        Get
            Return _menuItemZoomStepVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuItemZoomStepVisible = value Then
                Exit Property
            End If
            _menuItemZoomStepVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Only the context menu reads this; the menu strip always includes the move-selection items.
    ''' </summary>
    Public Property MenuItemCommentMoveVisible() As Boolean
        Get
            Return _menuItemCommentMoveVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuItemCommentMoveVisible = value Then
                Exit Property
            End If
            _menuItemCommentMoveVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as the File section: the flag counts only while the menu strip or the context menu
    ''' is shown.
    ''' </summary>
    Public Property MenuItemCommentVisible() As Boolean
        Get
            Return _menuItemCommentVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemCommentVisible = value Then
                Exit Property
            End If
            _menuItemCommentVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as the File section: the flag counts only while the menu strip or the context menu
    ''' is shown.
    ''' </summary>
    Public Property MenuItemOptionsVisible() As Boolean
        Get
            Return _menuItemOptionsVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemOptionsVisible = value Then
                Exit Property
            End If
            _menuItemOptionsVisible = value
            ctrMenuItems()
        End Set
    End Property
    ''' <summary>
    ''' Same parent rule as the other sections, although the language item is only ever placed on
    ''' the menu strip.
    ''' </summary>
    Public Property MenuItemLanguageVisible() As Boolean
        Get
            Return _menuItemLanguageVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemLanguageVisible = value Then
                Exit Property
            End If
            _menuItemLanguageVisible = value
            ctrMenuItems()
        End Set
    End Property

    ''' <summary>
    ''' The edit entry lives inside the language item, so it requires MenuItemLanguageVisible as
    ''' well.
    ''' </summary>
    Public Property MenuItemLanguageُEditVisible() As Boolean
        Get
            Return _menuItemLanguageEditVisible AndAlso MenuItemLanguageVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuItemLanguageEditVisible = value Then
                Exit Property
            End If
            _menuItemLanguageEditVisible = value
            ctrMenuItems()
        End Set
    End Property


    ''' <summary>
    ''' Only the status strip depends on this, so it is refreshed directly and the menus are left
    ''' alone.
    ''' </summary>
    Public Property StatusStripVisible() As Boolean
        Get
            Return _statusStripVisible
        End Get
        Set(ByVal value As Boolean)
            If _statusStripVisible = value Then
                Exit Property
            End If

            _statusStripVisible = value

            Me.setState_StatusStrip()


        End Set
    End Property

    ''' <summary>
    ''' The getter also requires the status strip itself to be visible, so setState_StatusStrip
    ''' computes no rate while the strip is hidden.
    ''' </summary>
    Public Property StatusSampleRateVisible() As Boolean
        Get
            Return StatusStripVisible AndAlso _statusSampleRateVisible
        End Get
        Set(ByVal value As Boolean)
            If _statusSampleRateVisible = value Then
                Exit Property
            End If
            _statusSampleRateVisible = value
            ctrMenuItems()
        End Set
    End Property
    ''' <summary>
    ''' Last-used files sit in the File section, so they also require MenuItemFileVisible.
    ''' </summary>
    Public Property MenuItemLastUsedFilesVisible() As Boolean
        Get
            Return _menuItemLastUsedFilesVisible AndAlso MenuItemFileVisible
        End Get
        Set(ByVal value As Boolean)
            If _menuItemLastUsedFilesVisible = value Then
                Exit Property
            End If
            _menuItemLastUsedFilesVisible = value
            ctrMenuItems()
        End Set
    End Property
    ''' <summary>
    ''' When switched on, the rebuild recreates items with their own shortcut keys. When switched
    ''' off, shortcuts are cleared on both strips after the rebuild.
    ''' </summary>
    Public Property MenuItemsShortCutVisible() As Boolean
        Get
            Return _menuItemsShortCutVisible AndAlso (MenuStripVisible OrElse ContextVisible)
        End Get
        Set(ByVal value As Boolean)
            If _menuItemsShortCutVisible = value Then
                Exit Property
            End If
            _menuItemsShortCutVisible = value

            ctrMenuItems()
            If value Then
                Exit Property
            End If
            setShortCutNull(_menuStrip.Items)

            setShortCutNull(Me.ContextMenuStrip.Items)
        End Set
    End Property

    ''' <summary>
    ''' Recurses through every dropdown level. Only ToolMenuItemBase items have their keys set to
    ''' None; other items are just walked through.
    ''' </summary>
    Private Sub setShortCutNull(ByVal items As ToolStripItemCollection)
        For Each item As ToolStripItem In items
            If TypeOf item Is ToolMenuItemBase Then
                CType(item, ToolMenuItemBase).SetShortCutKeys(Keys.None)
            End If
            If TypeOf item Is System.Windows.Forms.ToolStripMenuItem Then
                setShortCutNull(CType(item, System.Windows.Forms.ToolStripMenuItem).DropDownItems)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Holds the mark-points item found in the context menu and is refreshed with the other
    ''' references.
    ''' </summary>
    Private WithEvents _menuItemMarkPoints As ToolStripMenuItem

    ''' <summary>
    ''' Refreshes every public item reference after a rebuild by searching only the context menu. An
    ''' item that exists only on the menu strip yields Nothing: with the context menu hidden, every
    ''' reference is Nothing, and with MenuItemZoomStepVisible off the four zoom step references are
    ''' Nothing. The move-selection and line items get no reference at all.
    ''' </summary>
    Private Sub setStateMenuItemReference()
        _menuItemFileOpen = getMenuItemReference(GetType(ToolMenuItemCarSystemFileOpen))
        _menuItemFileSaveAs = getMenuItemReference(GetType(ToolMenuItemCarSystemFileSaveAs))
        _menuItemFilePreview = getMenuItemReference(GetType(ToolMenuItemCarSystemFilePreview))
        _menuItemFilePrint = getMenuItemReference(GetType(ToolMenuItemCarSystemFilePrint))
        _menuItemFileFastPrint = getMenuItemReference(GetType(ToolMenuItemCarSystemFileFastPrint))
        _menuItemFileCopyClip = getMenuItemReference(GetType(ToolMenuItemCarSystemFileCopyClip))
        _menuItemFileHistory = getMenuItemReference(GetType(ToolMenuItemCarSystemFileViewHistory))

        _menuItemZoomOff = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomOff))
        _menuItemZoomArea = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomOn))
        _menuItemZoomHorizontal = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomX))
        _menuItemZoomVertical = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomY))
        _menuItemZoomIn = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomIn))
        _menuItemZoomOut = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomOut))
        _menuItemZoomStepRight = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomStepforward))
        _menuItemZoomStepLeft = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomStepbackward))
        _menuItemZoomStepUp = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomStepup))
        _menuItemZoomStepDown = getMenuItemReference(GetType(ToolMenuItemCarSystemZoomStepdown))
        _menuItemZoomTotalView = getMenuItemReference(GetType(ToolMenuItemCarSystemShowTotalView))

        _menuItemCommentEditOff = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentEditOff))
        _menuItemCommentEditON = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentEditOn))
        _menuItemCommentPoint = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentPoint))
        _menuItemCommentLabel = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentLabel))
        _menuItemCommentEllipse = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentEllipse))
        _menuItemCommentRectangle = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentRectangle))
        _menuItemCommentDeleteSelection = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentDeleteSelected))
        _menuItemCommentDeleteAll = getMenuItemReference(GetType(ToolMenuItemCarSystemCommentDeleteAll))

        _menuItemShowBars = getMenuItemReference(GetType(ToolMenuItemCarSystemShowBars))
        _menuItemShowCursor = getMenuItemReference(GetType(ToolMenuItemCarSystemShowCursors))
        _menuItemFlagInfo = getMenuItemReference(GetType(ToolMenuItemCarSystemFlagInfo))

        _menuItemCounted = getMenuItemReference(GetType(ToolMenuItemCarSystemRangeXcounted))
        _menuItemStepped = getMenuItemReference(GetType(ToolMenuItemCarSystemRangeXstepped))
        _menuItemFocused = getMenuItemReference(GetType(ToolMenuItemCarSystemFocusSelectedChannel))

        _menuItemSameScalingForAllChannels = getMenuItemReference(GetType(ToolMenuItemCarSystemSameScalingOn))
        _menuItemIndividualScalingforAllChannels = getMenuItemReference(GetType(ToolMenuItemCarSystemSameScalingOff))

        _menuItemMarkPoints = getMenuItemReference(GetType(ToolMenuItemCarSystemMarkPoints))

        _menuItemShowInfoTable = getMenuItemReference(GetType(ToolMenuItemExplorerExDataGridViewVisible))

    End Sub

    ''' <summary>
    ''' Compares short type names, without namespace, among the top-level context items only, and
    ''' returns the first match or Nothing. The tool items are added directly to
    ''' ContextMenuStrip.Items, so one level is enough.
    ''' </summary>
    Private Function getMenuItemReference(ByVal targetType As Type) As ToolStripItem
        For Each item As ToolStripItem In Me.ContextMenuStrip.Items
            If item.GetType.Name = targetType.Name Then
                Return item
            End If
        Next
        Return Nothing

    End Function
    Private _menuItemFileOpen As ToolStripItem
    ''' <summary>
    ''' Each property below returns its located item cast to ToolMenuItemCarSystemcore. A missing
    ''' item gives Nothing, and a found item must derive from that type, or DirectCast throws.
    ''' </summary>
    Public ReadOnly Property MenuItemFileOpen() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFileOpen, ToolMenuItemCarSystemcore)
        End Get
    End Property
    Private _menuItemFileSaveAs As ToolStripItem
    Public ReadOnly Property MenuItemFileSaveAs() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFileSaveAs, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFilePreview As ToolStripItem

    Public ReadOnly Property MenuItemFilePreview() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFilePreview, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFilePrint As ToolStripItem

    Public ReadOnly Property MenuItemFilePrint() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFilePrint, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFileFastPrint As ToolStripItem

    Public ReadOnly Property MenuItemFileFastPrint() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFileFastPrint, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFileCopyClip As ToolStripItem

    Public ReadOnly Property MenuItemFileCopyClip() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFileCopyClip, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFileHistory As ToolStripItem

    Public ReadOnly Property MenuItemFileHistory() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFileHistory, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomOff As ToolStripItem

    Public ReadOnly Property MenuItemZoomOff() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomOff, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomArea As ToolStripItem

    ''' <summary>
    ''' "Area" is backed by the zoom-on item.
    ''' </summary>
    Public ReadOnly Property MenuItemZoomArea() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomArea, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomHorizontal As ToolStripItem

    ''' <summary>
    ''' "Horizontal" is backed by the x-zoom item, and "Vertical" further down by the y-zoom item.
    ''' </summary>
    Public ReadOnly Property MenuItemZoomHorizontal() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomHorizontal, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomVertical As ToolStripItem

    Public ReadOnly Property MenuItemZoomVertical() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomVertical, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomIn As ToolStripItem

    Public ReadOnly Property MenuItemZoomIn() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomIn, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomOut As ToolStripItem

    Public ReadOnly Property MenuItemZoomOut() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomOut, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomStepRight As ToolStripItem

    ''' <summary>
    ''' "Right" is backed by the step-forward item and "Left" below by the step-backward item.
    ''' </summary>
    Public ReadOnly Property MenuItemZoomStepRight() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomStepRight, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomStepLeft As ToolStripItem

    Public ReadOnly Property MenuItemZoomStepLeft() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomStepLeft, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomStepUp As ToolStripItem

    Public ReadOnly Property MenuItemZoomStepUp() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomStepUp, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomStepDown As ToolStripItem

    Public ReadOnly Property MenuItemZoomStepDown() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomStepDown, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemZoomTotalView As ToolStripItem

    Public ReadOnly Property MenuItemZoomTotalView() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemZoomTotalView, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentEditOff As ToolStripItem

    Public ReadOnly Property MenuItemCommentEditOff() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentEditOff, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentEditON As ToolStripItem

    Public ReadOnly Property MenuItemCommentEditON() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentEditON, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentPoint As ToolStripItem

    Public ReadOnly Property MenuItemCommentPoint() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentPoint, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentLabel As ToolStripItem

    Public ReadOnly Property MenuItemCommentLabel() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentLabel, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentEllipse As ToolStripItem

    Public ReadOnly Property MenuItemCommentEllipse() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentEllipse, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentRectangle As ToolStripItem

    Public ReadOnly Property MenuItemCommentRectangle() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentRectangle, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentDeleteSelection As ToolStripItem

    Public ReadOnly Property MenuItemCommentDeleteSelection() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentDeleteSelection, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCommentDeleteAll As ToolStripItem

    Public ReadOnly Property MenuItemCommentDeleteAll() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCommentDeleteAll, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemShowBars As ToolStripItem

    Public ReadOnly Property MenuItemShowBars() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemShowBars, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemShowCursor As ToolStripItem

    Public ReadOnly Property MenuItemShowCursor() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemShowCursor, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFlagInfo As ToolStripItem

    Public ReadOnly Property MenuItemFlagInfo() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFlagInfo, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemCounted As ToolStripItem

    Public ReadOnly Property MenuItemCounted() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemCounted, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemStepped As ToolStripItem

    Public ReadOnly Property MenuItemStepped() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemStepped, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemFocused As ToolStripItem

    Public ReadOnly Property MenuItemFocused() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemFocused, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemSameScalingForAllChannels As ToolStripItem

    Public ReadOnly Property MenuItemSameScalingForAllChannels() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemSameScalingForAllChannels, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemIndividualScalingforAllChannels As ToolStripItem

    ''' <summary>
    ''' "Individual scaling" is backed by the same-scaling-off item.
    ''' </summary>
    Public ReadOnly Property MenuItemIndividualScalingforAllChannels() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemIndividualScalingforAllChannels, ToolMenuItemCarSystemcore)
        End Get
    End Property

    ''' <summary>
    ''' Its backing field is declared WithEvents earlier in the class, next to
    ''' setStateMenuItemReference.
    ''' </summary>
    Public ReadOnly Property MenuItemMarkPoints() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemMarkPoints, ToolMenuItemCarSystemcore)
        End Get
    End Property

    Private _menuItemShowInfoTable As ToolStripItem

    ''' <summary>
    ''' "Info table" is backed by the data grid visibility item.
    ''' </summary>
    Public ReadOnly Property MenuItemShowInfoTable() As ToolMenuItemCarSystemcore
        Get
            Return DirectCast(_menuItemShowInfoTable, ToolMenuItemCarSystemcore)
        End Get
    End Property

    ''' <summary>
    ''' Remembers the last Font object passed on, so assigning the same instance again does not push
    ''' it out once more.
    ''' </summary>
    Private _lastFont As Font

    Private Sub ExplorerEx_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged

    End Sub

    ''' <summary>
    ''' The base font is always set. Propagation compares by reference, so a new Font object with
    ''' equal values still propagates, while the same object does not.
    ''' </summary>
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
            If Not (value Is _lastFont) Then
                _lastFont = value
                handleFontChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the font to the explorer, cast to Control, and to the grid's default cell style.
    ''' </summary>
    Private Sub handleFontChanged()
        DirectCast(Me.Explorer, Control).Font = Me.Font
        Me.DataGridView.DefaultCellStyle.Font = Me.Font
    End Sub

    ''' <summary>
    ''' Applies a newly selected language everywhere. It updates the explorer and the grid, then the
    ''' section captions (English by default, translated when a language is set, with the English
    ''' text passed as the fallback), then every item that takes a language, and finally the status
    ''' strip words. Each menu field is checked for Nothing because hidden sections are never
    ''' created.
    ''' </summary>
    Private Sub _LanguageManager__SelectedLanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles _languageManager._SelectedLanguageChanged

        _explorer.SetLanguage(e.Language)
        _dgv.SetLanguage(e.Language)

        Dim fileCaption As String = "File"
        Dim zoomCaption As String = "Zoom"
        Dim commentCaption As String = "Comment"
        Dim optionsCaption As String = "Options"

        If Not (e.Language Is Nothing) Then
            fileCaption = e.Language.Get(Translate.ToolMenuItemFile, fileCaption)
            zoomCaption = e.Language.Get(Translate.ToolMenuItemExplorerZoom, zoomCaption)
            commentCaption = e.Language.Get(Translate.ToolMenuItemExplorerComment, commentCaption)
            optionsCaption = e.Language.Get(Translate.ToolMenuItemExplorerOptions, optionsCaption)
        End If

        If Not (_contextLabelFile Is Nothing) Then
            _contextLabelFile.Text = fileCaption
        End If
        If Not (_contextLabelZoom Is Nothing) Then
            _contextLabelZoom.Text = zoomCaption
        End If
        If Not (_contextLabelComment Is Nothing) Then
            _contextLabelComment.Text = commentCaption
        End If
        If Not (_contextLabelOptions Is Nothing) Then
            _contextLabelOptions.Text = optionsCaption
        End If

        If Not (_menuItemFile Is Nothing) Then
            _menuItemFile.Text = fileCaption
            setMenuItemLangauge(_menuItemFile.DropDownItems, e)
        End If
        If Not (_menuItemZoom Is Nothing) Then
            _menuItemZoom.Text = zoomCaption
            setMenuItemLangauge(_menuItemZoom.DropDownItems, e)
        End If
        If Not (_menuItemComment Is Nothing) Then
            _menuItemComment.Text = commentCaption
            setMenuItemLangauge(_menuItemComment.DropDownItems, e)
        End If

        If Not (_menuItemOptions Is Nothing) Then
            _menuItemOptions.Text = optionsCaption
            setMenuItemLangauge(_menuItemOptions.DropDownItems, e)
        End If

        ' Context items are direct children of the strip, so one call covers them, including the
        ' section labels when they take a language.
        setMenuItemLangauge(Me.ContextMenuStrip.Items, e)

        ' Runs last, so the status strip is redrawn with the translated singular and plural words.
        onLanguageChanged_statusStrip(e)
    End Sub

    ''' <summary>
    ''' Returns the manager stored by SetLanguageManager.
    ''' </summary>
    Public Overridable ReadOnly Property LanguageManager() As ILanguageManager
        Get
            Return _languageManager
        End Get
    End Property

    ''' <summary>
    ''' Only stores the manager. Because the field is WithEvents, the language handler moves to the
    ''' new instance, but menus and languages are not reloaded here.
    ''' </summary>
    Public Overridable Sub SetLanguageManager(ByVal value As ILanguageManager)
        _languageManager = value
    End Sub

    Public Overridable ReadOnly Property FileManager() As IPointStreamViewerFileManager
        Get
            Return _fileManager
        End Get
    End Property

    ''' <summary>
    ''' The stored manager lasts until the next ctrMenuItems run replaces it, and items already
    ''' built keep the instance they were given.
    ''' </summary>
    Public Overridable Sub SetFileManager(ByVal value As IPointStreamViewerFileManager)
        _fileManager = value
    End Sub


    ''' <summary>
    ''' Exposes the strip that ctrMenuItems fills.
    ''' </summary>
    Public ReadOnly Property MenuStrip() As System.Windows.Forms.MenuStrip
        Get
            Return (_menuStrip)
        End Get
    End Property

    ''' <summary>
    ''' Exposes the strip whose labels setState_StatusStrip updates.
    ''' </summary>
    Public ReadOnly Property StatusStrip() As System.Windows.Forms.StatusStrip
        Get
            Return (_statusStrip)
        End Get
    End Property

    ''' <summary>
    ''' One-second refresh timer. It is enabled from setState_StatusStrip and disabled, disposed and
    ''' cleared in dispose_StatusStrip.
    ''' </summary>
    Friend WithEvents _timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Exceptions go to HandleException instead of escaping the tick.
    ''' </summary>
    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timer.Tick
        Try
            Me.setState_StatusStrip()
        Catch ex As Exception
            HandleException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disables before disposing so no tick can follow. Clearing the field stops
    ''' setState_StatusStrip from enabling it again, since it checks for Nothing.
    ''' </summary>
    Friend Sub dispose_StatusStrip()
        If Not (_timer Is Nothing) Then

            _timer.Enabled = False
            _timer.Dispose()
            _timer = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Each of these explorer events redraws the status strip at once instead of waiting for the
    ''' next tick.
    ''' </summary>
    Private Sub _Explorer__ViewerStreamHeaderLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.PointStreamViewerHeaderLoadedEventArgs) Handles _explorer._ViewerStreamHeaderLoaded
        Me.setState_StatusStrip()
    End Sub

    Private Sub _Explorer__ViewerLoadBegin(ByVal sender As Object, ByVal e As PointStreamViewerOfflineCancelEventArgs) Handles _explorer._ViewerLoadBegin
        Me.setState_StatusStrip()
    End Sub

    Private Sub _Explorer__ViewerLoadEnd(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs) Handles _explorer._ViewerLoadEnd
        Me.setState_StatusStrip()
    End Sub

    Private Sub _Explorer__SelectedViewerChanged(ByVal sender As Object, ByVal e As PointStreamViewerOfflineEventArgs) Handles _explorer._SelectedViewerChanged
        Me.setState_StatusStrip()
    End Sub

    ''' <summary>
    ''' Gathers counts, file name, duration, file size and sample rate for the selected viewer, then
    ''' updates each label and shows only those that have a value.
    ''' </summary>
    Private Sub setState_StatusStrip()

        ' Called from explorer events and from outside, so it re-runs itself on the UI thread
        ' through Invoke, which waits for completion. Errors are handled, and the caller's pass
        ' then stops.
        If Me.InvokeRequired Then
            Try
                Invoke(New ThreadStart(AddressOf setState_StatusStrip))
            Catch ex As Exception
                HandleException(Me, ex)
            End Try
            Exit Sub
        End If


        ' No update while the control is disposed, has no explorer, or the explorer is closing.
        If Me.IsDisposed Then
            Exit Sub
        End If

        If Me.Explorer Is Nothing Then
            Exit Sub
        End If

        If Me.Explorer.IsClosing Then
            Exit Sub
        End If

        ' A hidden status strip returns before the timer is enabled, so the timer never starts
        ' while the strip stays hidden from construction on.
        If Not (StatusStripVisible) Then
            Me.StatusStrip.Visible = False
            Exit Sub
        End If
        Me.StatusStrip.Visible = True
        ' Defaults stand for "no data": zero counts, Nothing texts (their labels are hidden) and a
        ' rate of -1 (no rate label).
        Dim ChannelCount As Integer = 0
        Dim sampleCount As Integer = 0
        Dim fullFilename As String = Nothing
        Dim saveFullFilename As String = Nothing
        Dim duration As String = Nothing
        Dim fileSizeText As String = Nothing
        Dim sampleRate As Integer = -1
        Dim sampleRateAddText As String = Nothing

        ' Data is read only when a viewer is selected, selection is not in progress and that
        ' viewer is open; otherwise the defaults remain.
        If Not (Me.Explorer.SelectedViewer Is Nothing) AndAlso
                     Not (Me.Explorer.SelectingViewer) AndAlso
                     Me.Explorer.SelectedViewer.IsOpen Then
            ' Offline modes read the opened data. The sample count comes through IOsiControl so
            ' that samples added after loading are counted too.
            Select Case Me.Explorer.SelectedViewer.OpenMode
                Case OsiOpenMode.Open,
                    OsiOpenMode.OpenPositioning
                    If Not (Explorer.SelectedViewer.OfflineData Is Nothing) Then
                        ChannelCount = CType(Explorer.SelectedViewer.OfflineData, OsiOpenData).ChannelCount
                        ' Unterscheidung neue Samples! deshalb OSIControl
                        sampleCount = CType(Explorer.SelectedViewer,  _
                                            IOsicontrol).OfflineData.SampleCount


                        fullFilename = Explorer.SelectedViewer.FullFilename
                        ' A duration is only shown when the x range is time based; a counted x
                        ' range leaves it Nothing.
                        If Not (_explorer.SelectedViewer.RangeXcounted) Then
                            ' Unterscheidung neue Samples! deshalb OSIControl
                            duration = DateEx.ElapsedTimeToString( _
                                    CType(Explorer.SelectedViewer,  _
                                          IOsicontrol).OfflineData.StartDate, _
                                    CType(Explorer.SelectedViewer,  _
                                          IOsicontrol).OfflineData.EndDate)
                        End If
                    End If

                    ' File.Exists returns False for Nothing, so no file size is read when no file
                    ' name was found.
                    If IO.File.Exists(fullFilename) Then
                        fileSizeText = FileEx.GetFileSize(fullFilename)
                    End If


                    ' In offline modes the rate is shown only while the viewer is still loading.
                    ' The estimate is added only when at least one channel exists and the rate is
                    ' positive, using the sample count, the first channel's point count and the
                    ' rate.
                    If Me.StatusSampleRateVisible Then
                        If Explorer.SelectedViewer.IsLoading Then
                            sampleRate = CInt(CType(Explorer.SelectedViewer, _
                                                    IOsiControl).SampleRate)

                            If CType(Explorer.SelectedViewer, IOsicontrol).OsiChannelCount > 0 AndAlso _
                                            sampleRate > 0 Then
                                sampleRateAddText = String.Format(" [~estimated {0}]",
                                                    EstimatedTimeToString(sampleCount,
                                                            CType(Explorer.SelectedViewer,  _
                                                                  IOsicontrol). _
                                                            OsiChannel(0).PointCount,
                                                                          sampleRate))

                            End If
                        End If
                    End If
                ' Online modes read the online data. The duration runs from the first channel's
                ' x-range start to now, and the size is that of the save file.
                Case OsiOpenMode.OpenOnline,
                    OsiOpenMode.OpenOnlinePositioning

                    If Not (_explorer.SelectedViewer.OnlineData Is Nothing) Then

                        With _explorer.SelectedViewer.OnlineData

                            ChannelCount = .ChannelCount
                            sampleCount = .SampleCount
                            saveFullFilename = .SaveFullFilename

                            If ChannelCount > 0 Then
                                With _explorer.SelectedViewer.OsiChannel(0)
                                    duration = DateEx.ElapsedTimeToString(
                                                    .RangeXstartDate,
                                                    Date.Now)
                                End With
                            End If

                        End With
                    End If

                    If IO.File.Exists(saveFullFilename) Then
                        fileSizeText = FileEx.GetFileSize(saveFullFilename)
                    End If

                    ' Unlike offline mode, the online rate is shown whenever the rate label is
                    ' enabled, not only while loading.
                    If Me.StatusSampleRateVisible Then
                        sampleRate = CInt(CType(_explorer.SelectedViewer, _
                                                IOsicontrol).SampleRate)
                    End If
            End Select
        End If

        ' Each full pass starts the one-second refresh cycle, unless dispose_StatusStrip has
        ' cleared the timer.
        If Not (_timer Is Nothing) Then
            _timer.Enabled = True
        End If

        ' Text is replaced only when a new value exists; otherwise the label is just hidden and
        ' keeps its old text.
        If Not String.IsNullOrEmpty(fullFilename) Then
            _label_FullFilename_offline.Text = fullFilename
        End If
        _label_FullFilename_offline.Visible = Not string.IsNullOrEmpty(fullFilename)

        If Not String.IsNullOrEmpty(saveFullFilename) Then
            _label_FullFilename_online.Text = saveFullFilename
        End If

        _label_FullFilename_online.Visible = Not string.IsNullOrEmpty(saveFullFilename)

        ' Uses the singular word for exactly one channel and the plural for more. Zero hides the
        ' label and leaves its text unchanged.
        If ChannelCount = 1 Then
            _label_DeviceCount.Text = String.Format("{0} [{1}]", ChannelCount, _msgChannel)
        End If

        If ChannelCount > 1 Then
            _label_DeviceCount.Text = String.Format("{0} [{1}]", ChannelCount, _msgChannels)
        End If
        _label_DeviceCount.Visible = (ChannelCount > 0)

        ' The plural is used for any count but one, so 0 gives "0 [Samples]" and 1 gives "1
        ' [Sample]". The label shows whenever a viewer is selected, even one that is not open.
        _label_SampleCount.Text = String.Format("{0} [{1}]", sampleCount, CType(IIf(sampleCount > 1, _msgSamples, _msgSample), String))
        _label_SampleCount.Visible = Not (_explorer.SelectedViewer Is Nothing)

        ' A rate of 0 is still shown, as "0/s", while -1 hides the label. A loading offline viewer
        ' may read like "250/s [~estimated ...]".
        If sampleRate > -1 Then
            _label_SampleRate.Text = String.Format("{0}/s{1}", sampleRate,
                                                    sampleRateAddText)
        End If
        _label_SampleRate.Visible = (sampleRate > -1)

        ' Assigned unconditionally, so the text is cleared when no duration applies.
        _label_Duration.Text = duration
        _label_Duration.Visible = Not string.IsNullOrEmpty(duration)

        If Not String.IsNullOrEmpty(fileSizeText) Then
            _label_FileSize.Text = fileSizeText
        End If
        _label_FileSize.Visible = Not string.IsNullOrEmpty(fileSizeText)

    End Sub

    ''' <summary>
    ''' Status strip words for the channel and sample counts. They are set only by
    ''' onLanguageChanged_statusStrip and stay Nothing until the first language change.
    ''' </summary>
    Friend _msgChannel As String
    Friend _msgChannels As String
    Friend _msgSample As String
    Friend _msgSamples As String

    ''' <summary>
    ''' Resets the words to English on every call and then translates them with the English as
    ''' fallback, so a missing key keeps the English word. It then redraws the strip.
    ''' </summary>
    Private Sub onLanguageChanged_statusStrip(ByVal e As LanguageChangedEventArgs)

        _msgChannel = "Channel"
        _msgChannels = "Channels"


        _msgSample = "Sample"
        _msgSamples = "Samples"

        If Not (e.Language Is Nothing) Then
            _msgChannel = e.Language.Get(Translate.ExplorerEx_StatusStrip_Channel, _msgChannel)
            _msgChannels = e.Language.Get(Translate.ExplorerEx_StatusStrip_Channels, _msgChannels)
            _msgSample = e.Language.Get(Translate.MsgSample, _msgSample)
            _msgSamples = e.Language.Get(Translate.MsgSamples, _msgSamples)
        End If

        setState_StatusStrip()


    End Sub

   
End Class
