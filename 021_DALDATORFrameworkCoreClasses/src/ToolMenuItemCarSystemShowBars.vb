' Menu toggle that shows or hides bars in an online viewer. It is offered only when an online
' viewer exists, and it is enabled only while the OSI control has channels. Its check mirrors the
' online viewer's bar flag. Running it flips that flag and repaints the OSI control.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemShowBars
        Inherits ToolMenuItemCarSystemcore

        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
            ' Nothing is passed as the second base argument. Availability rests only on an online
            ' viewer being present.
            MyBase.New(explorer, Nothing)
        End Sub
        Public Sub New(ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(viewer, Nothing)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.Bar_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.D
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Show bars"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.ShowBars
            End Get
        End Property


        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                Return OnlineViewer IsNot Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                Return OsiControl.OsiChannels.Count > 0
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                Return OnlineViewer.ShowBars
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            ' SetShowBars returns whether the change was applied. Only then is the control
            ' refreshed, so a rejected change causes no repaint.
            If OnlineViewer.SetShowBars(Not OnlineViewer.ShowBars) Then
                OsiControl.Refresh()
            End If
        End Sub

#End Region

#End Region

    End Class

End Namespace
