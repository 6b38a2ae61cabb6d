' Shared base for the four move-selection items. It requires a comment viewer for Supported and
' takes the enabled state from the viewer's MoveCommentSelectionPossible. Unlike the delete items,
' its language handler writes the translated caption straight into Text, with no count prefix and
' no SetState call. Each of the four move items in this set overrides FunctionMethod, so the
' tool-activation FunctionMethod of the comment base is not used by them.
Imports System
Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public MustInherit Class ToolMenuItemCarSystemCommentMoveSelectioncore : Inherits ToolMenuItemCarSystemCommentcore
#Region "Construction"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal carSystem As ICarSystem)
        MyBase.New(carSystem)
    End Sub
    Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
        MyBase.New(explorer)
    End Sub
#End Region
#Region "Methods"
    Public MustOverride Overrides ReadOnly Property ItemImage() As Bitmap
    Public MustOverride Overrides ReadOnly Property ItemShortCutKeys() As Keys
    Public MustOverride Overrides ReadOnly Property ItemText() As String
    Private Sub ToolMenuItemCarSystemFileOpen__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles MyBase._LanguageChanged
        Dim msg As String = ItemText
        ' A Nothing language keeps the English ItemText; otherwise the caption comes from
        ' Language.Get with the translation key and that text.
        If Not e.Language Is Nothing Then msg = Language.Get(ItemTranslate, msg)
        Me.Text = msg
    End Sub
    Public MustOverride Overrides ReadOnly Property ItemTranslate() As DALDATOR.Framework.Core.Enums.Translate
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            If Not MyBase.Supported Then Return False
            ' Adds the comment-viewer check to the base rules, so a car system that gives no
            ' comment viewer is reported as unsupported.
            If ViewerComment Is Nothing Then Return False
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            ' Replaces the base check that the file has loaded. ViewerComment is not checked for
            ' Nothing here; Supported returns False when it is Nothing.
            Return ViewerComment.MoveCommentSelectionPossible
        End Get
    End Property
    Protected Overrides ReadOnly Property CommentType() As Enums.DrawToolType
        Get
            ' Required by the abstract base. It is not used by the four move items shown, because
            ' each overrides FunctionMethod.
            Return Enums.DrawToolType.Standard
        End Get
    End Property
#End Region

End Class
End Namespace
