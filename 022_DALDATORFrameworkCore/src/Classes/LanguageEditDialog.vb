' An editor for one language's translations, shown as a grid with a read-only name column and an
' editable value column. By default there is one row per Translate enum name, or one per entry of
' a supplied array. Open and Save menu items share a file manager whose _FileLoad and _FileSave
' events are handled here. Loading refills the language manager and selects a language, and the
' resulting _SelectedLanguageChanged event rebuilds the grid through SetState and retitles the
' window. Saving copies the grid back into the selected language, writes it, and reselects it to
' refresh the grid. Both load and save are cancelled until a language manager has been set.
Namespace Classes
Public Class LanguageEditDialog
    Inherits Form

#Region "Private Deklarations"

    Friend WithEvents _FileManager As INTERFACEs.IFileManager
    Friend WithEvents _LangaugeManager As INTERFACEs.ILanguageManager
    Friend WithEvents _LangaugeManagerMenuItem As ToolMenuItemLanguageManager
    ''' <summary>
    ''' These are the row names shown in the grid; the second constructor replaces them when given
    ''' an array.
    ''' </summary>
    Friend _translateNameArray() As String = System.Enum.GetNames(GetType(Enums.Translate))

#End Region 'Private Deklarations

#Region "New"

    Public Sub New()
        InitializeComponent()
        createInstance()
    End Sub

    Public Sub New(ByVal languageManager As INTERFACEs.ILanguageManager, Optional ByVal translateNameArray() As String = Nothing)
        InitializeComponent()
        createInstance(languageManager, translateNameArray)
    End Sub

    Private Sub createInstance(Optional ByVal lngManager As INTERFACEs.ILanguageManager = Nothing, Optional ByVal translateNameArray() As String = Nothing)
        If translateNameArray IsNot Nothing Then
            Me._translateNameArray = translateNameArray
        End If
        ' The file manager filters on ".txt" language files and starts in the current directory.
        Me._FileManager = New FileManager(New FileManagerData(Nothing, New Structures.FileExtention(".txt", "Language").Filter, CurDir(), New String() {}, False, 20UI))
        Me._LangaugeManagerMenuItem = New ToolMenuItemLanguageManager
        ' Both menu items drive the same file manager, so the load and save handlers below receive
        ' their events.
        Me._MenuStrip.Items.Add(New ToolMenuItemFileOpen(Me._FileManager))
        Me._MenuStrip.Items.Add(New ToolMenuItemFileSave(Me._FileManager))
        Me._MenuStrip.Items.Add(Me._LangaugeManagerMenuItem)
        If lngManager IsNot Nothing Then Me.SetLanguageManager(lngManager)
    End Sub

#End Region 'New

#Region "LanguageManager"

    ''' <summary>
    ''' Without a language manager the load is canceled.
    ''' </summary>
    Private Sub _FileManager__FileLoad(ByVal sender As Object, ByVal e As EventArgs.FileCancelEventArgs) Handles _FileManager._FileLoad
        If Me._LangaugeManager Is Nothing Then e.Cancel = True : Exit Sub
        Me._LangaugeManager.Close()
        Me._LangaugeManager.Load(e.FullFilename)
        ' The grid and title are refreshed only when the manager raises _SelectedLanguageChanged
        ' in response.
        Me._LangaugeManager.SelectLanguage()
    End Sub

    Private Sub _LangaugeManager__SelectedLanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles _LangaugeManager._SelectedLanguageChanged
        ' Runs even when no language is selected, which leaves the grid empty.
        Me.SetState()
        If Me._LangaugeManager IsNot Nothing AndAlso Me._LangaugeManager.SelectedLanguage IsNot Nothing Then
            ' The file manager is pointed at the first file of the selected language, which
            ' becomes the window title and the default target for a later save.
            Me._FileManager.FileManagerData.SetFullFileName(Me._LangaugeManager.SelectedLanguage.FileArray(0))
        End If
        Me.Text = Me._FileManager.FileManagerData.FullFileName
    End Sub

    Private Sub _FileManager__FileSave(ByVal sender As Object, ByVal e As EventArgs.FileCancelEventArgs) Handles _FileManager._FileSave
        Dim name, value As String
        If Me._LangaugeManager Is Nothing OrElse Me._LangaugeManager.SelectedLanguage Is Nothing Then e.Cancel = True : Exit Sub
        ' Every row is written back, edited or not, keyed by the read-only name in column 0.
        For Each row As DataGridViewRow In Me._DataGridView.Rows
            name = CStr(row.Cells(0).Value)
            value = CStr(row.Cells(1).Value)
            Me._LangaugeManager.SelectedLanguage.Set(name, value)
        Next
        Me._LangaugeManager.SelectedLanguage.Save(e.FullFilename)
        Dim langauge As INTERFACEs.ILanguage = Me._LangaugeManager.SelectedLanguage
        ' Clearing the selection first turns the reselect into a real change, so the grid is
        ' rebuilt from the saved values.
        Me._LangaugeManager.SelectLanguage(Nothing)
        Me._LangaugeManager.SelectLanguage(langauge)
    End Sub

    Public Sub SetLanguageManager(ByVal value As INTERFACEs.ILanguageManager)
        ' Passing the current manager again is a no-op, so nothing is re-raised or rebuilt.
        If Me._LangaugeManager Is value Then Return
        Me._LangaugeManager = value
        Me._LangaugeManagerMenuItem.SetLanguageManager(value)
        If value IsNot Nothing Then
            value.PerformLanguageChanged()
        End If
        Me.SetState()
    End Sub

#End Region 'LangaugeManager

#Region "SetState"

    Public Sub SetState()
        ' Rows and columns are rebuilt from scratch on each call.
        Me._DataGridView.Rows.Clear()
        Me._DataGridView.Columns.Clear()
        Me._DataGridView.AutoResizeColumns()
        If Me._LangaugeManager Is Nothing _
        OrElse Me._LangaugeManager.SelectedLanguage Is Nothing _
        Then
            Exit Sub
        End If
        'add columns
        Me._DataGridView.Columns.Add("name", "name")
        Me._DataGridView.Columns(0).ReadOnly = True
        Me._DataGridView.Columns.Add("value", "value")

        'add data
        Dim value As String
        For Each name As String In Me._translateNameArray
            ' The sentinel default tells a missing translation apart from an empty one. For
            ' example, a name absent from the language gets an empty pink cell, and saving then
            ' writes that empty value back.
            value = Me._LangaugeManager.SelectedLanguage.Get(name, "<//notFound//>")
            'add name
            Dim row As New DataGridViewRow()
            Dim cell As New DataGridViewTextBoxCell()
            cell.Value = name
            row.Cells.Add(cell)

            'add oldValue
            cell = New DataGridViewTextBoxCell()
            If value = "<//notFound//>" Then
                cell.Style.BackColor = Color.LightPink
            Else
                cell.Value = value
            End If
            row.Cells.Add(cell)

            'add row
            Me._DataGridView.Rows.Add(row)
        Next
        Me._DataGridView.AutoResizeColumns()
    End Sub

#End Region 'SetState

#Region "Properties"

    Public ReadOnly Property LanguageManager() As INTERFACEs.ILanguageManager
        Get
            Return Me._LangaugeManager
        End Get
    End Property

#End Region 'Propperties

End Class
End Namespace
