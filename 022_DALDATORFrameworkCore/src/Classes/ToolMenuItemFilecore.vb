' Abstract menu item that runs a file command through an IFileManager. A click calls the
' subclass's FunctionToCall, and the item's text is itemText, translated through the current
' language when there is one. The manager is handed down to every child item that also implements
' IToolFileManager. The manager's language changes are relayed into this item through SetLanguage.
' The item is enabled only while the manager exists and is not disposed.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums


Namespace Classes

Public MustInherit Class ToolMenuItemFilecore
    Inherits ToolMenuItemBase
    Implements IToolFileManager
    Implements IToolEnabledProperty

    ''' <summary>
    ''' Declared WithEvents, so each assignment in SetFileManager moves the _LanguageChanged
    ''' subscription from the old manager to the new one.
    ''' </summary>
    Friend WithEvents _FileManager As IFileManager


    Sub New(vFileManager As IFileManager)
        MyBase.New()

        Me.SetFileManager(vFileManager)
        Me.PerformLanguageChanged()
    End Sub

    Protected Overrides Sub CreateToolMenuItems()
    End Sub
    Protected Overrides Sub InsertToolMenuItems()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Me.IsDisposed Then Exit Sub
        Me.SetFileManager(Nothing)
        MyBase.Dispose(disposing)
    End Sub

    Protected MustOverride Function FunctionToCall() As Boolean
    Protected Overrides Sub Clicked(sender As Object, e As System.EventArgs)
        Me.FunctionToCall()
    End Sub

    Private Sub _FileManager__LanguageChanged(sender As Object, e As EventArgs.LanguageChangedEventArgs) Handles _FileManager._LanguageChanged
        Me.SetLanguage(e.Language)
    End Sub

    Private Sub ToolMenuItemFilecore__LanguageChanged(sender As Object, e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Me.Text = Me.itemText
        ' With no language, the untranslated itemText stays. Otherwise itemText is also the
        ' fallback passed to Get when no translation exists.
        If e.Language Is Nothing Then Exit Sub
        Me.Text = e.Language.Get(Me.itemTranslate, Me.Text)
    End Sub

    Protected Overrides Sub SetState()
        With CType(Me, ToolStripMenuItem)
            ' Me.Enabled here is the shadowing property, so the menu item's enabled state follows
            ' the manager's presence.
            .Enabled = Me.Enabled
        End With
    End Sub

    Public Overridable Shadows ReadOnly Property Enabled As Boolean Implements IToolEnabledProperty.Enabled
        Get
            If Me._FileManager Is Nothing Then Return False
            If Me._FileManager.IsDisposed Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property FileManager As IFileManager Implements IToolFileManager.FileManager
        Get
            Return Me._FileManager
        End Get
    End Property

    Public MustOverride ReadOnly Property itemText As String
    Public MustOverride ReadOnly Property itemTranslate As Translate
    ''' <summary>
    ''' CALLER==CLIENT
    ''' </summary>
    Public Sub SetFileManager(value As IFileManager) Implements IToolFileManager.SetFileManager
        Me._FileManager = value
        Dim obj As Object
        For Each obj In Me.DropDownItems
            If TypeOf obj Is IToolFileManager Then CType(obj, IToolFileManager).SetFileManager(value)
        Next
        ' A null manager ends the method here. A non-null one is asked to announce its language
        ' again, which reaches _FileManager__LanguageChanged if the manager raises
        ' _LanguageChanged.
        If value Is Nothing Then Exit Sub
        value.PerformLanguageChanged()
    End Sub

End Class

End Namespace
