' Maintains a group-level channel that tracks the combined Y range of all channels sharing one
' UniqueState and can push one common Y range onto them. It listens to the host in two ways: as a
' plain Control for child added and paint events, and as IOsiControl for channel creation,
' selection, range and mode events. Each handler narrows the event to its own group. It then calls
' SyncSameScaling, which measures and stores the group total, or syncChannels, which overrides
' every member's Y range with the range of one center channel. The Left instance also gathers the
' None and Trend group channels, and when same scaling for all channels is on, the Left
' same-scaling channel becomes the center for every group. A busy flag keeps these syncs from
' re-entering themselves.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Classes.EventArg

Namespace DALDATOR.Framework.Core.Classes

    '----------------------------------------------------------------------------------------------------
    Friend Class OsiSameScalingChannel : Inherits OsiChannel
        Implements IOsiSameScaling


        ''' <summary>
        ''' The host is stored in two WithEvents fields so that both its Control events and its
        ''' IOsiControl events reach this object. The name gains the group suffix, e.g. "_Trend",
        ''' and the first total is computed at once.
        ''' </summary>
        Public Sub New(ByVal osiControl As IOsiControl, ByVal unique As UniqueState)
            MyBase.New()
            Me._OsiControl_ctrl = osiControl
            Me._OsiControl = osiControl

            Me.SetUnique(unique)
            PerformLanguageChanged()
            Pen = New Pen(Color.FromArgb(255, 0, 0, 0))
            Me.Name = Me.Name + "_" + unique.ToString
            Me.SyncSameScaling()
        End Sub


        Public Overrides Function ToString() As String
            Return Me.RangeYtext
        End Function

        ''' <summary>
        ''' The text is always "All", or its translation for the Scaling key, because the prefix
        ''' stays empty. ToString returns this text.
        ''' </summary>
        Private Sub OsiTotalChannel__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) _
        Handles Me._LanguageChanged
            Dim scaling As String = ""
            Dim prefix As String = ""
            scaling = "All"
            prefix = ""
            Dim key As Enums.Translate = Enums.Translate.Scaling
            If e.Language Is Nothing Then
                Me.SetRangeYtext(scaling & prefix)
            Else
                Me.SetRangeYtext(e.Language.Get(key, scaling) & prefix)
            End If
        End Sub


        Private WithEvents _OsiControl_ctrl As Control
        Public ReadOnly Property OsiControl() As IOsiControl Implements IOsiSameScaling.OsiControl
            Get
                Return Me._OsiControl
            End Get
        End Property
        Private WithEvents _OsiControl As IOsiControl

        ''' <summary>
        ''' Reentrancy guard shared by the sync handlers. While one of them runs, any nested call
        ''' exits at once. The Finally blocks clear the flag even when a sync throws.
        ''' </summary>
        Private _IsBusy_sameScalingUpdate As Boolean

        Private Sub _OsiControl__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _OsiControl._ChannelsCreated
            If Me._IsBusy_sameScalingUpdate Then Exit Sub
            Try
                Me._IsBusy_sameScalingUpdate = True
                SyncSameScaling()
            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub


        ''' <summary>
        ''' Additions made while the host is opening are skipped, as are controls that are not
        ''' channels. Removals trigger no sync at all.
        ''' </summary>
        Private Sub _OsiControl_ctrl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles _OsiControl_ctrl.ControlAdded
            If Me.OsiControl.IsOpenning Then Exit Sub
            If Not TypeOf e.Control Is IOsiChannel Then Exit Sub

            SyncSameScaling()
        End Sub
        Private Sub _OsiControl_ctrl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles _OsiControl_ctrl.ControlRemoved
            '// do not sync here
        End Sub


        Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _OsiControl._UniqueChanged
            Me.SyncSameScaling()
        End Sub

        ''' <summary>
        ''' Raised for this channel's own totals. X changes are ignored because only the Y range is
        ''' shared.
        ''' </summary>
        Private Sub Me__RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeTotalChanged
            If e.Direction = Enums.Axis.X Then Exit Sub
            Me.handleRangeYchanged(CType(sender, IOsiChannel))
        End Sub

        ''' <summary>
        ''' Only Y changes of channels in this group count, and the Left instance ignores them here.
        ''' </summary>
        Private Sub _Channel_RangeTotalChanged(sender As Object, e As AxisEventArgs) _
        Handles _OsiControl._RangeTotalChanged
            If e.Direction <> Enums.Axis.Y Then Exit Sub
            If Not TypeOf e.Control Is IOsiChannel Then Exit Sub
            Select Case Me.Unique
                Case Enums.UniqueState.Left
                    Exit Sub
            End Select
            If CType(e.Control, IOsiChannel).Unique <> Me.Unique Then Exit Sub

            handleRangeYchanged(CType(e.Control, IOsiChannel))
        End Sub

        ''' <summary>
        ''' Only the None and Trend instances react, and only when their group has channels.
        ''' syncChannels reads the new setting itself and chooses either the Left center or the
        ''' group's selected channel.
        ''' </summary>
        Private Sub _OsiControl__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _OsiControl._SameScalingForAllChannelsEnabledChanged
            If Me._IsBusy_sameScalingUpdate Then Exit Sub
            Try
                Me._IsBusy_sameScalingUpdate = True

                Select Case Me.Unique
                    Case Enums.UniqueState.Trend, Enums.UniqueState.None
                        If Me.OsiControl.OsiChannelCount(Me.Unique) = 0 Then Exit Sub

                        syncChannels(Me.Unique)
                    Case Else
                        Exit Sub
                End Select

            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub

        ''' <summary>
        ''' The newly selected channel of this group becomes the center whose Y range is pushed onto
        ''' the other members.
        ''' </summary>
        Private Sub _OsiControl__SelectedChannelChanged(ByVal sender As Object, _
                               ByVal e As SelectedChannelChangedEventArgs) Handles _OsiControl._SelectedChannelChanged
            Select Case Me.Unique
                Case Enums.UniqueState.Left
                    Exit Sub
            End Select
            If e.Channel.Unique <> Me.Unique Then Exit Sub

            If Me._IsBusy_sameScalingUpdate Then Exit Sub
            Try
                Me._IsBusy_sameScalingUpdate = True
                Dim myDaldatorOsiControl = CType(Me.OsiControl, DaldatorOsiControl)
                syncChannels(Me.Unique)
            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub


        ''' <summary>
        ''' If the changed channel is this group's own same-scaling channel, the new totals are
        ''' propagated through handleSameScalingRangeYchanged. A change to any other member re-runs
        ''' syncChannels for the group.
        ''' </summary>
        Private Sub handleRangeYchanged(ByVal channel As IOsiChannel)
            If Me._IsBusy_sameScalingUpdate Then Exit Sub
            Try
                Me._IsBusy_sameScalingUpdate = True

                If channel Is Me.OsiControl.SameScalingChannel(Me.Unique) Then
                    Me.handleSameScalingRangeYchanged()
                    Exit Sub
                End If


                Me.syncChannels(Me.Unique)


            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub

        ''' <summary>
        ''' For None or Trend, the Left total is recomputed first so that it includes the changed
        ''' group, and then this group is synced. In all-channels mode that sync uses the fresh Left
        ''' range as its center.
        ''' </summary>
        Private Sub handleSameScalingRangeYchanged()
            Select Case Me.Unique
                Case Enums.UniqueState.Trend, Enums.UniqueState.None
                    CType(Me.OsiControl.SameScalingChannel(Enums.UniqueState.Left), OsiSameScalingChannel).SyncSameScaling()
                    Me.syncChannels(Me.Unique)
                Case Enums.UniqueState.Left
                    Me.syncChannels(Enums.UniqueState.Left)
            End Select
        End Sub

        ''' <summary>
        ''' Copies layout and X settings from the first Left channel only, since the loop returns
        ''' after one pass. With no Left channels nothing is copied.
        ''' </summary>
        Private Sub _OsiControl_ctrl_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles _OsiControl_ctrl.Paint
            For Each channel As IOsiChannel In Me.OsiControl.OsiChannels(Enums.UniqueState.Left)

                If MyBase.AutoSize <> channel.AutoSize Then MyBase.SetAutoSize(channel.AutoSize)
                If MyBase.CarSysBounds <> channel.CarSysBounds Then MyBase.SetCarSysBounds(channel.CarSysBounds)
                If MyBase.CarSysPadding <> channel.CarSysPadding Then MyBase.SetCarSysPadding(channel.CarSysPadding)
                If MyBase.ClipRectangle <> channel.ClipRectangle Then MyBase.SetClipRectangle(channel.ClipRectangle)
                If MyBase.RangeX <> channel.RangeX Then MyBase.SetRangeX(channel.RangeX)
                If MyBase.RangeXzoom <> channel.RangeXzoom Then MyBase.SetRangeXzoom(channel.RangeXzoom)
                Return
            Next

        End Sub

        ''' <summary>
        ''' A Nothing channel gives False without touching any handlers.
        ''' </summary>
        Friend Function syncChannels(ByVal channel As IOsiChannel) As Boolean
            If channel Is Nothing Then Return False
            Return syncChannels(channel.Unique)
        End Function

        ''' <summary>
        ''' Example with same scaling for all on: the center is the Left same-scaling channel with
        ''' RangeY 0..20. The None and Trend same-scaling channels and all Left channels get an
        ''' overridden Y range of 0..20, while the center's own override is cleared. With the
        ''' setting off, the group's selected channel is the center. The group's channel handlers
        ''' are removed during the update and added back in Finally for the same group, which may
        ''' have been switched to Left. Returns True only if some range changed, and then raises the
        ''' control's overridden-range event.
        ''' </summary>
        Friend Function syncChannels(ByVal unique As UniqueState) As Boolean
            Dim c As List(Of IOsiChannel) = New List(Of IOsiChannel)
            Try
                If Me.OsiControl.IsClosing Then Return False
                Dim myCenterChannel As IOsiChannel = Nothing
                If Me.OsiControl.SameScalingForAllChannelsEnabled Then
                    myCenterChannel = Me.OsiControl.SameScalingChannel(Enums.UniqueState.Left)
                    unique = Enums.UniqueState.Left
                    c.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.None))
                    c.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.Trend))
                Else
                    myCenterChannel = Me.OsiControl.SelectedChannel(unique)
                End If
                Me.OsiControl.RemoveChannelsHandlers(unique)
                If myCenterChannel Is Nothing Then Return False
                MyBase.ShowTotalClip()
                Dim myResult As Boolean = False
                ' The center must show its own range, so its override is cleared before its RangeY
                ' is copied to the others.
                myResult = myResult Or deSyncChannel(myCenterChannel)

                c.AddRange(Me.OsiControl.OsiChannels(unique))
                c.Remove(myCenterChannel)

                myResult = myResult Or syncChannels(c, myCenterChannel.RangeY)
                myCenterChannel = Nothing
                If myResult = False Then Return False
                CType(Me.OsiControl, DaldatorOsiControl).OnRangeYoverridedChanged(New AxisEventArgs(Me.OsiControl, Axis.Y))
                Return True
            Finally
                c.Clear()
                c = Nothing
                Me.OsiControl.AddChannelsHandlers(unique)
            End Try
        End Function

        ''' <summary>
        ''' Returns True if at least one channel reported a change.
        ''' </summary>
        Friend Function syncChannels(ByVal channels As IEnumerable(Of IOsiChannel), ByVal newRange As RangeF) As Boolean
            Dim myResult As Boolean = False
            For Each channel As IOsiChannel In channels
                ' VB Or does not short-circuit, so every channel is updated even after an earlier
                ' True.
                myResult = myResult Or channel.SetRangeYoverrided(True, newRange)
            Next
            Return myResult
        End Function
        Friend Function deSyncChannel(ByVal channel As IOsiChannel) As Boolean
            Dim newRange As New RangeF
            Return channel.SetRangeYoverrided(False, newRange)
        End Function


        ''' <summary>
        ''' Public entry that recomputes the group total, with the same result as SyncSameScaling.
        ''' </summary>
        Public Function SetRangeY() As Boolean
            Return SyncSameScaling()
        End Function


        ''' <summary>
        ''' Returns False without doing any work while another SyncSameScaling is running, when
        ''' there is no host or when the group has no channels. While the host is closing, the
        ''' channel is reset to an empty 0..0 range with no unit.
        ''' </summary>
        Public Function SyncSameScaling() As Boolean
            If Me._isBusy_SetState Then Return False
            If Me.OsiControl Is Nothing Then Return False
            If Me.OsiControl.OsiChannelCount(Me.Unique) = 0 Then Return False
            _isBusy_SetState = True
            Dim myResult As Boolean
            Dim constEmptyUnit As String = "<Empty>"
            Dim constEmptyRange As New RangeF(0, 0)
            Try

                Dim myResultRangeY As RangeF = constEmptyRange
                Dim myResultRangeX As RangeF = constEmptyRange
                Dim myResultRangeYunit As String = constEmptyUnit
                If Me.OsiControl.IsClosing Then
                    SetRangeYoverrided(False)
                    MyBase.SetRangeX(constEmptyRange)
                    MyBase.SetRangeY(constEmptyRange)
                    SetRangeYunit(Nothing)
                    Return False
                End If
                ' Gather first, then apply. The result is True only when a Y or X range or zoom
                ' actually changed.
                getSameScalingTotalRangeData(myResultRangeY, myResultRangeX, myResultRangeYunit, constEmptyUnit, constEmptyRange)
                myResult = setSameScalingTotalRangeData(myResultRangeY, myResultRangeX, myResultRangeYunit, constEmptyUnit, constEmptyRange)

            Finally
                _isBusy_SetState = False
            End Try
            Return myResult
        End Function

        ''' <summary>
        ''' For None or Trend with same scaling for all, the total is the freshly synced Left total,
        ''' and X and unit stay empty, so only Y is applied. Otherwise each member's override is
        ''' cleared just long enough to read its own Y range and is then restored. The union starts
        ''' from 0..0, so it always spans zero: members 5..10 and 8..20 give 0..20. X comes from the
        ''' last member. The unit is the shared one: "V","V" gives "V", but "V","A" gives "".
        ''' </summary>
        Private Sub getSameScalingTotalRangeData(ByRef resultRangeY As RangeF, ByRef resultRangeX As RangeF, ByRef resultRangeYunit As String, _
                                                 ByVal constEmptyUnit As String, ByVal constEmptyRange As RangeF)
            Select Case Me.Unique
                Case Enums.UniqueState.Trend, Enums.UniqueState.None
                    If Me.OsiControl.SameScalingForAllChannelsEnabled Then
                        CType(Me.OsiControl.SameScalingChannel(Enums.UniqueState.Left), OsiSameScalingChannel).SyncSameScaling()
                        resultRangeY = Me.OsiControl.SameScalingChannel(Enums.UniqueState.Left).RangeY
                        Exit Sub
                    End If
                Case Else
            End Select
            Dim myChannels = New List(Of IOsiChannel)
            myChannels.AddRange(Me.OsiControl.OsiChannels(Me.Unique))
            ' The Left total also covers the None and Trend totals, but only for groups that have
            ' channels and not while the host is opening.
            If Me.Unique = Enums.UniqueState.Left AndAlso Not Me.OsiControl.IsOpenning Then
                If Me.OsiControl.OsiChannelCount(Enums.UniqueState.None) > 0 Then
                    myChannels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.None))
                End If
                If Me.OsiControl.OsiChannelCount(Enums.UniqueState.Trend) > 0 Then
                    myChannels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.Trend))
                End If
            End If
            For Each channel In myChannels

                Dim myOverrideX As Boolean = channel.RangeYoverrided
                channel.SetRangeYoverrided(False)
                If channel.RangeY.Min < resultRangeY.Min Then resultRangeY.Min = channel.RangeY.Min
                If channel.RangeY.Max > resultRangeY.Max Then resultRangeY.Max = channel.RangeY.Max
                channel.SetRangeYoverrided(myOverrideX)
                resultRangeX = channel.RangeX

                If resultRangeYunit = constEmptyUnit Then
                    resultRangeYunit = channel.RangeYunit
                Else
                    If resultRangeYunit <> channel.RangeYunit Then resultRangeYunit = ""
                End If
            Next
            myChannels = Nothing
        End Sub

        ''' <summary>
        ''' Range and zoom are both set to the total, and only when the total is non-empty and
        ''' differs from the current range, so an unchanged total returns False. The unit is applied
        ''' in Finally whenever one was found.
        ''' </summary>
        Private Function setSameScalingTotalRangeData(ByVal resultRangeY As RangeF, ByVal resultRangeX As RangeF, ByVal resultRangeYunit As String,
                                                      ByVal constEmptyUnit As String, ByVal constEmptyRange As RangeF) As Boolean
            Dim myResult As Boolean = False
            Try
                If resultRangeY <> constEmptyRange Then
                    If MyBase.RangeY <> resultRangeY Then ' default value when no channel is present
                        myResult = myResult Or MyBase.SetRangeY(resultRangeY)
                        myResult = myResult Or MyBase.SetRangeYzoom(resultRangeY)
                    End If
                End If

                If resultRangeX <> constEmptyRange Then
                    If MyBase.RangeX <> resultRangeX Then ' default value when no channel is present
                        myResult = myResult Or MyBase.SetRangeX(resultRangeX)
                        myResult = myResult Or MyBase.SetRangeXzoom(resultRangeX)
                    End If
                End If
                Return myResult
            Finally
                If resultRangeYunit <> constEmptyUnit Then
                    SetRangeYunit(resultRangeYunit)
                End If
            End Try

        End Function
    End Class

End Namespace
