' Two grid cells show and edit the lower and upper ends of a channel's Y range, one bound per
' cell. After SetOsiChannel binds a viewer and a channel, GetValue reads the rounded bound from
' the channel. SetValue builds a new range that keeps the other bound, passes it through the
' viewer, and then calls the shared SetState to move grid focus and redraw. Until a channel is
' bound, both cells behave as plain text cells.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Public Class FromDataGridViewTextBoxCell
    Inherits System.Windows.Forms.DataGridViewTextBoxCell

    Dim _OsiChannel As IOsiChannel
    Dim _viewer As IOsiControl
    Public Sub New()

    End Sub

    Public Sub SetOsiChannel(ByVal viewer As IOsiControl, ByVal osiChannel As IOsiChannel)
        _viewer = viewer
        _OsiChannel = osiChannel
    End Sub


    ''' <summary>
    ''' Clearing the channel makes GetValue and SetValue fall back to base behaviour, while the
    ''' viewer reference stays set.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _OsiChannel = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        If _OsiChannel Is Nothing = False Then

            ' Unless all channels share scaling, the override is cleared just for this read, so
            ' the channel's own range is shown; the saved flag is put back afterwards.
            Dim OldState As Boolean = _OsiChannel.RangeYoverrided
            If _viewer.SameScalingForAllChannelsEnabled = True Then
                'Nothing to do
            Else
                _OsiChannel.SetRangeYoverrided(False)
            End If
            ' The bound is rounded to a whole number, so a minimum of 3.6 shows as 4.
            GetValue = Math.Round(_OsiChannel.RangeY.Min, 0)
            _OsiChannel.SetRangeYoverrided(OldState)

        Else
            Return MyBase.GetValue(rowIndex)
        End If

    End Function


    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If _OsiChannel Is Nothing = False Then
            ' Only the minimum comes from the edit; the channel's current maximum is kept.
            Dim RangeY As RangeF = New RangeF(CDbl(value), _OsiChannel.RangeY.Max)

            Try
                ' The channel is selected before SetRangeY so the range applies to it; any
                ' exception goes to the channel's HandleException, and the base value is stored
                ' anyway.
                _viewer.SelectChannel(_OsiChannel)
                _viewer.SetRangeY(RangeY, _OsiChannel.Unique)
                _viewer.Refresh()
            Catch e As Exception
                _OsiChannel.HandleException(Me, e)
            End Try

            ToDataGridViewTextBoxCell.SetState(Me, True)
        End If

        ' The base cell stores the typed value whether or not a channel is bound.
        Return MyBase.SetValue(rowIndex, value)
    End Function

End Class


Public Class ToDataGridViewTextBoxCell
    Inherits System.Windows.Forms.DataGridViewTextBoxCell

    Dim _OsiChannel As IOsiChannel
    Dim _Viewer As IOsiControl
    Public Sub New()

    End Sub

    Public Sub SetOsiChannel(ByVal viewer As IOsiControl, ByVal osiChannel As IOsiChannel)
        _Viewer = viewer
        _OsiChannel = osiChannel

    End Sub


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _OsiChannel = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        If _OsiChannel Is Nothing = False Then
            Dim OldState As Boolean = _OsiChannel.RangeYoverrided
            If _Viewer.SameScalingForAllChannelsEnabled = True Then
                'Nothing to do
            Else
                _OsiChannel.SetRangeYoverrided(False)
            End If
            GetValue = Math.Round(_OsiChannel.RangeY.Max, 0)
            _OsiChannel.SetRangeYoverrided(OldState)

        Else
            Return MyBase.GetValue(rowIndex)
        End If

    End Function

    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If _OsiChannel Is Nothing = False Then
            ' Only the maximum comes from the edit; the current minimum is kept.
            Dim RangeY As RangeF = New RangeF(_OsiChannel.RangeY.Min, CDbl(value))

            Try
                _Viewer.SelectChannel(_OsiChannel)
                _Viewer.SetRangeY(RangeY, _OsiChannel.Unique)
                _Viewer.Refresh()
            Catch e As Exception
                _OsiChannel.HandleException(Me, e)
            End Try

            SetState(Me, True)
        End If

        Return MyBase.SetValue(rowIndex, value)
    End Function

    ''' <summary>
    ''' A null cell or one outside a grid is ignored.
    ''' </summary>
    Friend Shared Sub SetState(ByVal cell As System.Windows.Forms.DataGridViewTextBoxCell, ByVal refreshDgv As Boolean)

        If cell Is Nothing Then Exit Sub
        If cell.DataGridView Is Nothing Then Exit Sub

        ' A cell on the grid's last row becomes the current cell, and a
        ' DaldatorPointStreamTrendViewerDGV grid also redraws its viewer.
        If cell.RowIndex = cell.DataGridView.RowCount - 1 Then
            cell.DataGridView.CurrentCell = cell 'prevents setting the underline indicator. Cell will not be set to edit mode.

            If TypeOf (cell.DataGridView) Is DaldatorPointStreamTrendViewerDGV Then
                If TryCast(cell.DataGridView, DaldatorPointStreamTrendViewerDGV).Viewer Is Nothing = False Then
                    TryCast(cell.DataGridView, DaldatorPointStreamTrendViewerDGV).Viewer.Refresh()
                End If
            End If

        Else
            ' Any other row leaves the cell in the grid's Tag, replacing whatever cell was there
            ' before.
            cell.DataGridView.Tag = cell
        End If

        If refreshDgv = True Then
            cell.DataGridView.Refresh()
        End If

    End Sub

End Class
