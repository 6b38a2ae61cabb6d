' A list view that turns on double buffering when it is built, so redraws are painted off-screen
' first.
Namespace Classes

    <Global.System.Drawing.ToolboxBitmapAttribute(GetType(ListView))> _
    Public Class ListViewEx
        Inherits ListView

#Region "Constructor"

        Public Sub New()
            DoubleBuffered = True
        End Sub

#End Region 'Constructor

    End Class

End Namespace
