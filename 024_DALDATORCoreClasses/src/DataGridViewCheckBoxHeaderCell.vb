' Draws a check box inside a column header and toggles it when a click lands inside the box. The
' box position is recorded during Paint relative to the cell, because OnMouseClick receives
' cell-relative coordinates. Every state change made through CheckState, the click included,
' raises _CheckBoxClicked after the new state is stored and rolls back if a handler cancels.
' RefreshCheckState recomputes the state from the column's cells without raising the event, and
' CheckUncheckEntireColumn writes one value to the cells; the cell itself calls neither.
Imports System.Windows.Forms.VisualStyles
Imports DALDATOR.Core.EventArgs

''' <summary>
''' Column header cell with a check box that checks or unchecks the whole column. Clicking the box,
''' or setting CheckState, raises _CheckBoxClicked; a handler that cancels keeps the old state.
''' </summary>
Public Class DataGridViewCheckBoxHeaderCell
    Inherits DataGridViewColumnHeaderCell

    Public Event _CheckBoxClicked(ByVal sender As Object, ByVal e As DataGridViewCheckBoxHeaderCellEventArgs)

    ''' <summary>
    ''' The state that is drawn; RefreshCheckState writes it directly to bypass the event.
    ''' </summary>
    Private _checkState As CheckState = CheckState.Unchecked
    Private _checkBoxAlignment As HorizontalAlignment = HorizontalAlignment.Left
    ''' <summary>
    ''' Empty until the first paint, so clicks before then never toggle the box.
    ''' </summary>
    Private _checkBoxBounds As Rectangle

    Public Property CheckBoxAlignment() As HorizontalAlignment
        Get
            Return _checkBoxAlignment
        End Get
        Set(ByVal value As HorizontalAlignment)
            _checkBoxAlignment = value
            invalidateHeader()
        End Set
    End Property

    Public Property CheckState() As CheckState
        Get
            Return _checkState
        End Get
        Set(ByVal value As CheckState)
            ' Assigning the current state raises nothing.
            If value = _checkState Then Return
            Dim previous As CheckState = _checkState
            _checkState = value
            ' The argument is True only for Checked, so Indeterminate reaches handlers as False;
            ' handlers that read CheckState already see the new value.
            Dim e As New DataGridViewCheckBoxHeaderCellEventArgs(value = CheckState.Checked)
            RaiseEvent _CheckBoxClicked(Me, e)
            If e.Cancel Then _checkState = previous
            invalidateHeader()
        End Set
    End Property

    ''' <summary>
    ''' Sets the value of every cell of this column.
    ''' </summary>
    Public Sub CheckUncheckEntireColumn(ByVal checked As Boolean)
        If DataGridView Is Nothing OrElse ColumnIndex < 0 Then Return
        DataGridView.EndEdit()
        For Each row As DataGridViewRow In DataGridView.Rows
            ' The new-row placeholder is skipped, so it is neither written nor counted.
            If row.IsNewRow Then Continue For
            row.Cells(ColumnIndex).Value = checked
        Next
    End Sub

    ''' <summary>
    ''' Shows Checked, Unchecked or Indeterminate from the cells' values (an edited cell counts with
    ''' its edited value), without raising _CheckBoxClicked.
    ''' </summary>
    Public Sub RefreshCheckState()
        If DataGridView Is Nothing OrElse ColumnIndex < 0 Then Return
        Dim total As Integer, checkedCount As Integer
        For Each row As DataGridViewRow In DataGridView.Rows
            If row.IsNewRow Then Continue For
            total += 1
            Dim value As Object = row.Cells(ColumnIndex).EditedFormattedValue
            ' Null and DBNull count as unchecked.
            If value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CBool(value) Then checkedCount += 1
        Next
        ' No rows, or none checked, gives Unchecked; for example, 2 of 5 checked gives
        ' Indeterminate and 5 of 5 gives Checked.
        If checkedCount = 0 Then
            _checkState = CheckState.Unchecked
        ElseIf checkedCount = total Then
            _checkState = CheckState.Checked
        Else
            _checkState = CheckState.Indeterminate
        End If
        invalidateHeader()
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal dataGridViewElementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim size As Size = CheckBoxRenderer.GetGlyphSize(graphics, CheckBoxState.UncheckedNormal)
        Dim x As Integer
        Select Case _checkBoxAlignment
            ' Left and Right alignment keep 3 pixels from the edge; Center splits the spare width
            ' evenly.
            Case HorizontalAlignment.Right : x = cellBounds.Right - size.Width - 3
            Case HorizontalAlignment.Center : x = cellBounds.X + (cellBounds.Width - size.Width) \ 2
            Case Else : x = cellBounds.X + 3
        End Select
        Dim location As New Point(x, cellBounds.Y + (cellBounds.Height - size.Height) \ 2)
        ' Stored relative to the cell's top-left corner, the same frame as the location
        ' OnMouseClick receives.
        _checkBoxBounds = New Rectangle(location.X - cellBounds.X, location.Y - cellBounds.Y, size.Width, size.Height)
        Dim state As CheckBoxState = CheckBoxState.UncheckedNormal
        If _checkState = CheckState.Checked Then state = CheckBoxState.CheckedNormal
        If _checkState = CheckState.Indeterminate Then state = CheckBoxState.MixedNormal
        CheckBoxRenderer.DrawCheckBox(graphics, location, state)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        If _checkBoxBounds.Contains(e.Location) Then
            ' A click on an Unchecked or Indeterminate box checks it; only a Checked box is
            ' unchecked.
            CheckState = If(_checkState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
        End If
        MyBase.OnMouseClick(e)
    End Sub

    Private Sub invalidateHeader()
        ' Nothing is repainted until the header belongs to a grid column.
        If DataGridView IsNot Nothing AndAlso ColumnIndex >= 0 Then DataGridView.InvalidateCell(Me)
    End Sub

End Class
