' Check box column that makes its cells DataGridViewCheckBoxCellEx by setting that type as its
' cell template.
Imports System
Imports System.Windows.Forms

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class DataGridViewCheckBoxColumnEx : Inherits DataGridViewCheckBoxColumn

#Region " Ctor/Dtor "

        Public Sub New()
            Me.CellTemplate = New DataGridViewCheckBoxCellEx()
        End Sub

#End Region

    End Class
End Namespace
