' Menu item that steps the Y zoom range up. It is enabled when the shared zoom checks pass and
' RangeYzoomStepUpPossible is True. When run, it calls SetRangeYzoomStepUp with 0.25 and redraws
' only on a True result. It mirrors the step down item, which uses the opposite direction on the
' same range.
Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemZoomStepup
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
                Return My.Resources.Resources.Up_16

            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' The members combine to 2 + 4 + 32 = 38 (RButton, MButton, Space), which is the
                ' value of Keys.Up, so the shortcut is Ctrl with the up arrow key.
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.RButton _
                             Or System.Windows.Forms.Keys.MButton _
                             Or System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
            End Get
        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Horizontal step up"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomStepup
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' Both conditions must hold. The base returns False for an offline viewer with no
                ' channels; otherwise RangeYzoomStepUpPossible decides.
                If Not MyBase.FunctionEnabled Then Return False
                Return ZoomControl.RangeYzoomStepUpPossible
            End Get
        End Property

#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()

            ' A False result skips Refresh. The CType requires the zoom control to implement
            ' ICarSystemControl, otherwise it throws InvalidCastException.
            If ZoomControl.SetRangeYzoomStepUp(0.25F) Then

                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If
        End Sub
#End Region

    End Class
End Namespace
