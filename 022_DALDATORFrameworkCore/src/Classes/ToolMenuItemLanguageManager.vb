' A menu item titled "Language/<name>" whose drop-down lists every language of an attached
' manager, checks the selected one, and selects a language when its entry is clicked. Because the
' manager field is WithEvents, a _LanguageAdded event rebuilds the list and a
' _SelectedLanguageChanged event updates the check marks and the caption. An optional edit item is
' kept at the end of the list, after a separator, and is owned and disposed here.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    Public Class ToolMenuItemLanguageManager
        Inherits ToolMenuItemBase
        Implements IToolLanguageManager

        Private WithEvents _LangaugeManager As ILanguageManager
        Private _menuItemLanguageEdit As ToolMenuItemLanguageEdit

        Public Sub New()
            MyBase.New()
            ' Without a manager there are no entries, so the item shows "Language/" and is
            ' disabled.
            Me.SetStateText()
        End Sub

        Public Sub New(ByVal languageManager As ILanguageManager)
            Me.New(languageManager, Nothing)
        End Sub

        Public Sub New(ByVal languageManager As ILanguageManager,
                       ByVal menuItemLanguageEdit As ToolMenuItemLanguageEdit)
            MyBase.New()
            Me._menuItemLanguageEdit = menuItemLanguageEdit
            Me.SetLanguageManager(languageManager)
            Me.createDropDownItems()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If (Me.IsDisposed) Then Return
            Me._LangaugeManager = Nothing
            ' The edit item is owned by this menu and disposed with it.
            If Me._menuItemLanguageEdit IsNot Nothing Then Me._menuItemLanguageEdit.Dispose()
            Me._menuItemLanguageEdit = Nothing

            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Clicks on the parent item itself are ignored; only drop-down entries carry an
            ' ILanguage in Tag.
            If sender Is Me Then Return
            _LangaugeManager.SelectLanguage(CType(CType(sender, ToolStripMenuItem).Tag, ILanguage))
        End Sub

        Private Sub _langaugeManager__LanguageAdded(sender As Object, e As LanguageChangedEventArgs) Handles _LangaugeManager._LanguageAdded
            ' The whole list is rebuilt, so the new language appears in collection order.
            Me.createDropDownItems()
        End Sub

        Private Sub _langaugeManager__SelectedLanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles _LangaugeManager._SelectedLanguageChanged
            For Each itm As ToolStripItem In Me.DropDownItems
                If (TypeOf itm Is ToolStripMenuItem) Then
                    ' Check marks follow the Tag by reference, so exactly the entry holding the
                    ' selected instance is checked.
                    CType(itm, ToolStripMenuItem).Checked = ((itm.Tag Is e.Language))
                End If
            Next

            Me.SetLanguage(e.Language)
            Me.SetStateText()
        End Sub

        Protected Overrides Sub SetState()
        End Sub

        Protected Overridable Sub SetStateText()
            Dim s As String = ""
            ' The item is disabled while no language is set, for example "Language/" before any
            ' selection, and shows "Language/English" once one is set.
            MyBase.Enabled = False
            If (Me.Language IsNot Nothing) Then
                s = Me.Language.Name
                MyBase.Enabled = True
            End If
            MyBase.Text = "Language/" & s
        End Sub

        Protected Overridable Sub createDropDownItems()
            ' Clearing first keeps repeated rebuilds on every added language from duplicating
            ' entries.
            Me.deleteDropDownItems()
            If (_LangaugeManager IsNot Nothing AndAlso _LangaugeManager.Count > 0) Then
                For Each item As ILanguage In _LangaugeManager.Languages
                    Dim toolMenuItem As New ToolStripMenuItem()
                    AddHandler toolMenuItem.Click, AddressOf Me.Clicked
                    toolMenuItem.Checked = (item Is _LangaugeManager.SelectedLanguage)
                    toolMenuItem.Text = item.Name
                    toolMenuItem.Image = CType(item.Image, System.Drawing.Image)
                    toolMenuItem.Tag = item
                    Me.DropDownItems.Add(toolMenuItem)
                Next
            End If

            If (Me._menuItemLanguageEdit IsNot Nothing) Then
                ' The separator is added only when language entries exist, so a manager with no
                ' languages shows the edit item alone.
                If (Me.DropDownItems.Count > 0) Then Me.DropDownItems.Add(New ToolStripSeparator())
                Me.DropDownItems.Add(Me._menuItemLanguageEdit)
            End If
            Me.SetStateText()
        End Sub

        Protected Sub deleteDropDownItems()
            If (Me.DropDownItems.Count = 0) Then Return

            ' Only the first item is handled per pass; the recursion walks the list one item at a
            ' time.
            If (TypeOf Me.DropDownItems(0) Is ToolStripMenuItem) Then RemoveHandler CType(Me.DropDownItems(0), ToolStripMenuItem).Click, AddressOf Me.Clicked
            ' The edit item is detached, not disposed, because it is reused; being added last, it
            ' ends the walk.
            If Me.DropDownItems(0) Is Me._menuItemLanguageEdit Then
                Me.DropDownItems.RemoveAt(0)
            Else
                ' The next pass relies on Dispose removing the item from DropDownItems, so index 0
                ' moves to the next entry.
                Me.DropDownItems(0).Dispose()
                deleteDropDownItems()
            End If
        End Sub

        Public Sub SetLanguageManager(ByVal value As ILanguageManager) Implements IToolLanguageManager.SetLanguageManager
            If (Me._LangaugeManager Is value) Then Return
            Me._LangaugeManager = value
            ' Syncs the base class's language with the new manager's selection before the entries
            ' are rebuilt.
            If (value Is Nothing) Then
                Me.SetLanguage(Nothing)
            Else
                Me.SetLanguage(value.SelectedLanguage)
            End If
            Me.createDropDownItems()
        End Sub

        Public ReadOnly Property LanguageManager As ILanguageManager Implements IToolLanguageManager.LanguageManager
            Get
                Return _LangaugeManager
            End Get
        End Property

    End Class
End Namespace
