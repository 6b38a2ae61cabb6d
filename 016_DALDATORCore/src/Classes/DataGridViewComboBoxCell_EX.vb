' Extends the grid's combo box column so that its cells carry an Enabled flag, exposed through
' IDataGridViewCellEnabled. The column installs the extended cell as its CellTemplate, and the
' grid builds each new cell of the column by cloning that template, so the flag has to survive
' Clone to reach the rows. The flag lives in a private field that starts True. SetValue,
' GetFormattedValue and Paint just forward to the base class, so the flag by itself changes
' neither the stored value nor the drawing.
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes

    <DebuggerNonUserCode()> _
    Public Class DataGridViewComboBoxColumnEx
        Inherits DataGridViewComboBoxColumn

        Public Sub New()
            ' Without this template the column would create plain combo box cells that lack the
            ' Enabled flag.
            Me.CellTemplate = New DataGridViewComboBoxCellEx()
        End Sub


    End Class


    '_________________________________________________


    <DebuggerNonUserCode()> _
    Public Class DataGridViewComboBoxCellEx
        Inherits DataGridViewComboBoxCell
        Implements IDataGridViewCellEnabled

        Public Overrides Function Clone() As Object
            ' The base Clone copies the base cell state but knows nothing of the private flag, so
            ' the flag is copied by hand; otherwise every clone would fall back to True.
            Dim vDataGridViewComboBoxCell As DataGridViewComboBoxCellEx = DirectCast(MyBase.Clone(), DataGridViewComboBoxCellEx)
            vDataGridViewComboBoxCell.Enabled = Me.Enabled

            Return vDataGridViewComboBoxCell
        End Function

        Private _vEnabled As Boolean = True
        ''' <summary>
        ''' Determines whether this Cell is enabled.
        ''' </summary>
        Public Property Enabled() As Boolean Implements IDataGridViewCellEnabled.Enabled
            Get
                Return Me._vEnabled
            End Get
            Set(ByVal value As Boolean)
                Me._vEnabled = value
            End Set
        End Property


        Protected Overloads Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean

            Return MyBase.SetValue(rowIndex, value)

        End Function


        Protected Overloads Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, valueTypeConverter As System.ComponentModel.TypeConverter, formattedValueTypeConverter As System.ComponentModel.TypeConverter, context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object

            Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)

        End Function

        Protected Overloads Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, _
                                       elementState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, _
                                       errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)

            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, _
                         elementState, value, formattedValue, errorText, cellStyle, _
                         advancedBorderStyle, paintParts)
        End Sub


    End Class
End Namespace
