Imports System
Imports System.Drawing
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
''' <summary>
''' Activates the polygon drawing tool through the base FunctionMethod. It uses Ctrl+Shift+G.
''' </summary>
Public Class ToolMenuItemCarSystemCommentPolygon : Inherits ToolMenuItemCarSystemCommentcore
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
            Return My.Resources.Resources.Polygon
        End Get
    End Property
    Public Overrides ReadOnly Property ItemShortCutKeys() As Keys
        Get
            Return Keys.Control Or Keys.Shift Or Keys.G
        End Get
    End Property
    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Polygon"
        End Get
    End Property
    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentToolDrawCommentPolygonText
        End Get
    End Property
    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' Shown checked only while polygon is the active tool and zoom is frozen. Both
            ' conditions must hold.
            Return DrawArea.ActiveTool = DrawToolType.Polygon AndAlso ZoomControl.ZoomFreezed
        End Get
    End Property
    Protected Overrides ReadOnly Property CommentType() As DrawToolType
        Get
            ' Passed by the base FunctionMethod to the comment viewer, or to the draw area if
            ' there is none.
            Return DrawToolType.Polygon
        End Get
    End Property
#End Region
End Class
End Namespace
