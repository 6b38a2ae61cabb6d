Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes
    <ToolboxBitmap(GetType(System.Windows.Forms.ListView))> Public Class ListViewEx
        Inherits ListView
        Sub New()
            MyBase.New()
            DoubleBuffered = True
        End Sub
    End Class

    Public Class ParamEventArgs
        Inherits System.EventArgs

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Namespace
