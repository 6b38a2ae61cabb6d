' A drop-down list that mirrors the channels of an osi control and lets the user pick one.
' SetOsiControl attaches the control and a UniqueState filter, then SetState rebuilds the items
' from OsiChannels for that filter, may put the same-scaling entry first, and restores the
' selection. Events from the osi control (pen, add and remove, visibility, range text, selection,
' same-scaling) lead back into SetState, while the user's choice goes out through
' SelectedIndexChanged to SelectChannel or SetSameScalingForAllChannelsEnabled. The busy flag, and
' detaching handlers during rebuilds, keep these two directions from feeding each other in a loop.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Interfaces

<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), ToolboxBitmap(GetType(ComboBox))> _
Public Class DaldatorOsiChannelSelector
    Inherits ComboBox

#Region " Fields "

    ' Fields
    Friend WithEvents _osiControl As DaldatorOsiControl
    ''' <summary>
    ''' Filter passed to OsiChannels, SelectedChannel and SameScalingChannel; it also decides
    ''' whether the same-scaling entry is listed.
    ''' </summary>
    Private _Unique As UniqueState
    ''' <summary>
    ''' True while SetState runs, so handlers can ignore events raised by the rebuild itself.
    ''' </summary>
    Private _IsBusy_SetState As Boolean

#End Region 'Fields

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ' DropDownList lets the user pick only listed channels and never type free text.
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

#End Region 'Constructor

#Region " Methods "

    Public Overrides Function ToString() As String
        Return DirectCast(Me, ICarSystem).RangeYtext
    End Function

    Private Sub _osiControl__PenChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Handles _osiControl._PenColorChanged, _osiControl._PenChanged
        SetState()
    End Sub

    Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _osiControl.ControlAdded
        SetState()
    End Sub

    Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Handles _osiControl._UniqueChanged
        ' A Unique-mode selector ignores this change, and every other mode rebuilds.
        Select Case Me.Unique
            Case UniqueState.Both, UniqueState.DontCare
            Case UniqueState.Unique
                Exit Sub
        End Select
        SetState()
    End Sub

    Private Sub _OsiControl__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osiControl._SameScalingForAllChannelsEnabledChanged
        ' Only Unique mode reacts, because only there does SetState base the selected entry on
        ' SameScalingForAllChannelsEnabled.
        If Me.Unique <> UniqueState.Unique Then Exit Sub
        If _IsBusy_SetState Then Exit Sub
        SetState()
    End Sub

    Private Sub _osiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _osiControl.ControlRemoved
        SetState()
    End Sub

    Private Sub _OsiControl__RangeTextChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.CarSystemEventArgs) Handles _osiControl._RangeTextChanged
        ' Range text changes on the X axis do not affect this list.
        If e.Direction <> Axis.Y Then Exit Sub
        SetState()
    End Sub

    Private Sub _osiControl__SelectedChannelChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SelectedChannelChangedEventArgs) Handles _osiControl._SelectedChannelChanged
        If _IsBusy_SetState Then Exit Sub
        If e.Channel Is Nothing Then Exit Sub
        ' In Unique mode, changes for channels with a different Unique value are ignored.
        Select Case _Unique
            Case UniqueState.Both, UniqueState.DontCare
            Case UniqueState.Unique
                If e.Channel.Unique <> _Unique Then Exit Sub
        End Select
        ' Nothing to do when the list already shows the control's selected channel.
        If Me.SelectedItem Is _osiControl.SelectedChannel(_Unique) Then Exit Sub
        SetState()
        ' The handler is detached so that setting SelectedItem does not send the same selection
        ' back to the osi control.
        RemoveHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
        Me.SelectedItem = Me._osiControl.SelectedChannel
        AddHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
    End Sub

    Private Sub _osiControl__ChannelVisibleChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Handles _osiControl._ChannelVisibleChanged
        If _IsBusy_SetState Then Exit Sub
        ' A visibility change with no channel still leads to a full rebuild.
        If Not e.Channel Is Nothing Then
            Select Case _Unique
                Case UniqueState.Both, UniqueState.DontCare
                Case UniqueState.Unique
                    If e.Channel.Unique <> _Unique Then Exit Sub
            End Select
        End If
        SetState()
    End Sub

    Private Sub DaldatorOsiChannelSelector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
        ' Guards skip the call before a control is attached, during a rebuild, or when the
        ' selection is not a channel.
        If Me._osiControl Is Nothing Then Exit Sub
        If Me._IsBusy_SetState Then Exit Sub
        If Not TypeOf (Me.SelectedItem) Is IOsiChannel Then Exit Sub

        If Me.Unique = UniqueState.Unique Then
            ' Picking the same-scaling entry turns shared scaling on. Any other channel turns it
            ' off and is then selected on the control.
            _osiControl.SetSameScalingForAllChannelsEnabled(Me.SelectedItem Is Me._osiControl.SameScalingChannel(UniqueState.Unique))
            If _osiControl.SameScalingForAllChannelsEnabled = False Then
                _osiControl.SelectChannel(DirectCast(Me.SelectedItem, IOsiChannel))
            End If
        Else
            Me._osiControl.SelectChannel(DirectCast(Me.SelectedItem, IOsiChannel))
        End If
        Me._osiControl.Refresh()
    End Sub

    Private Sub DaldatorOsiChannelSelector_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MyBase.DrawItem
        ' An index of -1 means there is no item to draw, for example when the list is empty.
        If e.Index = -1 Then Exit Sub
        e.DrawBackground()
        e.DrawFocusRectangle()

        Dim MyColor As Color
        Dim MyText As String = Nothing
        ' Channels are drawn in their pen colour with their ToString text; any other item gets
        ' only its background and focus rectangle.
        If TypeOf (Me.Items(e.Index)) Is IOsiChannel Then
            With DirectCast(Me.Items(e.Index), IOsiChannel)
                MyText = .ToString
                MyColor = .Pen.Color
            End With

            Using MyBrush As New SolidBrush(MyColor)
                e.Graphics.DrawString(MyText, Me.Font, MyBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The unique filter defaults to Unique, and the list is filled at once.
    ''' </summary>
    Public Sub SetOsiControl(ByVal value As IOsiControl, Optional ByVal unique As UniqueState = UniqueState.Unique)
        Me._osiControl = value
        Me._Unique = unique
        Me.SetState()
    End Sub

    Friend Sub SetState()
        Try
            _IsBusy_SetState = True
            ' Exit Sub inside the Try still runs the Finally block, so the busy flag is always
            ' reset.
            If Me._osiControl Is Nothing Then Exit Sub
            ' While the control is closing, the list is just emptied, without telling the osi
            ' control.
            If Me.OsiControl.IsClosing Then
                RemoveHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
                Me.Items.Clear()
                AddHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
                Exit Sub
            End If

            With Me.OsiControl
                Dim osiChannels As IOsiChannelCollection = Me.OsiControl.OsiChannels(Me.Unique)
                ' A null collection leaves the current items untouched.
                If osiChannels Is Nothing Then Exit Sub
                ' The target selection is taken before Items.Clear wipes it. In Unique mode it
                ' becomes the same-scaling entry when shared scaling is on, and otherwise the
                ' control's selected channel.
                Dim sel As Object = Me.SelectedItem
                If Me.Unique = UniqueState.Unique Then
                    If Me.OsiControl.SameScalingForAllChannelsEnabled Then
                        sel = Me.OsiControl.SameScalingChannel(UniqueState.Unique)
                    Else
                        sel = Me.OsiControl.SelectedChannel
                    End If
                End If

                ' The handler stays detached for the whole rebuild, so clearing and refilling
                ' never call SelectChannel.
                RemoveHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
                Me.Items.Clear()
                Me.DropDownWidth = 200
                ' Owner drawing is needed for DrawItem to paint each channel in its pen colour.
                Me.DrawMode = DrawMode.OwnerDrawFixed

                Try
                    Dim osiChannel As IOsiChannel = Nothing
                    ' The collection is read 0-based through i - 1, and null entries are skipped.
                    For i As Integer = 1 To osiChannels.Count
                        osiChannel = osiChannels(i - 1)
                        If osiChannel IsNot Nothing Then
                            Me.Items.Add(osiChannel)
                        End If
                        osiChannel = Nothing
                    Next i
                    ' The same-scaling entry goes first, but only in Unique mode or for one side
                    ' (Left or Right, whose entry SelectChannel takes), and only when there are at
                    ' least two channels to share a scale. Other modes would list the all-channel
                    ' entry, which SelectChannel refuses.
                    If (Me.Unique = UniqueState.Unique OrElse Me.Unique = UniqueState.Left OrElse Me.Unique = UniqueState.Right) AndAlso Me.Items.Count > 1 Then
                        Me.Items.Insert(0, Me.OsiControl.SameScalingChannel(Me.Unique))
                    End If
                Catch ex As Exception
                    HandleException(Me, ex)
                End Try


                ' Detached while the selection is restored, so a SelectedChannelChanged raised
                ' meanwhile cannot re-enter this method.
                RemoveHandler _osiControl._SelectedChannelChanged, AddressOf _osiControl__SelectedChannelChanged
                Try
                    Dim osiChannel As IOsiChannel = Me.OsiControl.SelectedChannel(Me.Unique)
                    ' Unique mode uses the target chosen before clearing instead of
                    ' SelectedChannel(Unique).
                    If Me.Unique = UniqueState.Unique Then osiChannel = DirectCast(sel, IOsiChannel)
                    If osiChannel IsNot Nothing Then
                        ' A channel that is not listed leaves the list with no selection after the
                        ' earlier Clear.
                        If Me.Items.Contains(osiChannel) Then
                            Me.SelectedItem = osiChannel
                        End If
                    End If
                    osiChannel = Nothing
                Catch ex As Exception
                    HandleException(Me, ex)
                End Try
                AddHandler _osiControl._SelectedChannelChanged, AddressOf _osiControl__SelectedChannelChanged
                AddHandler SelectedIndexChanged, AddressOf Me.DaldatorOsiChannelSelector_SelectedIndexChanged
            End With
        Finally
            ' Runs on every path, early exits included.
            _IsBusy_SetState = False
        End Try
    End Sub

#End Region 'Methods

#Region " Properties "

    Public ReadOnly Property OsiControl() As IOsiControl
        <DebuggerNonUserCode()> _
        Get
            Return Me._osiControl
        End Get
    End Property

    Public ReadOnly Property Unique() As UniqueState
        <DebuggerNonUserCode()> _
        Get
            Return _Unique
        End Get
    End Property

#End Region 'Properties

End Class
