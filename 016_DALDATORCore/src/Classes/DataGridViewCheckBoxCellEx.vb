' A DataGridView check box cell with an Enabled switch. When the cell is disabled, writes store
' FalseValue instead of the given value. Painting also skips the normal glyph and draws an
' unchecked, disabled check box centred on the cell, over the cell's back colour and border. Clone
' copies the flag, so cells made from the template keep it.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Class DataGridViewCheckBoxCellEx : Inherits DataGridViewCheckBoxCell
        Implements IDataGridViewCellEnabled

#Region " Private Member "

        Private _vEnabled As Boolean = True

#End Region

#Region " Method Overriden "

        ''' <summary>
        ''' Forcing FalseValue makes a disabled cell read as unchecked, which matches what Paint
        ''' draws.
        ''' </summary>
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            If Me.Enabled Then
                Return MyBase.SetValue(rowIndex, value)
            Else
                Return MyBase.SetValue(rowIndex, Me.FalseValue)
            End If
        End Function

        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, _
                                      ByVal clipBounds As System.Drawing.Rectangle, _
                                      ByVal cellBounds As System.Drawing.Rectangle, _
                                      ByVal rowIndex As Integer, _
                                      ByVal elementState As System.Windows.Forms.DataGridViewElementStates, _
                                      ByVal value As Object, _
                                      ByVal formattedValue As Object, _
                                      ByVal errorText As String, _
                                      ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
                                      ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, _
                                      ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            If Me.Enabled Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Else
                ' The background is filled by hand because the base painter is bypassed here; the
                ' brush is disposed right after use.
                Dim loBackColorBrush As SolidBrush = New SolidBrush(cellStyle.BackColor)
                graphics.FillRectangle(loBackColorBrush, cellBounds)
                loBackColorBrush.Dispose()

                PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)

                Dim loPaintBounds As Rectangle = cellBounds
                Dim loBorderWidths As Rectangle = BorderWidths(advancedBorderStyle)
                loPaintBounds.X += loBorderWidths.X
                loPaintBounds.Y += loBorderWidths.Y
                loPaintBounds.Height -= loBorderWidths.Height
                loPaintBounds.Width -= loBorderWidths.Width

                ' Centres the glyph. For a cell at X 100 that is 40 wide, X is 100 + 20 - 7 = 113.
                ' The division yields a Double that is converted back to Integer, so a width of 41
                ' gives 113.5, which rounds to 114.
                Dim loPoint As Point = New Point(cellBounds.X + cellBounds.Width / 2 - 7, _
                                            cellBounds.Y + cellBounds.Height / 2 - 7)

                ' The check box is always drawn unchecked, whatever value the cell holds.
                CheckBoxRenderer.DrawCheckBox(graphics, loPoint, CheckBoxState.UncheckedDisabled)

            End If
        End Sub

        ''' <summary>
        ''' The grid clones the column's template to create new cells, and the base Clone ignores
        ''' Enabled, so the flag is set on the copy here.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim CheckBoxCellEx As DataGridViewCheckBoxCellEx = _
                CType(MyBase.Clone, DataGridViewCheckBoxCellEx)
            CheckBoxCellEx.Enabled = Me.Enabled
            Return CheckBoxCellEx
        End Function

#End Region

#Region " Property_Public "

        Property Enabled() As Boolean Implements IDataGridViewCellEnabled.Enabled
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
