' Menu item, bound to Ctrl+Up, that moves the selected comments up. Supported, enable state and
' caption translation come from ToolMenuItemCarSystemCommentMoveSelectioncore; this class adds the
' image, text, translation key and the move step.
Imports System
Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemCommentMoveSelectionUp : Inherits ToolMenuItemCarSystemCommentMoveSelectioncore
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
            Return My.Resources.Resources.Up_16
        End Get
    End Property
    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.Control Or Keys.Up
        End Get
    End Property
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Move selection up"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentMoveCommentSelectionUpText
        End Get
    End Property
    Public Overrides Sub FunctionMethod()
        ' Moves the selection up by a step of 1. The viewer is refreshed through its IOsiControl
        ' cast only when MoveCommentSelectionUp reports True.
        If ViewerComment.MoveCommentSelectionUp(1) Then CType(ViewerComment, IOsiControl).Refresh()
    End Sub
#End Region
End Class
End Namespace
