' Zoom + menu item. It is enabled when the shared zoom checks of ToolMenuItemCarSystemZoomcore
' pass and the zoom control reports ZoomInPossible. When run, it asks the control to zoom in with
' 0.1 and redraws only if that request returns True. ToolMenuItemCarSystemZoomOut derives from
' this class and replaces its settings and its action.
Namespace DALDATOR.Framework.Core.Classes
    Public Class ToolMenuItemCarSystemZoomIn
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
                Return My.Resources.Resources.ZoomIn_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' Keys.Add is the numeric keypad plus key, so the shortcut is Ctrl with keypad +.
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.Add, System.Windows.Forms.Keys)
            End Get

        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Zoom +"
            End Get
        End Property
        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomIn
            End Get
        End Property

        ''' <summary>
        ''' Needs the base checks and ZoomInPossible. Zoom - calls this through MyBase and gets
        ''' only the base checks here, then tests ZoomOutPossible itself.
        ''' </summary>
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                If Not MyBase.FunctionEnabled Then Return False
                If TypeOf Me Is ToolMenuItemCarSystemZoomOut Then Return True
                Return ZoomControl.ZoomInPossible
            End Get
        End Property
#End Region

#Region "Method"
        Public Overrides Sub FunctionMethod()
            ' The Boolean result of SetZoomIn decides whether Refresh runs; on False nothing is
            ' redrawn. The CType needs the zoom control to implement ICarSystemControl as well,
            ' otherwise it throws InvalidCastException.
            If ZoomControl.SetZoomIn(0.1F) Then
                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If
        End Sub
#End Region

    End Class
End Namespace
