' File menu items and a keyboard tool that send user actions to a shared IFileManager. Each menu
' item passes the manager to its base, sets an icon and an empty tooltip, and overrides
' FunctionToCall to run one manager action. Its itemText and itemTranslate supply the label and
' its translation key. The save item rebuilds its text from the translated label plus the
' manager's status text whenever its state is refreshed. The last-used-files item rebuilds a
' numbered dropdown of recent paths only when the manager's list changes, then checks the entry
' whose path matches the open file, while ToolKeyboardFile maps Ctrl key combinations to the same
' manager calls as long as it holds a live manager.
Namespace Classes

    Public Class ToolMenuItemFileNew
        Inherits ToolMenuItemFilecore

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = My.Resources.NewFile_16
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        ''' <summary>
        ''' The manager's result is converted with CBool, so whatever NewFile returns decides the
        ''' Boolean handed back to the base.
        ''' </summary>
        Protected Overrides Function FunctionToCall() As Boolean
            Return CBool(FileManager.NewFile(Nothing, True))
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "New"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.None
            End Get
        End Property

#End Region 'Language

#End Region 'Methods

    End Class

    Public Class ToolMenuItemFileOpen
        Inherits ToolMenuItemFilecore

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = My.Resources.Open_16
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        Protected Overrides Function FunctionToCall() As Boolean
            ' OpenFile's outcome is not used; this item reports True once the call returns without
            ' throwing.
            FileManager.OpenFile(CType(Nothing, IWin32Window), True)
            Return True
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Open"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.Open
            End Get
        End Property

#End Region 'Language

#End Region 'Methods

    End Class

    Public Class ToolMenuItemFilePreview
        Inherits ToolMenuItemFilecore

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            ' Uses the same icon as the print item.
            Image = My.Resources.Print_16
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        ''' <summary>
        ''' Passes the manager's own Boolean result straight through.
        ''' </summary>
        Protected Overrides Function FunctionToCall() As Boolean
            Return FileManager.PreviewFile()
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Preview"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.Preview
            End Get
        End Property

#End Region 'Language

#End Region 'Methods

    End Class

    Public Class ToolMenuItemFilePrint
        Inherits ToolMenuItemFilecore

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = My.Resources.Print_16
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        Protected Overrides Function FunctionToCall() As Boolean
            Return FileManager.PrintFile
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Print"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.Print
            End Get
        End Property

#End Region

#End Region 'Methods

    End Class

    Public Class ToolMenuItemFileSave
        Inherits ToolMenuItemFilecore

#Region "Fields"

        ''' <summary>
        ''' Holds the translated label captured on each language change. SetState can then append
        ''' the status to a fixed base text instead of to a Text that already carries an earlier
        ''' status.
        ''' </summary>
        Private _text As String

#End Region 'Fields

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = My.Resources.Save_16
            SetToolTipText(String.Empty)
            ' Runs the language-change path once during construction; the handler below copies
            ' Text into _text whenever _LanguageChanged fires.
            PerformLanguageChanged()
        End Sub

#End Region 'Constructor

#Region "Methods"

#Region "LanguageTranslate"

        ''' <summary>
        ''' Only captures the freshly translated Text; SetState later adds the status to it.
        ''' </summary>
        Private Sub ToolMenuItemFileSave__LanguageChanged(sender As Object, e As EventArgs.LanguageChangedEventArgs) Handles Me._LanguageChanged
            _text = Text
        End Sub

#End Region 'LanguageTranslate

        Protected Overrides Function FunctionToCall() As Boolean
            Return CBool(FileManager.SaveFile(CType(Nothing, IWin32Window)))
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Save"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.Save
            End Get
        End Property

#End Region 'Language

        ''' <summary>
        ''' Runs the base refresh first, then overwrites Text; with _text "Save" and a StatusText of
        ''' "abc", Text becomes "Save (abc)". Without a manager, Text is left as the base set it.
        ''' </summary>
        Protected Overrides Sub SetState()
            MyBase.SetState()
            If FileManager IsNot Nothing Then
                Text = String.Format("{0} ({1})", _text, FileManager.FileManagerData.StatusText)
            End If
        End Sub

#End Region 'Methods

    End Class

    Public Class ToolMenuItemFileSaveAs
        Inherits ToolMenuItemFilecore

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = My.Resources.SaveAs_16
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        Protected Overrides Function FunctionToCall() As Boolean
            Return CBool(FileManager.SaveFileAs(CType(Nothing, IWin32Window)))
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Save as"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.SaveAs
            End Get
        End Property

#End Region 'Language

#End Region 'Methods

    End Class

    Public Class ToolMenuItemLastUsedFiles
        Inherits ToolMenuItemFilecore

#Region "Fields"

        ''' <summary>
        ''' The list of paths the dropdown was last built from, compared against the manager's
        ''' current list so the dropdown is rebuilt only when something changed.
        ''' </summary>
        Friend _RecentUsedFiles() As String
        ''' <summary>
        ''' The path that was last used to set the check marks.
        ''' </summary>
        Friend _File As String

#End Region 'Fields

#Region "Constructor"

        Public Sub New(ByVal vFileManager As INTERFACEs.IFileManager)
            MyBase.New(vFileManager)
            Image = Nothing
            SetToolTipText(String.Empty)
        End Sub

#End Region 'Constructor

#Region "Methods"

        ''' <summary>
        ''' Handles clicks on this item and on every dropdown entry, since AddDropDownItems wires
        ''' each entry's click to this method.
        ''' </summary>
        Protected Overrides Sub Clicked(
           ByVal sender As Object,
           ByVal e As System.EventArgs
                  )

            Try
                ' A click on the parent item itself opens nothing; only dropdown entries carry a
                ' path.
                If sender Is Me Then
                    Exit Sub
                End If

                If String.IsNullOrEmpty(DirectCast(sender, ToolStripMenuItem).Text) Then
                    Exit Sub
                End If

                If Not Enabled Then
                    Exit Sub
                End If

                ' The entry's Tag holds the full path set in AddDropDownItems, while its Text is
                ' only a numbered, shortened label.
                OpenFileUsingFileManager(CStr(DirectCast(sender, ToolStripMenuItem).Tag))
            Catch ex As Exception
                ' Any exception from the checks or the open call goes to HandleException instead
                ' of reaching the click dispatcher.
                HandleException(Me, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Subclasses can override this to change how a chosen recent file is opened; the result is
        ''' always True.
        ''' </summary>
        Protected Overridable Function OpenFileUsingFileManager(ByVal vFullFilename As String)
            FileManager.OpenFile(vFullFilename, True)
            Return True
        End Function

        ''' <summary>
        ''' The parent item has no action of its own; opening happens through the dropdown entries.
        ''' </summary>
        Protected Overrides Function FunctionToCall() As Boolean
            Return False
        End Function

#Region "Language"

        Public Overrides ReadOnly Property itemText As String
            Get
                Return "Last used files"
            End Get
        End Property

        Public Overrides ReadOnly Property itemTranslate As Enums.Translate
            Get
                Return Enums.Translate.LastUsedFiles
            End Get
        End Property

#End Region

        ''' <summary>
        ''' The entries are rebuilt before the check marks are set, so the marks land on the current
        ''' entries rather than on disposed ones.
        ''' </summary>
        Protected Overrides Sub SetState()
            MyBase.SetState()
            SetState_RecentUsedFiles()
            SetState_File()
        End Sub

        ''' <summary>
        ''' The local array shadows the field of the same name, and Me._RecentUsedFiles is the list
        ''' drawn last time. When the item is disabled the local list becomes empty, so the dropdown
        ''' is cleared.
        ''' </summary>
        Friend Sub SetState_RecentUsedFiles()
            'IMPORTANT
            'Soll einfach eine Datenstruktur aufgebaut und dann geschaut, ob gleich der bestehenden ist
            'Restlichen Teil des Menus zeichnen
            Dim _RecentUsedFiles() As String = If(
                Enabled,
                FileManager.FileManagerData.LastUsedFiles,
                Nothing
                                            )

            ' Both lists are turned into empty arrays when Nothing, so the length and element
            ' comparisons below never hit Nothing.
            If _RecentUsedFiles Is Nothing Then
                _RecentUsedFiles = New String() {}
            End If

            If Me._RecentUsedFiles Is Nothing Then
                Me._RecentUsedFiles = New String() {}
            End If

            ' Different lengths always force a rebuild, while equal lengths are compared element
            ' by element. For example {"a","b"} against {"a","c"} differs at index 1 and rebuilds,
            ' and identical lists leave the existing entries untouched.
            If _RecentUsedFiles.Length <> Me._RecentUsedFiles.Length Then
                GoTo DrawFiles
            Else
                For i As Int32 = 0 To (_RecentUsedFiles.Length - 1)
                    If _RecentUsedFiles(i) <> Me._RecentUsedFiles(i) Then
                        GoTo DrawFiles
                    End If
                Next
                Exit Sub 'gleich -> aufhören zu prüfen
            End If

' Each pass disposes one entry, which removes it from DropDownItems, and the jump restarts the
' loop on the changed collection until no entries remain. The handler is removed first so the
' disposed entry no longer points at this item's Clicked.
DrawFiles:
            'Alle menupunkte löschen
            For Each item As ToolStripDropDownItem In DropDownItems
                RemoveHandler item.Click, AddressOf Me.Clicked
                item.Dispose()
                GoTo DrawFiles
            Next

            'Menu-Punkte aufbauen
            For Each File As String In _RecentUsedFiles
                AddDropDownItems(vFullFilename:=File)
            Next

            ' Recorded only after a rebuild, so the next comparison is made against what is
            ' actually shown.
            Me._RecentUsedFiles = _RecentUsedFiles

        End Sub

        ''' <summary>
        ''' Builds one numbered entry. The number is the current entry count plus one, so after a
        ''' clear the first file gets 1, and the label is the number, a space, and the path as
        ''' returned by GetFilenameShortCut with a limit of 50; the third file added is labelled "3
        ''' " followed by that text.
        ''' </summary>
        Protected Sub AddDropDownItems(vFullFilename As String)
            Dim MenuText As String
            Dim item As ToolStripMenuItem

            Dim MaxFilenameShowIsLengthOf As Int32 = 20
            Dim MaxChars As Int32 = 50
            Dim CountIndex As String

            CountIndex = (DropDownItems.Count + 1).ToString
            MenuText = String.Format(
                                     "{0} {1}",
                                     CountIndex,
                                     GetFilenameShortCut(
                                         vFullFilename,
                                         MaxChars
                                         )
            )

            'IMPORTANT
            'File dem Menu hinzufügen
            item = New ToolStripMenuItem(
                                    text:=MenuText,
                                    image:=Nothing,
                                    onClick:=New EventHandler(AddressOf Clicked),
                                    name:=String.Format(
                                                    "{0}_{1}",
                                                    Me.GetType.Name,
                                                    MenuText
                                     )
            )

            ' Tag keeps the unshortened path, which Clicked uses to open the file and
            ' SetState_File uses to set check marks.
            item.Tag = vFullFilename
            ' The tooltip shows the full path and, on a second line, GetFileSize's text when the
            ' file exists or the message of a new FileNotFoundException when it does not.
            item.ToolTipText = vFullFilename & vbCrLf &
                               IIf(
                                    IO.File.Exists(vFullFilename),
                                    GetFileSize(vFullFilename),
                                    New IO.FileNotFoundException().Message
                                    )

            DropDownItems.Add(item)
            item = Nothing
            MenuText = Nothing

        End Sub

        ''' <summary>
        ''' Checks exactly the entry whose Tag equals the manager's current full file name. When the
        ''' item is disabled or there is no file name, the empty string is used for the comparison.
        ''' </summary>
        Friend Sub SetState_File()

            Dim _File As String = If(
                Enabled,
                FileManager.FileManagerData.FullFileName,
                Nothing)

            If _File Is Nothing Then
                _File = String.Empty
            End If

            ' Every entry is updated, so a previously checked entry is unchecked when the open
            ' file changes.
            For Each item As ToolStripMenuItem In DropDownItems
                item.Checked = (CStr(item.Tag) = _File)
            Next

            'ZuletztGeändert
            Me._File = _File
        End Sub

        ''' <summary>
        ''' Disabled when the base is disabled or the manager's recent list is Nothing or empty. An
        ''' empty history therefore greys the item out, and SetState_RecentUsedFiles clears its
        ''' entries.
        ''' </summary>
        Public Overrides ReadOnly Property Enabled As Boolean
            Get
                If Not MyBase.Enabled Then
                    Return False
                End If

                If FileManager.FileManagerData.LastUsedFiles Is Nothing Then
                    Return False
                End If

                With FileManager.FileManagerData.LastUsedFiles
                    If .Length = 0 Then
                        Return False
                    End If
                End With

                Return True
            End Get
        End Property

#End Region 'Methods

    End Class

    Public Class ToolKeyboardFile
        Inherits ToolKeyboardBase
        Implements DALDATOR.Core.INTERFACEs.IToolEnabledProperty

#Region "Fields"

        ''' <summary>
        ''' Cleared on dispose, which makes Enabled False so key handling stops.
        ''' </summary>
        Friend _FileManager As DALDATOR.Core.INTERFACEs.IFileManager

#End Region 'Fields

#Region "Constructor"

        Public Sub New(vOwnerForm As Form, vFileManager As DALDATOR.Core.INTERFACEs.IFileManager)
            MyBase.New(vOwnerForm)
            _FileManager = vFileManager
        End Sub

#End Region 'Constructor

#Region "Methods"

        ''' <summary>
        ''' The early exit keeps a second Dispose from reaching the base again.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If IsDisposed Then
                Exit Sub
            End If

            _FileManager = Nothing
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Shortcuts are ignored while there is no manager or it has been disposed.
        ''' </summary>
        Protected Overrides Sub HandleKeyDownEvent(e As System.Windows.Forms.KeyEventArgs)
            If Not Enabled Then
                Exit Sub
            End If

            If e.Control Then
                ' Masking out Control leaves the key and the other modifiers. Ctrl+S gives Keys.S
                ' and Ctrl+Shift+S gives Keys.S Or Keys.Shift, while a combination such as
                ' Ctrl+Alt+S matches no case and does nothing.
                Select Case e.KeyData And Not Keys.Control
                    Case Keys.S
                        FileManager.SaveFile(CType(Nothing, IWin32Window))

                    Case Keys.S Or Keys.Shift
                        FileManager.SaveFileAs(CType(Nothing, IWin32Window))

                    ' Ctrl+N and Ctrl+O call the same manager methods, with the same arguments, as
                    ' the New and Open menu items.
                    Case Keys.N
                        FileManager.NewFile(Nothing, True)

                    Case Keys.O
                        FileManager.OpenFile(CType(Nothing, IWin32Window), True)
                End Select
            End If
        End Sub

#End Region 'Methods

#Region "IToolDepent"

#Region "Tools"

        ''' <summary>
        ''' True only while a manager is set and reports that it is not disposed.
        ''' </summary>
        ReadOnly Property Enabled As Boolean Implements INTERFACEs.IToolEnabledProperty.Enabled
            Get
                If _FileManager Is Nothing Then
                    Return False
                End If

                If _FileManager.IsDisposed Then
                    Return False
                End If

                Return True
            End Get
        End Property

#End Region 'Tools

#Region "File"

        ReadOnly Property FileManager As DALDATOR.Core.INTERFACEs.IFileManager
            Get
                Return _FileManager
            End Get
        End Property

#End Region 'File

#End Region 'IToolDepent

    End Class

End Namespace
