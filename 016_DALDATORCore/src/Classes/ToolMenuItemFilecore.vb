' Base class for menu items that act on a file manager. A subclass supplies only a caption, a
' translation key and the action to run. A click runs that action. The item counts as enabled only
' while its manager exists and is not disposed. Language changes flow from the manager into this
' item's own language event, which resets the caption to itemText and then replaces it with the
' translation when a language is present.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes

Namespace Classes
Public MustInherit Class ToolMenuItemFilecore
    Inherits ToolMenuItemBase
    Implements IToolFileManager
    Implements IToolEnabledProperty

    ''' <summary>
    ''' WithEvents rewires the _LanguageChanged handler whenever this field is reassigned, including
    ''' to Nothing during Dispose.
    ''' </summary>
    Friend WithEvents _FileManager As IFileManager

    Public Sub New(ByVal vFileManager As IFileManager)
        Me.SetFileManager(vFileManager)
        Me.PerformLanguageChanged()
    End Sub

    Protected Overrides Sub CreateToolMenuItems()
    End Sub
    Protected Overrides Sub InsertToolMenuItems()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Clearing the manager first detaches its event handler and the managers of the child
        ' items before the base class disposes.
        If Me.IsDisposed Then Exit Sub

        Me.SetFileManager(Nothing)

        MyBase.Dispose(disposing)
    End Sub
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Boolean result of the action is discarded here.
        Me.FunctionToCall()
    End Sub

    Private Sub _FileManager__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles _FileManager._LanguageChanged
        Me.SetLanguage(e.Language)
    End Sub
    ''' <summary>
    ''' The caption is always reset to itemText first, so with a Nothing language the English text
    ''' stays. Otherwise Language.Get is called with itemText as its second argument.
    ''' </summary>
    Private Sub ToolMenuItemFilecore__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs) Handles Me._LanguageChanged
        Me.Text = Me.itemText
        If Not (e.Language Is Nothing) Then
            Me.Text = e.Language.Get(Me.itemTranslate, Me.Text)
        End If
    End Sub

    Protected Overrides Sub SetState()
        With CType(Me, System.Windows.Forms.ToolStripMenuItem)
            .Enabled = Me.Enabled
        End With
    End Sub

    ''' <summary>
    ''' Shadows hides the base Enabled with a computed value. SetState copies that value into the
    ''' real ToolStripMenuItem.Enabled.
    ''' </summary>
    Public Overridable Shadows ReadOnly Property Enabled() As Boolean Implements IToolEnabledProperty.Enabled
        Get
            If Me.FileManager Is Nothing Then
                Return False
            ElseIf (Me.FileManager.IsDisposed = True) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property FileManager() As IFileManager Implements IToolFileManager.FileManager
        Get
            Return Me._FileManager
        End Get
    End Property
    ''' <summary>
    ''' The new manager, or Nothing, is passed down to every drop-down item that implements
    ''' IToolFileManager. Then the manager's language change is triggered so the captions refresh
    ''' through the handler above.
    ''' </summary>
    Public Sub SetFileManager(ByVal value As IFileManager) Implements IToolFileManager.SetFileManager
        Me._FileManager = value

        For Each obj As Object In Me.DropDownItems
            If (TypeOf obj Is IToolFileManager) Then
                CType(obj, IToolFileManager).SetFileManager(value)
            End If
        Next

        If Not (value Is Nothing) Then value.PerformLanguageChanged()
    End Sub

    Public MustOverride ReadOnly Property itemText() As String
    Public MustOverride ReadOnly Property itemTranslate() As Translate
    Protected MustOverride Function FunctionToCall() As Boolean
End Class
End Namespace
