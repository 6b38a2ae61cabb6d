' Drives a menu entry that lists an ILanguageManager's languages as checkable child items, each
' tagged with its ILanguage. Clicking a child asks the manager to select that language. The
' manager's LanguageAdded event rebuilds the list, and its SelectedLanguageChanged event moves the
' check mark and updates the entry's text. SetLanguageManager swaps the manager, takes over its
' selected language and rebuilds. An optional language-edit item sits at the end after a separator
' and is disposed with this entry.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Namespace Classes
Public Class ToolMenuItemLanguageManager
    Inherits ToolMenuItemBase
    Implements INTERFACEs.IToolLanguageManager

    ''' <summary>
    ''' Declared WithEvents, so assigning another manager, or Nothing, moves the Handles
    ''' subscriptions with it.
    ''' </summary>
    Private WithEvents _LangaugeManager As ILanguageManager
    Private _menuItemLanguageEdit As ToolMenuItemLanguageEdit

    Sub New()
        MyBase.New()
        ' No manager or children exist yet, so text and Enabled depend only on the base Language.
        Me.SetStateText()
    End Sub
    Sub New(ByVal languageManager As ILanguageManager)
        Me.New(languageManager, Nothing)
    End Sub
    Sub New(ByVal languageManager As ILanguageManager, ByVal menuItemLanguageEdit As ToolMenuItemLanguageEdit)
        MyBase.New()
        _menuItemLanguageEdit = menuItemLanguageEdit
        Me.SetLanguageManager(languageManager)
        Me.createDropDownItems()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Me.IsDisposed Then Return

        ' Clearing the WithEvents field unhooks the manager's events. The edit item is disposed
        ' here because deleteDropDownItems only detaches it.
        _LangaugeManager = Nothing
        If _menuItemLanguageEdit IsNot Nothing Then _menuItemLanguageEdit.Dispose()
        _menuItemLanguageEdit = Nothing

        MyBase.Dispose(disposing)
    End Sub
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only child items carry an ILanguage in Tag; clicks on the entry itself are ignored.
        If sender Is Me Then Return
        _LangaugeManager.SelectLanguage(DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, INTERFACEs.ILanguage))
    End Sub
    Private Sub _langaugeManager__LanguageAdded(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles _LangaugeManager._LanguageAdded
        Me.createDropDownItems()
    End Sub
    Private Sub _langaugeManager__SelectedLanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles _LangaugeManager._SelectedLanguageChanged
        For Each tsi As ToolStripItem In Me.DropDownItems
            If TypeOf tsi Is ToolStripMenuItem Then
                ' Compares by reference: only the child whose Tag is the same ILanguage instance
                ' stays checked.
                DirectCast(tsi, ToolStripMenuItem).Checked = tsi.Tag Is e.Language
            End If
        Next
        Me.SetLanguage(e.Language)
        Me.SetStateText()
    End Sub

    Protected Overrides Sub SetState()
    End Sub
    Protected Overridable Sub SetStateText()
        Dim cLanguagename As String = ""
        ' The entry is enabled only while the base class holds a language; the text reads
        ' "Language/" followed by its name, or by nothing.
        Me.Enabled = False
        If MyBase.Language IsNot Nothing Then
            cLanguagename = Me.Language.Name
            Me.Enabled = True
        End If
        Me.Text = "Language/" & cLanguagename
    End Sub
    Protected Overridable Sub createDropDownItems()
        ' Every call rebuilds from scratch, so repeated LanguageAdded events do not duplicate
        ' items.
        Me.deleteDropDownItems()
        Dim _menuItem As ToolStripMenuItem
        If Me._LangaugeManager IsNot Nothing AndAlso Me._LangaugeManager.Count > 0 Then
            For Each languageItem As INTERFACEs.ILanguage In Me._LangaugeManager.Languages
                _menuItem = New ToolStripMenuItem()
                AddHandler _menuItem.Click, AddressOf Me.Clicked
                _menuItem.Checked = languageItem Is Me._LangaugeManager.SelectedLanguage
                _menuItem.Text = languageItem.Name
                _menuItem.Image = languageItem.Image
                _menuItem.Tag = languageItem
                Me.DropDownItems.Add(_menuItem)
            Next
        End If
        If _menuItemLanguageEdit IsNot Nothing Then
            ' The separator appears only when language items come before the edit item.
            If Me.DropDownItems.Count > 0 Then Me.DropDownItems.Add(New ToolStripSeparator)
            Me.DropDownItems.Add(_menuItemLanguageEdit)
        End If
        SetStateText()
    End Sub
    ''' <summary>
    ''' Removes items from index 0 by recursion: disposing an item takes it out of DropDownItems, so
    ''' the next one moves to index 0. The edit item is only removed, not disposed, so it can be
    ''' added back. Recursion stops at the edit item, which works because createDropDownItems adds
    ''' it last.
    ''' </summary>
    Protected Sub deleteDropDownItems()
        If Me.DropDownItems.Count = 0 Then Return
        If TypeOf Me.DropDownItems(0) Is ToolStripMenuItem Then
            RemoveHandler DirectCast(Me.DropDownItems(0), ToolStripMenuItem).Click, AddressOf Me.Clicked
        End If
        If DropDownItems(0) Is _menuItemLanguageEdit Then
            Me.DropDownItems.RemoveAt(0)
        Else
            Me.DropDownItems(0).Dispose()
            Me.deleteDropDownItems()
        End If
    End Sub

    Public Sub SetLanguageManager(ByVal value As INTERFACEs.ILanguageManager) Implements INTERFACEs.IToolLanguageManager.SetLanguageManager
        ' Same manager instance: no resync and no rebuild.
        If _LangaugeManager Is value Then Return
        _LangaugeManager = value
        If value Is Nothing Then
            Me.SetLanguage(Nothing)
        Else
            Me.SetLanguage(value.SelectedLanguage)
        End If
        Me.createDropDownItems()
    End Sub
    Public ReadOnly Property LanguageManager() As INTERFACEs.ILanguageManager Implements INTERFACEs.IToolLanguageManager.LanguageManager
        Get
            Return _LangaugeManager
        End Get
    End Property
End Class
End Namespace
