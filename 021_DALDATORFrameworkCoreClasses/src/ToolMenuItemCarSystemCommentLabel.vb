' Menu item that selects the label tool for comment drawing, bound to Ctrl+Shift+L and shown with
' the input-field image. Running it sets DrawToolType.Label as the active tool through the
' inherited FunctionMethod. The item shows as checked only while that tool is active and the zoom
' is frozen.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Namespace DALDATOR.Framework.Core.Classes
Public Class ToolMenuItemCarSystemCommentLabel
    Inherits ToolMenuItemCarSystemCommentcore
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
    Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Resources.InputField16x16
        End Get
    End Property

    Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
        Get
            Return Keys.Control Or Keys.Shift Or Keys.L
        End Get
    End Property

    Public Overrides ReadOnly Property ItemText() As String
        Get
            Return "Label"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
        Get
            Return Enums.Translate.ToolMenuItemCarSystemCommentToolDrawCommentLabelText
        End Get
    End Property

    Public Overrides ReadOnly Property FunctionChecked() As Boolean
        Get
            ' The ActiveTool comparison and ZoomFreezed must both be true; the comparison is
            ' evaluated first and AndAlso skips the zoom check when it fails.
            Return DrawArea.ActiveTool = DrawToolType.Label AndAlso ZoomControl.ZoomFreezed
        End Get
    End Property

    Protected Overrides ReadOnly Property CommentType() As Enums.DrawToolType
        Get
            ' The value the inherited FunctionMethod assigns to ActiveTool when the item is
            ' clicked or its shortcut is pressed.
            Return DrawToolType.Label
        End Get
    End Property
#End Region
End Class
End Namespace
