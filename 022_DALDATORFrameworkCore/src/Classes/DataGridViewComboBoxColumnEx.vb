' A combo-box grid column that builds its cells from a DataGridViewComboBoxCellEx template set at
' construction.
Imports System.Windows.Forms

Namespace Classes
<System.Diagnostics.DebuggerNonUserCodeAttribute()>
Public Class DataGridViewComboBoxColumnEx
    Inherits DataGridViewComboBoxColumn

    Sub New()
        MyBase.New()
        Me.CellTemplate = New DataGridViewComboBoxCellEx()
    End Sub

End Class
End Namespace
