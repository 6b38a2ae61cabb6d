' Supplies a DataGridView button column whose cells can be turned off one by one. The column sets
' DataGridViewButtonCellEx as its template, so each new cell it creates is of that type. A
' disabled cell stores Nothing as its value and is painted without the button face.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
#Region "Imports"
#End Region
    Public Class DataGridViewButtonColumnEx
        Inherits DataGridViewButtonColumn

        Public Sub New()
            CellTemplate = New DataGridViewButtonCellEx()
        End Sub
    End Class
    Public Class DataGridViewButtonCellEx
        Inherits DataGridViewButtonCell
        Implements IDataGridViewCellEnabled

#Region " Fields "
        Private _vEnabled As Boolean = True
#End Region

#Region " Methods "
        ''' <summary>
        ''' While disabled, any value written is replaced with Nothing. Turning Enabled back on does
        ''' not bring back the earlier value.
        ''' </summary>
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            If Enabled Then
                Return MyBase.SetValue(rowIndex, value)
            Else
                Return MyBase.SetValue(rowIndex, Nothing)
            End If
        End Function
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            ' While disabled, the incoming paintParts is replaced. Only the background, border
            ' and error icon are drawn; the button face, text and focus are not.
            If Not Enabled Then
                paintParts = DataGridViewPaintParts.Background Or _
                     DataGridViewPaintParts.Border Or _
                     DataGridViewPaintParts.ErrorIcon
            End If
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        End Sub

        ''' <summary>
        ''' The grid builds new cells by cloning, and the base clone starts with Enabled at its
        ''' default True. Copying the flag keeps a disabled cell disabled in its copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim c As DataGridViewButtonCellEx = CType(MyBase.Clone, DataGridViewButtonCellEx)
            c.Enabled = Me.Enabled
            Return c
        End Function

#End Region

#Region " Properties "
        ''' <summary>
        ''' Setting Enabled neither repaints the cell nor changes its stored value. The new state
        ''' takes effect on the next SetValue or Paint.
        ''' </summary>
        Public Property Enabled() As Boolean Implements IDataGridViewCellEnabled.Enabled
            Get
                Return _vEnabled
            End Get
            Set(ByVal value As Boolean)
                _vEnabled = value
            End Set
        End Property
#End Region


    End Class

End Namespace
