' Menu command for vertical zoom on the zoom control supplied by the zoom base. The check mark
' mirrors the control's vertical zoom flag. Running it calls the control's parameterless setter
' for vertical zoom and repaints only when that setter returns True.
Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemZoomY
        Inherits Classes.ToolMenuItemCarSystemZoomcore

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal carSystem As INTERFACEs.ICarSystem)
            MyBase.New(carSystem)
        End Sub
        Public Sub New(ByVal explorer As INTERFACEs.IPointStreamViewerExplorer)
            MyBase.New(explorer)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.ZoomH_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Y
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Zoom vertical"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.ZoomYEnabled
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return ZoomControl.ZoomYenabled
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            ' No value is passed, so the setter decides the resulting state. A False result skips
            ' the refresh.
            If ZoomControl.SetZoomYenabled Then ZoomControl.Refresh()
        End Sub

#End Region

#End Region

    End Class

End Namespace
