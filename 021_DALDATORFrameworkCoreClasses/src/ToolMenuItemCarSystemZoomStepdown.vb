' Menu item that steps the Y zoom range down. It is enabled when the shared zoom checks pass and
' RangeYzoomStepDownPossible is True. When run, it calls SetRangeYzoomStepDown with 0.25 and
' redraws only on a True result. It mirrors the step up item, which uses the opposite direction on
' the same range.
Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemZoomStepdown
        Inherits ToolMenuItemCarSystemZoomcore
#Region "Constructor"

        '' ''' <summary>
        '' ''' Necessary for Designer useability (don`t delete)
        '' ''' 
        '' ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(carSystem As INTERFACEs.ICarSystem)
            MyBase.New(carSystem)
        End Sub

        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer)
        End Sub
#End Region

#Region "Properties"
        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Resources.Down_16

            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
            ' Back (8) and Space (32) combine to 40, the value of Keys.Down, so the shortcut is
            ' Ctrl with the down arrow key.
            Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.Back _
                             Or System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)

            End Get
        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Horizontal step down"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomStepdown
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Both conditions must hold. The base returns False for an offline viewer with no
                ' channels; otherwise RangeYzoomStepDownPossible decides.
                If Not MyBase.FunctionEnabled Then Return False
                Return ZoomControl.RangeYzoomStepDownPossible
            End Get
        End Property


#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()

            ' A False result skips Refresh, so the display is redrawn only when the step was
            ' applied by the control.
            If ZoomControl.SetRangeYzoomStepDown(0.25F) Then

                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If
        End Sub
#End Region

    End Class
End Namespace
