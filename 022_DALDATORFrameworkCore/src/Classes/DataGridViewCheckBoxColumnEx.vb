' Supplies a DataGridView check box column whose cells can be disabled one by one. The column sets
' DataGridViewCheckBoxCellEx as its template. A disabled cell stores FalseValue whatever value
' SetValue receives. It is drawn by hand as a greyed, unchecked box on the style's back colour,
' while an enabled cell behaves like the base cell.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
#Region "Imports 	"
#End Region


#Region "Classes"
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class DataGridViewCheckBoxColumnEx


        Inherits DataGridViewCheckBoxColumn

        Public Sub New()
            CellTemplate = New DataGridViewCheckBoxCellEx()
        End Sub

    End Class

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class DataGridViewCheckBoxCellEx
        Inherits DataGridViewCheckBoxCell
        Implements IDataGridViewCellEnabled

#Region " Fields "
        Private _vEnabled As Boolean = True
#End Region

#Region " Methods "
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As System.Object) As Boolean
            If Me.Enabled Then
                Return MyBase.SetValue(rowIndex, value)
            Else
                ' Writing while disabled always stores FalseValue, so the cell reads back as
                ' unchecked until it is enabled and written again.
                Return MyBase.SetValue(rowIndex, Me.FalseValue)
            End If
        End Function

        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

            If Me.Enabled Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Else

                ' Disabled painting fills the whole cell with BackColor, draws the border and then
                ' the check box. Selection colours, focus and the error icon are not drawn.
                Dim b As New SolidBrush(cellStyle.BackColor)
                graphics.FillRectangle(b, cellBounds)
                b.Dispose()

                Me.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

                Dim r As Rectangle = cellBounds

                Dim offset As Rectangle = Me.BorderWidths(advancedBorderStyle)
                r.X += offset.X
                r.Y += offset.Y
                r.Height -= offset.Height
                r.Width -= offset.Width


                ' The box is placed 7 pixels left of and above the cell's midpoint. For example, X
                ' 100 and Width 40 give 100 + 20 - 7 = 113. The division by 2 yields a Double,
                ' which is converted back to Integer for Point.
                Dim ptCheckBox As New Point((cellBounds.X + cellBounds.Width / 2) - 7, (cellBounds.Y + cellBounds.Height / 2) - 7)
                CheckBoxRenderer.DrawCheckBox(graphics, ptCheckBox, Windows.Forms.VisualStyles.CheckBoxState.UncheckedDisabled)
            End If
        End Sub
        ''' <summary>
        ''' Enabled is copied so that clones made by the grid keep the disabled state instead of
        ''' falling back to True.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim c As DataGridViewCheckBoxCellEx = CType(MyBase.Clone, DataGridViewCheckBoxCellEx)
            c.Enabled = Me.Enabled
            Return c
        End Function

#End Region

#Region " Properties "
        ''' <summary>
        ''' Setting Enabled neither repaints the cell nor resets its stored value. The change shows
        ''' on the next Paint or SetValue.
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

#End Region
End Namespace
