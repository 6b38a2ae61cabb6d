' Defines ParamEventArgs, an EventArgs subclass carrying no data; the ListViewEx block inside #If
' False is never compiled.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Classes
#If False Then ' ListViewEx is built from 016_DALDATORCore/src/Classes/ListViewEx.vb
    <ToolboxBitmap(GetType(System.Windows.Forms.ListView))> Public Class ListViewEx
        Inherits ListView
        Sub New()
            MyBase.New()
            DoubleBuffered = True
        End Sub
    End Class
#End If

    Public Class ParamEventArgs
        Inherits System.EventArgs

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Namespace
