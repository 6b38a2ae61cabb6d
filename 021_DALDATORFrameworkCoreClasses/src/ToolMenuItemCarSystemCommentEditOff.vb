' Menu item that switches comment editing off by handing DrawToolType.ReadOnly to the inherited
' FunctionMethod. That method sets the tool on the comment viewer or, when there is none, on the
' draw area. The item has no image or shortcut, and its check mark comes from the active tool and
' the zoom state.
Imports System.Drawing
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemCommentEditOff : Inherits ToolMenuItemCarSystemCommentcore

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
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.None
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Edit off"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentEditOutText
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' Checked only when no tool is active (ActiveTool below zero) and the zoom is not
            ' frozen. The drawing tool items in this set need the reverse: their own tool active
            ' and the zoom frozen.
            Return DrawArea.ActiveTool < 0 AndAlso Not ZoomControl.ZoomFreezed
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As DrawToolType
        Get
            ' The tool that the inherited FunctionMethod assigns to ActiveTool when this item
            ' runs.
            Return DrawToolType.ReadOnly
        End Get
    End Property

#End Region

End Class
End Namespace
