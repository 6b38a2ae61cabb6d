' Menu item that turns comment editing on by making DrawToolType.Standard the active tool through
' the inherited FunctionMethod. It shows the pointer image and has no shortcut. It counts as
' checked only while Standard is the active tool and the zoom is frozen, which sets it apart from
' the edit-off item.
Imports System
Imports System.Drawing
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemCommentEditOn : Inherits ToolMenuItemCarSystemCommentcore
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
            Return My.Resources.Resources.Pointer
        End Get
    End Property
    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.None
        End Get
    End Property
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Edit on"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentEditText
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' Both conditions must hold; with Standard active but the zoom not frozen, the item
            ' stays unchecked.
            Return DrawArea.ActiveTool = DrawToolType.Standard AndAlso ZoomControl.ZoomFreezed
        End Get
    End Property
    Protected Overrides ReadOnly Property CommentType() As DrawToolType
        Get
            ' Passed by the inherited FunctionMethod to ViewerComment.ActiveTool, or to
            ' DrawArea.ActiveTool when there is no comment viewer.
            Return DrawToolType.Standard
        End Get
    End Property
#End Region
End Class
End Namespace
