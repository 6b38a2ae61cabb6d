' A menu item that disables zooming, taking its image, Ctrl+Shift+Z shortcut, text and translation
' key from fixed values and reading its checked state live from ZoomControl.
Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' Turns zooming off. It shows checked while zoom is disabled.
    ''' </summary>
    Public Class ToolMenuItemCarSystemZoomOff
        Inherits ToolMenuItemCarSystemZoomcore
#Region "Constructor"

        ''' <summary>
        ''' Necessary for Designer useability (don`t delete)
        ''' </summary>
        ''' 
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Both overloads, like the parameterless one, pass their argument unchanged to the
        ''' matching base constructor; this class holds no fields of its own.
        ''' </summary>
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
                Return My.Resources.Resources.ZoomX_16
            End Get
        End Property

        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                ' Ctrl+Shift+Z.
                Return CType(System.Windows.Forms.Keys.Control _
                             Or System.Windows.Forms.Keys.Shift _
                             Or System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys)
            End Get

        End Property

        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Zoom off"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Enums.Translate
            Get
                Return Enums.Translate.ToolMenuItemCarSystemZoomOff
            End Get
        End Property

        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                ' The state is read from ZoomControl on every access rather than stored, so the
                ' check mark follows ZoomEnabled; with zoom enabled this returns False.
                Return Not ZoomControl.ZoomEnabled
            End Get

        End Property
#End Region

#Region "Method"
        ''' <summary>
        ''' Refresh runs only when SetZoomEnabled reports True. A False result leaves the view as it
        ''' is.
        ''' </summary>
        Public Overrides Sub FunctionMethod()

            ' Passing False asks the control to disable zooming.
            If ZoomControl.SetZoomEnabled(False) Then

                ' CType here throws InvalidCastException if ZoomControl does not implement
                ' ICarSystemControl, so the refresh relies on that interface being present.
                CType(ZoomControl, INTERFACEs.ICarSystemControl).Refresh()
                Return
            End If
        End Sub
#End Region
    End Class
End Namespace
