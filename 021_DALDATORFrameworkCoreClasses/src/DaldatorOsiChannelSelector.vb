' A drop-down that lists the channels one side of an attached osi control exposes, draws each in
' its pen colour, and keeps its selection and the control's selected channel in step both ways.
' SetOsiControl stores the control and side, then calls SetState, which rebuilds the items and
' restores the selection. Control events (pens, child controls, unique state, Y range text,
' visibility, selection) feed back into SetState. A pick in the list goes to the control through
' SelectChannel or SetSameScalingForAllChannelsEnabled. The _IsBusy_SetState flag, and unhooking
' SelectedIndexChanged during rebuilds, keep the rebuild's own changes from being echoed back to
' the control.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Drawing.ToolboxBitmap(GetType(ComboBox))> Public Class DaldatorOsiChannelSelector

    Inherits ComboBox

    ''' <summary>
    ''' WithEvents, so every Handles clause below moves to the new control whenever SetOsiControl
    ''' assigns this field.
    ''' </summary>
    Friend WithEvents _osiControl As ImpacosiControl
    ''' <summary>
    ''' The side whose channels are listed. It is set only by SetOsiControl and defaults to Unique.
    ''' </summary>
    Private _Unique As UniqueState
    ''' <summary>
    ''' True only while SetState runs. Handlers check it so that events raised by the rebuild
    ''' neither start another rebuild nor push a selection back.
    ''' </summary>
    Private _IsBusy_SetState As Boolean

    Public Sub New()
        MyBase.New()
        ' DropDownList means the user can only pick listed channels and can never type text.
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Public Overrides Function ToString() As String
        Return DirectCast(Me, ICarSystem).RangeYtext
    End Function
    ''' <summary>
    ''' A pen or pen-colour change alters how items are drawn, so the list is rebuilt.
    ''' </summary>
    Private Sub _osiControl__PenChanged(ByVal sender As Object, ByVal e As EventArgs.OsiChannelEventArgs) Handles _osiControl._PenChanged, _osiControl._PenColorChanged
        SetState()
    End Sub
    Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _osiControl.ControlAdded
        SetState()
    End Sub
    Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, ByVal e As EventArgs.OsiChannelEventArgs) Handles _osiControl._UniqueChanged
        ' Left, Right and any other state rebuild. A list in Unique mode ignores this event.
        Select Case Unique
            Case UniqueState.Left, UniqueState.Right
                SetState()
            Case UniqueState.Unique
            Case Else
                SetState()
        End Select

    End Sub
    Private Sub _OsiControl__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osiControl._SameScalingForAllChannelsEnabledChanged
        ' Only the Unique-mode list shows the same-scaling entry as its selection, so only that
        ' list follows this toggle, and not while a rebuild is running.
        If Unique = UniqueState.Unique Then
            If Not _IsBusy_SetState Then
                SetState()
            End If
        End If
    End Sub
    Private Sub _osiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _osiControl.ControlRemoved
        SetState()
    End Sub
    Private Sub _OsiControl__RangeTextChanged(ByVal sender As Object, ByVal e As EventArgs.CarSystemEventArgs) Handles _osiControl._RangeTextChanged
        ' Only Y-axis range text triggers a rebuild; X changes are ignored.
        If e.Direction = Axis.Y Then SetState()
    End Sub

    Private Sub _osiControl__SelectedChannelChanged(ByVal sender As Object, ByVal e As EventArgs.SelectedChannelChangedEventArgs) Handles _osiControl._SelectedChannelChanged
        ' The empty branches act as filters. Nothing happens during a rebuild, for a null channel,
        ' or for another side's channel when this list shows Left or Right. A rebuild happens only
        ' when the list's item differs from the control's selection for this side.
        If _IsBusy_SetState Then
        ElseIf e.Channel Is Nothing Then
        ElseIf (Unique = UniqueState.Left OrElse Unique = UniqueState.Right) AndAlso e.Channel.Unique <> Unique Then
        ElseIf (Me.SelectedItem IsNot _osiControl.SelectedChannel(Unique)) Then
            SetState()
            ' Unhooked so that setting SelectedItem is not reported back to the control as a new
            ' pick.
            RemoveHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
            Me.SelectedItem = _osiControl.SelectedChannel
            AddHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
        End If
    End Sub
    Private Sub _osiControl__ChannelVisibleChanged(ByVal sender As Object, ByVal e As EventArgs.OsiChannelEventArgs) Handles _osiControl._ChannelVisibleChanged
        ' Other sides' channels are ignored on a Left or Right list. A null channel still
        ' rebuilds.
        If _IsBusy_SetState Then
        ElseIf e.Channel IsNot Nothing AndAlso
            (Unique = UniqueState.Left OrElse Unique = UniqueState.Right) AndAlso
            e.Channel.Unique <> Unique Then
        Else
            SetState()
        End If
    End Sub

    ''' <summary>
    ''' Sends the user's pick to the control. It is ignored when there is no control, during a
    ''' rebuild, or when the item is not an IOsiChannel.
    ''' </summary>
    Private Sub DaldatorOsiChannelSelector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        If _osiControl Is Nothing Then
        ElseIf _IsBusy_SetState Then
        ElseIf TypeOf Me.SelectedItem Is IOsiChannel Then
            ' In Unique mode, picking the same-scaling entry turns shared scaling on. Any other
            ' entry turns it off and selects that channel. Other sides select the channel
            ' directly.
            If Unique = UniqueState.Unique Then
                _osiControl.SetSameScalingForAllChannelsEnabled(Me.SelectedItem Is _osiControl.SameScalingChannel(UniqueState.Unique))
                If Not _osiControl.SameScalingForAllChannelsEnabled Then _osiControl.SelectChannel(Me.SelectedItem)
            Else
                _osiControl.SelectChannel(Me.SelectedItem)
            End If
            ' Redraws the control so it shows the new selection at once.
            _osiControl.Refresh()
        End If
    End Sub
    Private Sub DaldatorOsiChannelSelector_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Me.DrawItem
        ' Index -1 comes with nothing to draw, so nothing is painted. Items that are not channels
        ' get only background and focus rectangle.
        If e.Index <> -1 Then
            e.DrawBackground()
            e.DrawFocusRectangle()

            Dim mText As String = Nothing
            If TypeOf Me.Items(e.Index) Is IOsiChannel Then
                Dim mChannel As IOsiChannel = Me.Items(e.Index)
                mText = mChannel.ToString
                Dim mColor = mChannel.Pen.Color
                ' Using disposes the brush after each item is drawn.
                Using mBrush As New SolidBrush(mColor)
                    e.Graphics.DrawString(mText, Font, mBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' Must be called before the list shows anything, since the control field is otherwise Nothing
    ''' and SetState does nothing.
    ''' </summary>
    Public Sub SetOsiControl(value As IOsiControl, Optional vUnique As UniqueState = UniqueState.Unique)
        _osiControl = value
        Me._Unique = vUnique
        SetState()
    End Sub

    ''' <summary>
    ''' Does nothing with no control and only clears items while the control is closing. Otherwise
    ''' it refills the list from the control's channels for this side and reselects the current
    ''' entry.
    ''' </summary>
    Friend Sub SetState()
        Try
            _IsBusy_SetState = True
            If _osiControl Is Nothing Then
            ElseIf _osiControl.IsClosing Then
                RemoveHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
                Me.Items.Clear()
                AddHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
            Else
                Dim mChannelCollection = _osiControl.OsiChannels(Unique)
                Dim mOSIChannelSelectorSelectedItem = Me.SelectedItem
                Dim mItem As IOsiChannel = Nothing
                Dim mSameScalingChannel As IOsiChannel
                Dim mSelectedChannel As IOsiChannel = Nothing

                ' Captured before Items.Clear, which drops the current selection.
                If Unique = UniqueState.Unique Then
                    If _osiControl.SameScalingForAllChannelsEnabled Then
                        mSameScalingChannel = _osiControl.SameScalingChannel(UniqueState.Unique)
                    Else
                        mSelectedChannel = _osiControl.SelectedChannel
                    End If
                End If

                ' Unhooked so that clearing and re-adding items does not fire a pick back to the
                ' control.
                RemoveHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
                Me.Items.Clear()
                Me.DropDownWidth = 200
                ' Owner drawing is needed for DrawItem to run and colour the text.
                Me.DrawMode = DrawMode.OwnerDrawFixed
                Try
                    ' Counts from 1 but reads index minus 1, so it covers 0 to Count-1. Null
                    ' entries are skipped, so there may be fewer items than channels.
                    For mChannelIndex = 1 To mChannelCollection.Count
                        mItem = mChannelCollection(mChannelIndex - 1)
                        If Not mItem Is Nothing Then
                            Me.Items.Add(mItem)
                        End If
                        mItem = Nothing
                    Next
                    ' The same-scaling entry is added only when there are at least two channels,
                    ' and only in Unique mode or for one side, whose entry SelectChannel takes.
                    ' For example, 3 channels give 4 items with the same-scaling entry at index 0,
                    ' while 1 channel gives 1 item.
                    If Me.Items.Count > 1 AndAlso (Unique = UniqueState.Unique OrElse Unique = UniqueState.UNIQUE_AFTER OrElse Unique = UniqueState.UNIQUE_BEFORE) Then Me.Items.Insert(0, _osiControl.SameScalingChannel(Unique))
                Catch ex As Exception
                    ' A failure leaves a partly filled list, but selection restore still runs.
                    HandleException(Me, ex)
                End Try

                ' Unhooked for this step so any selection event raised meanwhile does not reach
                ' the handler above.
                RemoveHandler _osiControl._SelectedChannelChanged, AddressOf _osiControl__SelectedChannelChanged
                Try
                    Dim mChannel As IOsiChannel

                    mChannel = _osiControl.SelectedChannel(Unique)
                    ' In Unique mode the entry chosen above is restored: the same-scaling entry
                    ' while shared scaling is on, else the selected channel.
                    If Unique = UniqueState.Unique Then mChannel = If(_osiControl.SameScalingForAllChannelsEnabled, mSameScalingChannel, mSelectedChannel)
                    ' A channel not in the list is not selected, so the selection stays empty
                    ' after the clear.
                    If mChannel IsNot Nothing AndAlso (Me.Items.Contains(mChannel)) Then
                        Me.SelectedItem = mChannel
                    End If
                    mChannel = Nothing
                Catch ex As Exception
                    HandleException(Me, ex)
                End Try
                AddHandler _osiControl._SelectedChannelChanged, AddressOf _osiControl__SelectedChannelChanged
                AddHandler Me.SelectedIndexChanged, AddressOf DaldatorOsiChannelSelector_SelectedIndexChanged
            End If
        Finally
            ' Finally clears the flag even when an exception escapes, so later events are not
            ' blocked for good.
            _IsBusy_SetState = False
        End Try
    End Sub

    Public ReadOnly Property OsiControl As IOsiControl
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return Me._osiControl
        End Get
    End Property

    Public ReadOnly Property Unique As UniqueState
        <System.Diagnostics.DebuggerNonUserCode()> _
        Get
            Return Me._Unique
        End Get
    End Property

End Class
End Namespace
