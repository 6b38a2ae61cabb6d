' Zoom - menu item, derived from the Zoom + item, whose constructors it calls. It replaces the
' image, the shortcut, the caption and the translation key. Its enable check runs the inherited
' chain first, and its action asks the zoom control to zoom out with 0.1.
Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemZoomOut
        Inherits ToolMenuItemCarSystemZoomIn

#Region "Constructor"

        ''' <summary>
        ''' Necessary for Designer useability (don`t delete)
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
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
                Return My.Resources.Resources.ZoomOut_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' Keys.Subtract is the numeric keypad minus key, so the shortcut is Ctrl with
                ' keypad -.
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.Subtract, System.Windows.Forms.Keys)
            End Get

        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Zoom -"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomOut
            End Get
        End Property

        ''' <summary>
        ''' MyBase here is Zoom +, whose check lets Zoom - pass without ZoomInPossible; this item
        ''' is enabled only when ZoomOutPossible is True.
        ''' </summary>
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                If Not MyBase.FunctionEnabled Then Return False
                Return ZoomControl.ZoomOutPossible
            End Get
        End Property
#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()

            ' Mirrors Zoom +: SetZoomOut receives 0.1, and the control is cast to
            ' ICarSystemControl and refreshed only when the call returns True. A False result
            ' leaves the display untouched. The cast throws InvalidCastException if the zoom
            ' control does not implement that interface.
            If ZoomControl.SetZoomOut(0.1F) Then

                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If

        End Sub
#End Region
    End Class
End Namespace
