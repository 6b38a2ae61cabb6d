' Menu toggle for the cursor display of a point stream viewer, offered whenever a viewer exists.
' When the viewer also implements the comment interface and has an active comment tool, the item
' is both disabled and shown unchecked. Otherwise it is enabled while the viewer has channels, and
' its check mirrors the viewer's cursor flag. Running it flips the flag and refreshes the viewer
' when the change is accepted.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes

Namespace DALDATOR.Framework.Core.Classes

    Public Class ToolMenuItemCarSystemShowCursors
        Inherits ToolMenuItemCarSystemcore

		Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal explorer As IPointStreamViewerExplorer)
            MyBase.New(explorer, Nothing)
        End Sub
        Public Sub New(ByVal viewer As IPointStreamViewerOffline)
            MyBase.New(viewer, Nothing)
        End Sub
		
#Region " Declarations "

#Region " Properties "

        Public Overrides ReadOnly Property ItemImage() As System.Drawing.Bitmap
            Get
                Return My.Resources.cursors_16
            End Get
        End Property
        Public Overrides ReadOnly Property ItemShortCutKeys() As System.Windows.Forms.Keys
            Get
                Return Keys.Control Or Keys.Alt Or Keys.C
            End Get
        End Property
        Public Overrides ReadOnly Property ItemText() As String
            Get
                Return "Show cursor"
            End Get
        End Property

        Public Overrides ReadOnly Property ItemTranslate() As Core.Enums.Translate
            Get
                Return Enums.Translate.ShowCursor
            End Get
        End Property

        Public Overrides ReadOnly Property Supported() As Boolean
            Get
                Return Viewer IsNot Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionEnabled() As Boolean
            Get
                ' An ActiveTool of 0 or more disables the item. A value of -1 falls through to the
                ' channel count, for example 3 channels enables it and 0 disables it.
                If TypeOf Viewer Is IPointStreamViewerComment AndAlso _
                    DirectCast(Viewer, IPointStreamViewerComment).ActiveTool > -1 Then Return False
                Return Viewer.OsiChannelCount > 0
            End Get
        End Property
        Public Overrides ReadOnly Property FunctionChecked() As Boolean
            Get
                ' Entry can be shown in TotalView
                If TypeOf Viewer Is IPointStreamViewerComment AndAlso _
                    DirectCast(Viewer, IPointStreamViewerComment).ActiveTool > -1 Then Return False
                Return Viewer.ShowCursors
            End Get
        End Property
        Public Overrides Sub FunctionMethod()
            ' Refresh runs only when SetShowCursors returns True, so a change that is not accepted
            ' leaves the display untouched.
            If Viewer.SetShowCursors(Not Viewer.ShowCursors) Then
                Viewer.Refresh()
            End If
        End Sub

#End Region

#End Region

    End Class

End Namespace
