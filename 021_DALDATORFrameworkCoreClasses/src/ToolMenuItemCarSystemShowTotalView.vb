' Menu command that returns a zoomed view to the total view. The zoom base supplies the zoom
' control from the car system or explorer passed in. The item is enabled only when the base allows
' it, a zoom control exists and that control is currently zoomed. Running it asks for the total
' clip and repaints only if that call returns True.
Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemShowTotalView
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
                Return My.Resources.TotalView_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.T
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Total view"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.ShowTotalView
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' The base check comes first, so a false base result disables the item whatever
                ' the zoom state is.
                If Not MyBase.FunctionEnabled Then Return False
                If ZoomControl IsNot Nothing Then
                    Return ZoomControl.Zoomed
                End If
                ' Without a zoom control there is nothing to reset, so the item stays disabled.
                Return False
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            If ZoomControl.ShowTotalClip Then ZoomControl.Refresh()
        End Sub

#End Region

#End Region

    End Class

End Namespace
