' Menu item that steps the X zoom range backward. It is enabled when the shared zoom checks pass
' and RangeXzoomStepBackwordPossible is True. When run, it calls SetRangeXzoomStepBackword with
' 0.25 and redraws only on a True result. The step forward, step up and step down items follow the
' same pattern and differ only in the range, the direction and their settings.
Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemZoomStepbackward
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
                Return My.Resources.Resources.Backward_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' The members combine to 1 + 4 + 32 = 37 (LButton, MButton, Space), which is the
                ' value of Keys.Left, so the shortcut is Ctrl with the left arrow key.
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.LButton _
                             Or System.Windows.Forms.Keys.MButton _
                             Or System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys)
            End Get

        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Vertical step backward"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomStepbackward
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' The base returns False for an offline viewer with no channels. Otherwise the
                ' zoom control alone decides.
                If Not MyBase.FunctionEnabled Then Return False
                Return ZoomControl.RangeXzoomStepBackwordPossible

            End Get
        End Property

#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()

            ' All four step items pass 0.25, while the zoom + and zoom - items pass 0.1. Refresh
            ' runs only when the call returns True, and the cast requires the zoom control to
            ' implement ICarSystemControl.
            If ZoomControl.SetRangeXzoomStepBackword(0.25F) Then

                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If
        End Sub
#End Region
    End Class
End Namespace
