' Button column whose new cells are DataGridViewButtonCellEx, set through its cell template.
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class DataGridViewButtonColumnEx : Inherits DataGridViewButtonColumn

#Region " Ctor/Dtor "

        Public Sub New()
            Me.CellTemplate = New DataGridViewButtonCellEx()
        End Sub

#End Region

    End Class
End Namespace
