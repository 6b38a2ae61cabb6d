' Adds a menu item that deletes every comment drawing in the draw area by calling
' DrawArea.EditDeleteAll. The item is enabled only while DrawArea.DrawList holds at least one
' entry, and while Supported is true its caption carries the current count as a prefix. On each
' language change the handler stores the caption in _msgText and then calls SetState, which
' rebuilds Text from it.
Imports System
Imports System.Drawing
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemCommentDeleteAll : Inherits ToolMenuItemCarSystemCommentcore
    ''' <summary>
    ''' Caption without the count prefix. It starts as the English ItemText and is replaced on each
    ''' language change, so SetState only has to add the count.
    ''' </summary>
    Private _msgText As String = ItemText
#Region "Construction"
    Public Sub New()
    End Sub
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub
#End Region
#Region "Methods"

    Public Overrides ReadOnly Property ItemImage() As Bitmap
        Get
            Return My.Resources.Resources.Delete
        End Get
    End Property
    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.Control Or Keys.Shift Or Keys.D
        End Get
    End Property
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Delete all"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentDeleteAllText
        End Get
    End Property

    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Dim msg As String = ItemText
        ' A Nothing language keeps the English text; otherwise the caption comes from Language.Get
        ' with the translation key and the English text.
        If Not e.Language Is Nothing Then msg = Language.Get(ItemTranslate, msg)
        _msgText = msg
        ' SetState runs after _msgText is set, so the new caption shows at once with the count put
        ' back.
        SetState()
    End Sub

    Protected Overrides Sub SetState()
        MyBase.SetState()
        If Not Supported Then
            Me.Text = _msgText
        Else
            ' With the caption "Delete all" and three entries in DrawList, argument 1 comes first
            ' and the result is "(3) Delete all".
            Me.Text = String.Format("({1}) {0}", _msgText, DrawArea.DrawList.Count)
        End If
    End Sub

    ''' <summary>
    ''' A draw list with no entries disables the item, so there is nothing to delete.
    ''' </summary>
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            Return DrawArea.DrawList.Count > 0
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As Enums.DrawToolType
        Get
            Return DrawToolType.Standard
        End Get
    End Property

    Public Overrides Sub FunctionMethod()
        DrawArea.EditDeleteAll()
    End Sub

#End Region
End Class
End Namespace
