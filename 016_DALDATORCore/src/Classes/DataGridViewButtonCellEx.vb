' A DataGridView button cell that can be switched off. While its Enabled flag is False, values
' written to it are dropped and only the background, border and error icon are painted.
' DataGridViewButtonColumnEx installs it as its cell template, and Clone carries the flag over to
' each copy made from that template.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class DataGridViewButtonCellEx : Inherits DataGridViewButtonCell
        Implements IDataGridViewCellEnabled

#Region " Private Member "

        ''' <summary>
        ''' Cells start out enabled.
        ''' </summary>
        Private _vEnabled As Boolean = True

#End Region

#Region " Method Overriden "

        ''' <summary>
        ''' While the cell is disabled, any value written to it is replaced with Nothing. A value
        ''' assigned during that time is lost and does not come back when the cell is enabled again.
        ''' </summary>
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            If Me.Enabled Then
                Return MyBase.SetValue(rowIndex, value)
            Else
                Return MyBase.SetValue(rowIndex, Nothing)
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

            ' While disabled, the incoming paintParts is replaced so only background,
            ' border and error icon are drawn. Button face, text, focus and selection are not.
            If Not Me.Enabled Then
                paintParts = DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.ErrorIcon
            End If
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        End Sub

        ''' <summary>
        ''' The grid creates new cells by cloning the column's template, and the base Clone copies
        ''' only base state, so Enabled has to be copied here explicitly.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim ButtonEx As DataGridViewButtonCellEx = _
                CType(MyBase.Clone, DataGridViewButtonCellEx)
            ButtonEx.Enabled = Me.Enabled
            Return ButtonEx
        End Function

#End Region

#Region " Property_Public "

        ''' <summary>
        ''' Setting the flag does not repaint the cell by itself; the new state appears on the next
        ''' paint.
        ''' </summary>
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
