' Menu command that switches area zoom on for both axes. Its check shows only when horizontal and
' vertical range zoom are both enabled, so zoom on a single axis leaves it unchecked. Running it
' always passes True, so it turns zoom on but never off. It refreshes only when the setter reports
' success.
Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemZoomOn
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
                Return My.Resources.ZoomAll_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Z
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Zoom area"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.ZoomEnabled
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                ' Both flags must hold. X enabled with Y disabled gives False.
                Return ZoomControl.RangeXzoomEnabled AndAlso ZoomControl.RangeYzoomEnabled
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            If ZoomControl.SetZoomEnabled(True) Then ZoomControl.Refresh()
        End Sub

#End Region

#End Region

    End Class

End Namespace
