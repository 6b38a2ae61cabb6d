' Shows the entries of a language manager's selected language in a two-column name/value grid and
' writes edits back to a text file. Construction builds a file manager that filters ".txt"
' language files in the current directory, adds open, save and language-manager menu items, and
' optionally attaches a manager. Opening a file closes the manager, loads that file and selects a
' language. The resulting selection-changed event rebuilds the grid and takes the language's first
' file as the file name and window title. Saving copies every grid row into the selected language,
' saves it, then reselects it to refresh the grid.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes

Namespace Classes
Partial Public Class LanguageEditDialog

#Region "Component"
    Friend WithEvents _FileManager As INTERFACEs.IFileManager
    Friend WithEvents _LangaugeManager As INTERFACEs.ILanguageManager
    Friend WithEvents _LangaugeManagerMenuItem As Classes.ToolMenuItemLanguageManager
    ''' <summary>
    ''' Defaults to every name of the Translate enum, and each name becomes one grid row. A non-null
    ''' array passed to a constructor replaces it.
    ''' </summary>
    Friend _translateNameArray() As String = [Enum].GetNames(GetType(Enums.Translate))
#End Region

#Region "Base Method"

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Call Me.createInstance(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal languageManager As INTERFACEs.ILanguageManager, Optional ByVal translateNameArray() As String = Nothing)
        MyBase.New()
        Me.InitializeComponent()
        Call Me.createInstance(languageManager, translateNameArray)
    End Sub

    Private Sub createInstance(Optional ByVal lngManager As INTERFACEs.ILanguageManager = Nothing, Optional ByVal translateNameArray() As String = Nothing)
        ' This must run before SetLanguageManager below, because that ends in SetState, which
        ' builds its rows from this array.
        If translateNameArray IsNot Nothing Then _translateNameArray = translateNameArray

        _FileManager = New Classes.FileManager(New Classes.FileManagerData(Nothing _
                                                                        , (New Structures.FileExtention(".txt", "Language")).Filter _
                                                                        , CurDir, New String() {}, False, 20UI))


        _LangaugeManagerMenuItem = New Classes.ToolMenuItemLanguageManager

        Me._MenuStrip.Items.Add(New Classes.ToolMenuItemFileOpen(Me._FileManager))
        Me._MenuStrip.Items.Add(New Classes.ToolMenuItemFileSave(Me._FileManager))

        Me._MenuStrip.Items.Add(Me._LangaugeManagerMenuItem)

        ' With no manager the grid stays empty, and the file load and save handlers cancel until
        ' SetLanguageManager is called.
        If lngManager Is Nothing Then Exit Sub
        Call Me.SetLanguageManager(lngManager)

    End Sub

#End Region

#Region "File Method"

    Private Sub _FileManager__FileLoad(ByVal sender As Object, ByVal e As EventArgs.FileCancelEventArgs) Handles _FileManager._FileLoad
        ' Cancelling hands the refusal back to the file manager through the event args instead of
        ' loading into nothing.
        If Me._LangaugeManager Is Nothing Then e.Cancel = True : Exit Sub
        Me._LangaugeManager.Close()
        Me._LangaugeManager.Load(New String() {e.FullFilename})
        ' Any selection change raised here reaches the SelectedLanguageChanged handler, which
        ' rebuilds the grid.
        Me._LangaugeManager.SelectLanguage()
    End Sub

    Private Sub _LangaugeManager__SelectedLanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles _LangaugeManager._SelectedLanguageChanged
        Call Me.SetState()
        If Me._LangaugeManager IsNot Nothing AndAlso Me._LangaugeManager.SelectedLanguage IsNot Nothing Then
            ' Only the first entry of FileArray is taken, and it also becomes the window title
            ' below.
            Call Me._FileManager.FileManagerData.SetFullFileName(Me._LangaugeManager.SelectedLanguage.FileArray(0))
        End If
        Me.Text = Me._FileManager.FileManagerData.FullFileName
    End Sub

    Private Sub _FileManager__FileSave(ByVal sender As Object, ByVal e As EventArgs.FileCancelEventArgs) Handles _FileManager._FileSave
        Dim name As String
        Dim value As String
        If Me._LangaugeManager Is Nothing OrElse Me._LangaugeManager.SelectedLanguage Is Nothing Then e.Cancel = True : Exit Sub
        ' Column 0 holds the Translate name and column 1 the value. A blank value cell gives
        ' Nothing through CStr, and that is what Set receives for the name.
        For Each xRow As DataGridViewRow In Me._DataGridView.Rows
            name = CStr(xRow.Cells(0).Value)
            value = CStr(xRow.Cells(1).Value)
            CType(Me._LangaugeManager.SelectedLanguage, INTERFACEs.ILanguageSet).Set(name, value)
        Next
        Me._LangaugeManager.SelectedLanguage.Save(e.FullFilename)
        Dim lng As INTERFACEs.ILanguage = Me._LangaugeManager.SelectedLanguage
        ' Clearing the selection and then selecting the same language again makes two selection
        ' changes, so the handler rebuilds the grid and file name from the saved language.
        Me._LangaugeManager.SelectLanguage(Nothing)
        Me._LangaugeManager.SelectLanguage(lng)
    End Sub

#End Region

#Region "Set/Get Method"

    Public Sub SetLanguageManager(ByVal value As INTERFACEs.ILanguageManager)
        ' Passing the same reference again returns early, so it neither re-raises the
        ' language-changed notification nor rebuilds the grid.
        If Me._LangaugeManager Is value Then Exit Sub
        Me._LangaugeManager = value
        Me._LangaugeManagerMenuItem.SetLanguageManager(value)
        If value IsNot Nothing Then Call value.PerformLanguageChanged()
        Call Me.SetState()
    End Sub

    Public Sub SetState()
        ' Everything is cleared first, so a missing manager or language leaves an empty grid with
        ' no columns.
        Me._DataGridView.Rows.Clear()
        Me._DataGridView.Columns.Clear()
        Me._DataGridView.AutoResizeColumns()

        If Me._LangaugeManager Is Nothing Then Exit Sub
        If Me._LangaugeManager.SelectedLanguage Is Nothing Then Exit Sub

        Me._DataGridView.Columns.Add("name", "name")
        ' Names are the keys passed to Set when saving, so only the value column is editable.
        Me._DataGridView.Columns(0).ReadOnly = True

        Me._DataGridView.Columns.Add("value", "value")

        Dim value As String
        Dim xRow As DataGridViewRow
        Dim xCell As DataGridViewTextBoxCell
        For Each translate As String In Me._translateNameArray
            ' The marker comes back when the language has no entry for the name. Such a row gets a
            ' pink, empty value cell. If the user leaves it blank, saving passes Nothing for that
            ' name.
            value = CType(Me._LangaugeManager.SelectedLanguage, INTERFACEs.ILanguageGet).Get(translate, "<//notFound//>")
            xRow = New DataGridViewRow
            xCell = New DataGridViewTextBoxCell
            xCell.Value = translate
            xRow.Cells.Add(xCell)
            xCell = New DataGridViewTextBoxCell
            If value = "<//notFound//>" Then
                xCell.Style.BackColor = Color.LightPink
            Else
                xCell.Value = value
            End If
            xRow.Cells.Add(xCell)
            Me._DataGridView.Rows.Add(xRow)
        Next

        Me._DataGridView.AutoResizeColumns()
    End Sub

#Region "Get"

    ''' <summary>
    ''' This property is read-only. Change the manager through SetLanguageManager so the grid and
    ''' menu item are updated together.
    ''' </summary>
    Public ReadOnly Property LanguageManager() As INTERFACEs.ILanguageManager
        Get
            Return Me._LangaugeManager
        End Get
    End Property

#End Region

#End Region

End Class
End Namespace
