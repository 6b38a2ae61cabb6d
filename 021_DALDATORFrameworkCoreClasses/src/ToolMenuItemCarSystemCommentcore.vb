' Abstract base for the comment menu items, built on the zoom menu item base. It exposes the car
' system as a comment viewer and limits Supported to an IDrawAreaBase draw area and, for an
' IOsiControl viewer, to the Edit or Dynamic open mode. It enables items only once the viewer has
' loaded, and by default its FunctionMethod makes the subclass's CommentType the active tool.
' Subclasses supply only the image, shortcut, text, translation key and CommentType.
Imports System
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
Public MustInherit Class ToolMenuItemCarSystemCommentcore : Inherits ToolMenuItemCarSystemZoomcore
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
#Region "Properties"
    Public MustOverride Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
    Public MustOverride Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
    Public MustOverride Overrides ReadOnly Property ItemText() As String
    Public MustOverride Overrides ReadOnly Property ItemTranslate() As Enums.Translate

    ''' <summary>
    ''' Returns CarSystem seen as a comment viewer; a Nothing CarSystem gives Nothing, which the
    ''' checks below rely on.
    ''' </summary>
    ReadOnly Property ViewerComment() As IPointStreamViewerComment
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> Get
            Return CarSystem
        End Get
    End Property
    Public Overrides ReadOnly Property Supported() As Boolean
        Get
            ' A draw area that is Nothing or of another type fails TypeOf, so the item is
            ' unsupported before the viewer is examined.
            If Not TypeOf Me.DrawArea Is IDrawAreaBase Then Return False
            ' Only viewers that are IOsiControl have their open mode checked; any other viewer
            ' goes straight to the base check.
            If TypeOf Viewer Is IOsiControl Then
                Select Case CType(Viewer, IOsiControl).OpenMode
                    Case OsiOpenMode.Edit, OsiOpenMode.Dynamic
                    Case Else
                        Return False
                End Select
            End If
            Return MyBase.Supported
        End Get
    End Property

    Protected MustOverride ReadOnly Property CommentType() As DrawToolType
#End Region
#Region "Methods"
    Public Overrides ReadOnly Property FunctionEnabled() As Boolean
        Get
            If ViewerComment Is Nothing Then Return False
            ' Beyond having a comment viewer, the same object cast to IPointStreamViewerOffline
            ' must report a successful load, so the items stay disabled while no file is loaded.
            If Not CType(ViewerComment, IPointStreamViewerOffline).IsLoadSuccess Then Return False
            Return True
        End Get
    End Property
    Public Overrides Sub FunctionMethod()
        Dim toolType As DrawToolType = CommentType
        ' Without a comment viewer the tool is set on the draw area directly; otherwise on the
        ' viewer. For the ellipse item, ViewerComment.ActiveTool becomes DrawToolType.Ellipse.
        If ViewerComment Is Nothing Then
            DrawArea.ActiveTool = toolType
        Else
            ViewerComment.ActiveTool = toolType
        End If
    End Sub
#End Region
End Class
End Namespace
