' Supplies the settings of the line comment menu item: its bitmap, the Ctrl+Shift+N shortcut, an
' English caption with its translation key, a check state and CarSystemLine as its comment type.
' Each constructor hands its argument, or none, straight to ToolMenuItemCarSystemCommentcore, so
' all behaviour beyond these values lives in that base class.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemCommentLine
        Inherits ToolMenuItemCarSystemCommentcore
#Region "Constructor"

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

#Region "OverridedProperty"
        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Resources.Line
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.Shift _
                             Or System.Windows.Forms.Keys.N, System.Windows.Forms.Keys)
            End Get

        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Line (+slope calc.)"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Core.Enums.Translate.ToolMenuItemCarSystemCommentLine
            End Get
        End Property

        ''' <summary>
        ''' Checked only while the draw area's active tool is CarSystemLine and
        ''' ZoomControl.ZoomFreezed is True. AndAlso skips the freeze test whenever another tool is
        ''' active.
        ''' </summary>
        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return (DrawArea.ActiveTool = Core.Enums.DrawToolType.CarSystemLine) _
                       AndAlso ZoomControl.ZoomFreezed
            End Get
        End Property

        ''' <summary>
        ''' Must name the same DrawToolType that FunctionChecked compares against. If only one
        ''' changes, the check mark follows a different tool than the one this item reports as its
        ''' comment type.
        ''' </summary>
        Protected Overrides ReadOnly Property CommentType() As Core.Enums.DrawToolType
            Get
                Return Core.Enums.DrawToolType.CarSystemLine
            End Get
        End Property
#End Region
    End Class
End Namespace
