' Builds a file menu whose entries each hand one action to a shared IFileManager (new, open, save,
' save as, print, close) plus a submenu of recently used files, and adds drag and drop of files
' onto a control that raises an event with the dropped paths. ToolMenuItemFile stores the file
' manager, creates each entry through overridable factory methods, inserts them into its drop-down
' and disposes them with itself. The entry classes derive from ToolMenuItemFilecore and override
' FunctionToCall for the action, itemText for the default caption and itemTranslate for the
' translation key. In SetState the recent-files entry rebuilds its sub-items from
' FileManagerData.LastUsedFiles only when that list changed, then checks the item matching the
' current file.
Option Explicit On
Option Infer On

Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes

  ''' <summary>
  ''' Open entry; it passes Nothing as file name and True as second argument, while the recent-files
  ''' entry calls the same OpenFile with a concrete path.
  ''' </summary>
  Public Class ToolMenuItemFileOpen
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = My.Resources.Open_16
      SetToolTipText("")
    End Sub

    ''' <summary>
    ''' main function is open
    ''' </summary>
    Protected Overrides Function FunctionToCall() As Boolean
      ' The result of OpenFile is ignored, so this entry reports success in every case that does
      ' not throw.
      FileManager.OpenFile(Nothing, True)
      Return True
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Open"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.Open
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Save entry whose caption also shows the file manager's status text, built in SetState.
  ''' </summary>
  Public Class ToolMenuItemFileSave
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = My.Resources.Save_16
      SetToolTipText("")

      ' Only this entry calls PerformLanguageChanged in its constructor; _text, the caption base
      ' used by SetState, is filled only by the _LanguageChanged handler below.
      PerformLanguageChanged()
    End Sub

    Protected Overrides Function FunctionToCall() As Boolean
      ' SaveFile's result is converted with CBool to report success.
      Return CBool(FileManager.SaveFile(Nothing))
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Save"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.Save
      End Get
    End Property

    ''' <summary>
    ''' To store intial text
    ''' </summary>
    Private _text As String

    ''' <summary>
    ''' SetState writes Text as "&lt;_text&gt; (&lt;status&gt;)", so _text must hold the caption
    ''' without the status; it is refreshed here whenever the base raises _LanguageChanged.
    ''' </summary>
    Private Sub ToolMenuItemFileSave__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
      _text = Text
    End Sub

    Protected Overrides Sub SetState()
      MyBase.SetState()

      If (FileManager IsNot Nothing) Then
        ' Example: _text "Save" and StatusText "changed" give "Save (changed)"; if _text is still
        ' Nothing, String.Format renders it as empty and the caption becomes " (changed)".
        Text = String.Format("{0} ({1})", _text, FileManager.FileManagerData.StatusText)
      End If
    End Sub

  End Class


  ''' <summary>
  ''' Print entry; it returns PrintFile's Boolean result unchanged.
  ''' </summary>
  Public Class ToolMenuItemFilePrint
    Inherits ToolMenuItemFilecore


    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = My.Resources.Print_16
      SetToolTipText("")
    End Sub

    Protected Overrides Function FunctionToCall() As Boolean
      Return FileManager.PrintFile()
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Print"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.Print
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Close entry, created without an image.
  ''' </summary>
  Public Class ToolMenuItemFileClose
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = Nothing
      SetToolTipText("")
    End Sub

    Protected Overrides Function FunctionToCall() As Boolean
      ' CloseFile is called with Nothing and True, as OpenFile and NewFile are, and its result is
      ' converted with CBool.
      Return CBool(FileManager.CloseFile(Nothing, True))
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Close file"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.FileClose
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Save-as entry; SaveFileAs gets Nothing as argument, as SaveFile does.
  ''' </summary>
  Public Class ToolMenuItemFileSaveAs
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = My.Resources.SaveAs_16
      SetToolTipText("")
    End Sub

    Protected Overrides Function FunctionToCall() As Boolean
      Return CBool(FileManager.SaveFileAs(Nothing))
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Save as"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.SaveAs
      End Get
    End Property

  End Class

  Public Class ToolMenuItemFileNew
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = My.Resources.NewFile_16
      SetToolTipText("")
    End Sub

    ''' <summary>
    ''' main function is new file
    ''' </summary>
    Protected Overrides Function FunctionToCall() As Boolean
      ' NewFile's result decides the reported success through CBool.
      Return CBool(FileManager.NewFile(Nothing, True))
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "New"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.[New]
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Submenu of recently used files; the entry itself has no action, and each sub-item opens the
  ''' full path kept in its Tag.
  ''' </summary>
  Public Class ToolMenuItemLastUsedFiles
    Inherits ToolMenuItemFilecore

    Public Sub New(ByVal vFileManager As IFileManager)
      MyBase.New(vFileManager)

      Image = Nothing
      SetToolTipText("")
    End Sub

    ''' <summary>
    ''' Event handler clicked
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
      Try
        ' Clicked is also attached to every sub-item built in AddDropDownItems, so a click on the
        ' submenu header itself is ignored here.
        If sender Is Me Then Return

        ' Sub-items with empty text are skipped; a sender that is not a ToolStripMenuItem makes
        ' DirectCast throw, which the Catch passes to Basics.HandleException.
        If String.IsNullOrEmpty(DirectCast(sender, ToolStripMenuItem).Text) Then Return
        ' Enabled also requires a non-empty recent list, so stale sub-items cannot open files
        ' while the list is empty.
        If Not Enabled Then Return

        ' Tag holds the full path stored in AddDropDownItems, while Text only holds the numbered,
        ' shortened form for display.
        OpenFileUsingFileManager(CType(CType(sender, ToolStripMenuItem).Tag, String))

      Catch ex As Exception
        Basics.HandleException(Me, ex)
      End Try
    End Sub

    ''' <summary>
    ''' drop down files using file manager
    ''' </summary>
    Protected Overridable Function OpenFileUsingFileManager(ByVal vFullFilename As String) As Object
      ' Overridable so a subclass can open recent files differently; OpenFile's result is ignored
      ' and True is returned.
      FileManager.OpenFile(vFullFilename, True)
      Return True
    End Function

    Protected Overrides Function FunctionToCall() As Boolean
      ' The submenu header performs no action of its own; only its sub-items do.
      Return False
    End Function

    ''' <summary>
    ''' Text
    ''' </summary>
    Public Overrides ReadOnly Property itemText() As String
      Get
        Return "Last used files"
      End Get
    End Property

    ''' <summary>
    ''' Translate
    ''' </summary>
    Public Overrides ReadOnly Property itemTranslate() As DALDATOR.Framework.Core.Enums.Translate
      Get
        Return Enums.Translate.LastUsedFiles
      End Get
    End Property

    ''' <summary>
    ''' The list is rebuilt first so that SetState_File sets check marks on the current sub-items.
    ''' </summary>
    Protected Overrides Sub SetState()
      MyBase.SetState()

      SetState_RecentUsedFiles()
      SetState_File()
    End Sub

    ''' <summary>
    ''' Snapshot of the list the sub-items were last built from; comparing against it avoids
    ''' rebuilding an unchanged menu.
    ''' </summary>
    Friend _RecentUsedFiles() As String

    Friend Sub SetState_RecentUsedFiles()
      Dim vRecentUsedFiles() As String
      ' A disabled entry is treated as an empty list, so the rebuild removes every sub-item.
      If Not Enabled Then
        vRecentUsedFiles = Nothing
      Else
        vRecentUsedFiles = FileManager.FileManagerData.LastUsedFiles
      End If
      ' Nothing is turned into an empty array so the length and element comparisons below need no
      ' null checks.
      If vRecentUsedFiles Is Nothing Then vRecentUsedFiles = New String() {}

      If _RecentUsedFiles Is Nothing Then _RecentUsedFiles = New String() {}
      ' Any difference in length, or in any element at the same position, forces a full rebuild;
      ' {a, b} changing to {b, a} rebuilds even though the same files remain.
      If vRecentUsedFiles.Length <> _RecentUsedFiles.Length Then GoTo rebuild
      For i As Integer = 0 To vRecentUsedFiles.Length - 1
        If vRecentUsedFiles(i) <> _RecentUsedFiles(i) Then GoTo rebuild
      Next
      ' Same files in the same order: the existing sub-items are kept.
      Return

rebuild:
      ' ToArray copies the items first so the loop does not walk the collection it changes while
      ' disposing.
      For Each c As ToolStripDropDownItem In DropDownItems.Cast(Of ToolStripDropDownItem)().ToArray()
        ' Clicked is detached before disposing, since AddDropDownItems attached it to each
        ' sub-item.
        RemoveHandler c.Click, AddressOf Clicked
        c.Dispose()
      Next
      ' Items are added in list order, so the numbering in AddDropDownItems gives the first file
      ' the number 1.
      For Each c In vRecentUsedFiles
        AddDropDownItems(c)
      Next

      ' Stored only after the rebuild, so the next comparison is against what the menu now shows.
      _RecentUsedFiles = vRecentUsedFiles
    End Sub

    Protected Sub AddDropDownItems(ByVal vFullFilename As String)
      Const ShortCutMaxChars As Integer = 20
      Const ShortCutMaxPathLenght As Integer = 50
      ' The prefix is the item's position: with two sub-items present, the next gets "3 " followed
      ' by the path shortened by Basics.GetFilenameShortCut with limit 50.
      Dim vText = (DropDownItems.Count + 1).ToString & " " & Basics.GetFilenameShortCut(vFullFilename, ShortCutMaxPathLenght)
      ' The item name joins the type name and the text, for example "ToolMenuItemLastUsedFiles_3
      ' ...", and Clicked becomes its click handler.
      Dim tsm As New ToolStripMenuItem(vText, Nothing, AddressOf Clicked, String.Concat(Me.GetType.Name, "_", vText))
      tsm.Tag = vFullFilename
      ' The tooltip shows the full path and, on the next line, either Basics.GetFileSize's result
      ' or the default message of a FileNotFoundException when the file does not exist.
      tsm.ToolTipText = vFullFilename & vbCrLf & IIf(System.IO.File.Exists(vFullFilename), Basics.GetFileSize(vFullFilename), New System.IO.FileNotFoundException().Message)
      DropDownItems.Add(tsm)
      tsm = Nothing
      vText = Nothing
    End Sub

    ''' <summary>
    ''' Full name of the file the check marks were last set for; "" when the entry is disabled or
    ''' FullFileName is Nothing.
    ''' </summary>
    Friend _File As String

    Friend Sub SetState_File()
      Dim vFileName As String
      If Not Enabled Then
        vFileName = Nothing
      Else
        vFileName = FileManager.FileManagerData.FullFileName
      End If
      ' Nothing becomes "" so each item's Tag is compared against a string.
      If vFileName Is Nothing Then vFileName = ""

      For Each c As ToolStripMenuItem In DropDownItems
        ' Only sub-items whose stored full path equals the current file are checked; with
        ' vFileName "" no item holding a path is checked.
        c.Checked = (CStr(c.Tag) = vFileName)
      Next

      _File = vFileName
    End Sub

    ''' <summary>
    ''' Enabled
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
      Get
        ' The entry is disabled when the base is disabled or the recent list is Nothing or empty,
        ' which also empties the submenu in SetState_RecentUsedFiles.
        If MyBase.Enabled = False Then Return False

        If FileManager.FileManagerData.LastUsedFiles Is Nothing Then Return False
        If FileManager.FileManagerData.LastUsedFiles.Length = 0 Then Return False

        Return True
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Top-level file menu that owns the file entries and passes one file manager to all of them.
  ''' </summary>
  Public Class ToolMenuItemFile
    Inherits ToolMenuItemBase
    Implements DALDATOR.Framework.Core.INTERFACEs.IToolEnabledProperty

    Friend _FileManager As IFileManager
    Friend _New As ToolMenuItemFileNew
    Friend _Open As ToolMenuItemFileOpen
    Friend _LastUsedFiles As ToolMenuItemLastUsedFiles
    Friend _Save As ToolMenuItemFileSave
    Friend _SaveAs As ToolMenuItemFileSaveAs
    Friend _Print As ToolMenuItemFilePrint
    Friend _FastPrint As ToolMenuItemFileFastPrint
    Friend _Preview As ToolMenuItemFilePreview
    Friend _Close As ToolMenuItemFileClose

    Public Sub New(ByVal vFileManager As IFileManager)
      ' The file manager must be stored before CreateToolMenuItems, since every factory receives
      ' it.
      _FileManager = vFileManager

      ' Order matters: release, create, insert into the drop-down, then apply the enabled state.
      ReleaseToolMenuItems()
      CreateToolMenuItems()
      InsertToolMenuItems()
      SetState()
    End Sub

    ''' <summary>
    ''' Create items
    ''' </summary>
    Protected Overrides Sub CreateToolMenuItems()
      _New = CreateToolMenuItemFileNew(_FileManager)
      _Open = CreateToolMenuItemFileOpen(_FileManager)
      _LastUsedFiles = CreateToolMenuItemLastUsedFiles(_FileManager)
      _Save = CreateToolMenuItemFileSave(_FileManager)
      _SaveAs = CreateToolMenuItemFileSaveAs(_FileManager)
      _Print = CreateToolMenuItemFilePrint(_FileManager)
      _FastPrint = CreateToolMenuItemFileFastPrint(_FileManager)
      _Preview = CreateToolMenuItemFilePreview(_FileManager)
      ' Preview is created but hidden and is never added by InsertToolMenuItems; Dispose still
      ' disposes it.
      _Preview.Visible = False
      _Close = CreateToolMenuItemFileClose(_FileManager)
    End Sub

    ''' <summary>
    ''' Insert items
    ''' </summary>
    Protected Overrides Sub InsertToolMenuItems()
      ' The null checks let an overriding factory return Nothing to leave an entry out; the order
      ' of these lines is the order of the menu.
      If _New IsNot Nothing Then DropDownItems.Add(_New)
      If _Open IsNot Nothing Then DropDownItems.Add(_Open)
      If _LastUsedFiles IsNot Nothing Then DropDownItems.Add(_LastUsedFiles)
      If _Save IsNot Nothing Then DropDownItems.Add(_Save)
      If _SaveAs IsNot Nothing Then DropDownItems.Add(_SaveAs)
      If _Print IsNot Nothing Then DropDownItems.Add(_Print)
      If _FastPrint IsNot Nothing Then DropDownItems.Add(_FastPrint)
      If _Close IsNot Nothing Then DropDownItems.Add(_Close)
    End Sub

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileNew(ByVal vFileManager As IFileManager) As ToolMenuItemFileNew
      ' The factories are overridable so a subclass can supply a derived entry, or Nothing to omit
      ' one.
      Return New ToolMenuItemFileNew(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileClose(ByVal vFileManager As IFileManager) As ToolMenuItemFileClose
      Return New ToolMenuItemFileClose(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileOpen(ByVal vFileManager As IFileManager) As ToolMenuItemFileOpen
      Return New ToolMenuItemFileOpen(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileSave(ByVal vFileManager As IFileManager) As ToolMenuItemFileSave
      Return New ToolMenuItemFileSave(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFilePrint(ByVal vFileManager As IFileManager) As ToolMenuItemFilePrint
      Return New ToolMenuItemFilePrint(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileFastPrint(ByVal vFileManager As IFileManager) As ToolMenuItemFileFastPrint
      Return New ToolMenuItemFileFastPrint(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFilePreview(ByVal vFileManager As IFileManager) As ToolMenuItemFilePreview
      Return New ToolMenuItemFilePreview(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemFileSaveAs(ByVal vFileManager As IFileManager) As ToolMenuItemFileSaveAs
      Return New ToolMenuItemFileSaveAs(vFileManager)
    End Function

    ''' <summary>
    ''' Create new menu item
    ''' </summary>
    Protected Overridable Function CreateToolMenuItemLastUsedFiles(ByVal vFileManager As IFileManager) As ToolMenuItemLastUsedFiles
      Return New ToolMenuItemLastUsedFiles(vFileManager)
    End Function

    ''' <summary>
    ''' destroy
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      ' Returns at once when already disposed, so the entries are not disposed a second time.
      If IsDisposed Then Exit Sub

      ' The file manager is dropped without being disposed, so Enabled becomes False for this
      ' menu.
      _FileManager = Nothing

      releaseControl(_Close)
      releaseControl(_New)
      releaseControl(_Open)
      releaseControl(_Preview)
      releaseControl(_Print)
      releaseControl(_FastPrint)
      releaseControl(_LastUsedFiles)
      releaseControl(_Save)
      releaseControl(_SaveAs)
      releaseControl(_ToolStripSeparator)

      MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' release generic disposable object
    ''' </summary>
    Private Sub releaseControl(ByVal obj As IDisposable)
      ' Accepts Nothing, because omitted or never-created entries leave their fields empty.
      If obj Is Nothing Then Exit Sub

      obj.Dispose()
    End Sub

    ''' <summary>
    ''' Clicked by user
    ''' </summary>
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
      'nothing to do
    End Sub

    Protected Overrides Sub SetState()
      ' Copies this class's Enabled, which depends on the file manager, into the base Enabled that
      ' the menu item uses.
      MyBase.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' Overloads hides the base Enabled for callers typed as this class; False when there is no
    ''' file manager or it is disposed.
    ''' </summary>
    Public Overridable Overloads ReadOnly Property Enabled() As Boolean Implements DALDATOR.Framework.Core.INTERFACEs.IToolEnabledProperty.Enabled
      Get
        If FileManager Is Nothing Then Return False
        If FileManager.IsDisposed Then Return False

        Return True
      End Get
    End Property

    ''' <summary>
    ''' get filemanager
    ''' </summary>
    Public ReadOnly Property FileManager() As IFileManager
      Get
        Return _FileManager
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileNew() As ToolMenuItemFileNew
      Get
        Return _New
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileOpen() As ToolMenuItemFileOpen
      Get
        Return _Open
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileSave() As ToolMenuItemFileSave
      Get
        Return _Save
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileSaveAs() As ToolMenuItemFileSaveAs
      Get
        Return _SaveAs
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemLastUsedFiles() As ToolMenuItemLastUsedFiles
      Get
        Return _LastUsedFiles
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFilePrint() As ToolMenuItemFilePrint
      Get
        Return _Print
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileFastPrint() As ToolMenuItemFileFastPrint
      Get
        Return _FastPrint
      End Get
    End Property

    ''' <summary>
    ''' Returns the preview entry even though it is hidden and not part of the drop-down.
    ''' </summary>
    Public ReadOnly Property ToolMenuItemFilePreview() As ToolMenuItemFilePreview
      Get
        Return _Preview
      End Get
    End Property

    Public ReadOnly Property ToolMenuItemFileClose() As ToolMenuItemFileClose
      Get
        Return _Close
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Drag and drop of files
  ''' </summary>
  Public Class ToolDragDropFile
    Inherits ToolDragDropBase

    Public Sub New(ByVal container As Control)
      MyBase.New(container)
    End Sub

    ''' <summary>
    ''' Handle dispose
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If IsDisposed Then Exit Sub

      MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' data is what DragDrop read in FileDrop format; DirectCast throws for any other type, and the
    ''' base handler catches it.
    ''' </summary>
    Protected Overrides Sub HandlePresentedData(ByVal data As Object)
      Dim ar = DirectCast(data, String())

      If ar Is Nothing Then Exit Sub
      ' Nothing or an empty array raises no event, so handlers always receive at least one path.
      If ar.Length = 0 Then Exit Sub

      OnFilesDropped(New DALDATOR.Framework.Core.EventArgs.FilesDroppedEventArgs(ar))
    End Sub

    ''' <summary>
    ''' Files dropped event
    ''' </summary>
    Public Event _FilesDropped(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.FilesDroppedEventArgs)

    ''' <summary>
    ''' Raise the FilesDropped event
    ''' </summary>
    Protected Sub OnFilesDropped(ByVal e As DALDATOR.Framework.Core.EventArgs.FilesDroppedEventArgs)
      ' Sender is this drag-drop helper, not the control the files were dropped on.
      RaiseEvent _FilesDropped(Me, e)
    End Sub

    ''' <summary>
    ''' Enabled
    ''' </summary>
    Protected Overrides ReadOnly Property Enabled() As Boolean
      Get
        ' Adds no condition to the base, which is disabled only when there is no container.
        If MyBase.Enabled = False Then Return False

        Return True
      End Get
    End Property

    ''' <summary>
    ''' DragDrop operation data format
    ''' </summary>
    Protected Overrides ReadOnly Property DataFormats() As String
      Get
        ' Only drags offering the FileDrop format are accepted in DragEnter and read in DragDrop.
        Return System.Windows.Forms.DataFormats.FileDrop
      End Get
    End Property

    Protected Overrides ReadOnly Property Effect() As System.Windows.Forms.DragDropEffects
      Get
        ' The drop is shown as a copy; the paths are only reported through _FilesDropped.
        Return DragDropEffects.Copy
      End Get
    End Property

  End Class

End Namespace
