' Represents the combined "All" Y range of one Unique group of the control's channels, and spreads
' a shared Y range across that group. SyncSameScaling builds the union of the group's own Y
' ranges, with the LOW group also folding in the HIGH and AUTO same-scaling channels, and stores
' it as this channel's range. syncChannels then sets one source range as an override on the other
' channels of the group. The source is the group's selected channel, or the LOW same-scaling
' channel when same scaling for all channels is on. Control events for channel creation,
' additions, Unique changes, range changes, the same-scaling-for-all switch and selection changes
' drive these calls. Two busy flags stop re-entry from events raised by its own setter calls.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Friend Class OsiSameScalingChannel
        Inherits OsiChannel
        Implements IOsiSameScaling


        ''' <summary>
        ''' SyncSameScaling runs after Unique is set because it reads the channels of that Unique;
        ''' it returns False and changes nothing while the group is empty.
        ''' </summary>
        Public Sub New(ByVal osiControl As IOsiControl, ByVal unique As Enums.UniqueState)
            MyBase.New()

            Me._OsiControl_ctrl = DirectCast(osiControl, Control)
            Me._OsiControl = osiControl

            MyBase.SetUnique(unique)
            PerformLanguageChanged()
            MyBase.Pen = New Drawing.Pen(Drawing.Color.FromArgb(255, 0, 0, 0)) 'Black

            ' The suffix keeps names distinct per group; for example, a base name X becomes
            ' X_HIGH.
            Me.Name &= "_" & unique.ToString

            Me.SyncSameScaling()

        End Sub

        ''' <summary>
        ''' RangeYtext is set by the _LanguageChanged handler below.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.RangeYtext
        End Function

        Private Sub OsiTotalChannel__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
            Dim text As String = ""
            Dim norm = ""

            text = "All"
            norm = ""

            Const Const_All = Enums.Translate.All

            ' Without a language object the untranslated "All" is used; otherwise ILanguageGet.Get
            ' is asked for the All key, with "All" passed alongside it.
            If e.Language Is Nothing Then
                MyBase.SetRangeYtext(text + norm)
                Exit Sub
            End If

            MyBase.SetRangeYtext(DirectCast(e.Language, ILanguageGet).Get(Const_All, text) + norm)
        End Sub


#Region "      Communication with OsiControl"

        Public ReadOnly Property OsiControl As IOsiControl
            Get
                Return _OsiControl
            End Get
        End Property

#End Region


#Region "      EventHandling"

        Private WithEvents _OsiControl_ctrl As Control
        Private WithEvents _OsiControl As IOsiControl

        ''' <summary>
        ''' On every repaint, copies AutoSize, bounds, padding, clip rectangle, RangeX and
        ''' RangeXzoom from the first LOW channel only, since the Return ends the loop after one
        ''' pass. This happens whatever this channel's own Unique is. With no LOW channel nothing is
        ''' copied, and each setter runs only when the values differ.
        ''' </summary>
        Private Sub _OsiControl_ctrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _OsiControl_ctrl.Paint

            For Each channel As IOsiChannel In Me.OsiControl.OsiChannels(Enums.UniqueState.LOW)

                If MyBase.AutoSize <> channel.AutoSize Then
                    MyBase.SetAutoSize(channel.AutoSize)
                End If


                If Me.CarSysBounds <> channel.CarSysBounds Then
                    Me.SetCarSysBounds(channel.CarSysBounds)
                End If

                If Me.CarSysPadding <> channel.CarSysPadding Then
                    MyBase.SetCarSysPadding(channel.CarSysPadding)
                End If

                If Me.ClipRectangle <> channel.ClipRectangle Then
                    MyBase.SetClipRectangle(channel.ClipRectangle)
                End If

                If MyBase.RangeX <> channel.RangeX Then
                    MyBase.SetRangeX(channel.RangeX)
                End If

                If MyBase.RangeXzoom <> DirectCast(channel, IZoomControl).RangeXzoom Then
                    MyBase.SetRangeXzoom(DirectCast(channel, IZoomControl).RangeXzoom)
                End If

                Return
            Next

        End Sub


        ''' <summary>
        ''' Re-entry guard for event-driven updates, because setting overrides raises range events
        ''' that lead back here. While it is set, nested calls return at once, and each user clears
        ''' it in a Finally so an exception cannot leave it stuck.
        ''' </summary>
        Private _IsBusy_sameScalingUpdate As Boolean

        Private Sub handleRangeYchanged(ByVal channel As IOsiChannel)

            If Me._IsBusy_sameScalingUpdate Then Exit Sub

            Try
                Me._IsBusy_sameScalingUpdate = True

                ' A change on this group's same-scaling channel recomputes and redistributes the
                ' range; a change on any other channel only redistributes the shared range within
                ' the group.
                If channel Is Me.OsiControl.SameScalingChannel(MyBase.Unique) Then
                    Me.handleSameScalingRangeYchanged()
                    Exit Sub
                End If

                Me.syncChannels(MyBase.Unique)
                Exit Sub

            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try

        End Sub

        Private Sub handleSameScalingRangeYchanged()

            Select Case MyBase.Unique
                Case Enums.UniqueState.AUTO,
                    Enums.UniqueState.HIGH

                    ' The LOW same-scaling channel includes the HIGH and AUTO same-scaling
                    ' channels in its union, so it is recomputed before this group is resynced.
                    Dim sameScaling_Low As OsiSameScalingChannel = DirectCast(Me.OsiControl.SameScalingChannel(Enums.UniqueState.LOW), OsiSameScalingChannel)

                    sameScaling_Low.SyncSameScaling()
                    Me.syncChannels(MyBase.Unique)

                Case Enums.UniqueState.LOW

                    Me.syncChannels(Enums.UniqueState.LOW)
            End Select

            Exit Sub

        End Sub

        Public Function SetRangeY() As Boolean Implements IOsiSameScaling.SetRangeY

            Return Me.SyncSameScaling
        End Function

        Public Function SyncSameScaling() As Boolean Implements IOsiSameScaling.SyncSameScaling

            ' Returns False without changes when a computation is already running, when there is
            ' no control, or when this group has no channels.
            If _isBusy_SetState Then
                Return False
            End If

            If Me.OsiControl Is Nothing Then
                Return False
            End If

            If Me.OsiControl.OsiChannelCount(MyBase.Unique) = 0 Then
                Return False
            End If

            Try

                _isBusy_SetState = True


                Const Const_StateEmptyUnitYwert As String = "<Empty>"
                ' A range of (0,0) and the unit "<Empty>" mark "nothing found";
                ' setSameScalingTotalRangeData leaves the range and unit untouched while they
                ' still hold these values.
                Dim Const_StateEmptyRangeY As New Structures.RangeF(0, 0)

                Dim resultRangeY As Structures.RangeF = Const_StateEmptyRangeY
                Dim resultRangeX As Structures.RangeF = Const_StateEmptyRangeY
                Dim resultRangeYUnit As String = Const_StateEmptyUnitYwert


                ' While the control closes, the ranges are zeroed and the unit cleared instead of
                ' aggregating the channels.
                If Me.OsiControl.IsClosing Then
                    MyBase.SetRangeYoverrided(False)

                    MyBase.SetRangeX(Const_StateEmptyRangeY)
                    MyBase.SetRangeY(Const_StateEmptyRangeY)
                    MyBase.SetRangeYunit(Nothing)

                    Return False
                End If

                Me.getSameScalingTotalRangeData(resultRangeY, resultRangeX, resultRangeYUnit, Const_StateEmptyUnitYwert, Const_StateEmptyRangeY)

                Return Me.setSameScalingTotalRangeData(resultRangeY, resultRangeX, resultRangeYUnit, Const_StateEmptyUnitYwert, Const_StateEmptyRangeY)

            Finally
                _isBusy_SetState = False
            End Try
        End Function

        Private Sub getSameScalingTotalRangeData(ByRef resultRangeY As Structures.RangeF,
                                                 ByRef resultRangeX As Structures.RangeF,
                                                 ByRef resultRangeYUnit As String,
                                                 ByVal constEmptyUnit As String,
                                                 ByVal constEmptyRange As Structures.RangeF)

            Select Case MyBase.Unique
                Case Enums.UniqueState.AUTO,
                   Enums.UniqueState.HIGH


                    ' With same scaling for all channels on, the HIGH and AUTO groups take the Y
                    ' range of the LOW same-scaling channel after refreshing it. The X range and
                    ' unit stay at the empty markers, so only the Y range is applied.
                    If Me.OsiControl.SameScalingForAllChannelsEnabled Then

                        Dim totalChannel As OsiSameScalingChannel = DirectCast(Me.OsiControl.SameScalingChannel(Enums.UniqueState.LOW), OsiSameScalingChannel)


                        totalChannel.SyncSameScaling()

                        resultRangeY = Me.OsiControl.SameScalingChannel(Enums.UniqueState.LOW).RangeY

                        Exit Sub
                    End If
            End Select

            Dim channels As New List(Of IOsiChannel)
            channels.AddRange(DirectCast(Me.OsiControl.OsiChannels(MyBase.Unique), IEnumerable(Of IOsiChannel)))

            ' Each of the HIGH and AUTO same-scaling channels joins the LOW union only when its
            ' group has channels and the control is not opening.
            If MyBase.Unique = Enums.UniqueState.LOW Then

                If Not Me.OsiControl.IsOpenning() Then

                    If Me.OsiControl.OsiChannelCount(Enums.UniqueState.HIGH) > 0 Then
                        channels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.HIGH))
                    End If

                    If Me.OsiControl.OsiChannelCount(Enums.UniqueState.AUTO) > 0 Then
                        channels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.AUTO))
                    End If
                End If
            End If

            For Each channel As IOsiChannel In channels

                ' The override is switched off while RangeY is read and restored afterwards, so
                ' RangeY is read with no override active.
                Dim bl As Boolean = DirectCast(channel, IZoomControl).RangeYoverrided
                DirectCast(channel, IZoomControl).SetRangeYoverrided(False)

                ' The union starts from (0,0), so it always contains zero; for example, ranges
                ' 2..5 and 3..8 give Min 0, since neither is below 0, and Max 8.
                If channel.RangeY.Min < resultRangeY.Min Then
                    resultRangeY.Min = channel.RangeY.Min

                End If

                If channel.RangeY.Max > resultRangeY.Max Then
                    resultRangeY.Max = channel.RangeY.Max

                End If

                DirectCast(channel, IZoomControl).SetRangeYoverrided(bl)


                ' RangeX is simply taken from the last channel in the list.
                resultRangeX = channel.RangeX

                ' The unit is the first channel's unit while all agree; one mismatch turns it into
                ' "" and it stays "" after that, so V, V, A gives "".
                If resultRangeYUnit = constEmptyUnit Then
                    resultRangeYUnit = channel.RangeYunit
                ElseIf resultRangeYUnit <> channel.RangeYunit Then
                    resultRangeYUnit = ""
                End If

            Next

            channels = Nothing
        End Sub

        Private Function setSameScalingTotalRangeData(ByVal resultRangeY As Structures.RangeF,
                                                      ByVal resultRangeX As Structures.RangeF,
                                                      ByVal resultRangeYUnit As String,
                                                      ByVal constEmptyUnit As String,
                                                      ByVal constEmptyRange As Structures.RangeF) As Boolean
            Dim result As Boolean

            Try
                ' A union of exactly (0,0) counts as empty and is not applied, so a group whose
                ' ranges all sit at 0..0 keeps its previous RangeY. Or, not OrElse, lets every
                ' setter run, and the result is True if any setter reported a change.
                If resultRangeY <> constEmptyRange Then
                    If MyBase.RangeY <> resultRangeY Then

                        result = result Or MyBase.SetRangeY(resultRangeY)
                        result = result Or MyBase.SetRangeYzoom(resultRangeY)
                    End If
                End If

                If resultRangeX <> constEmptyRange Then
                    If MyBase.RangeX <> resultRangeX Then
                        result = result Or MyBase.SetRangeX(resultRangeX)
                        result = result Or MyBase.SetRangeXzoom(resultRangeX)
                    End If
                End If

                Return result

            Finally

                ' The unit is applied in the Finally, so it is set even if a range setter throws,
                ' unless it is still the "<Empty>" marker.
                If resultRangeYUnit <> constEmptyUnit Then
                    MyBase.SetRangeYunit(resultRangeYUnit)
                End If
            End Try

        End Function

        Friend Function syncChannels(ByVal channel As IOsiChannel) As Boolean

            If channel Is Nothing Then Return False

            Return Me.syncChannels(channel.Unique)

        End Function

        ''' <summary>
        ''' Sets one source channel's Y range as an override on the other channels of a group. It
        ''' returns True only if some channel changed, and in that case the control raises its
        ''' RangeYoverrided change for the Y axis.
        ''' </summary>
        Friend Function syncChannels(ByVal unique As Enums.UniqueState) As Boolean
            Dim result As Boolean

            Dim channels As New List(Of IOsiChannel)

            Try

                If Me.OsiControl.IsClosing Then
                    Return False
                End If

                Dim sameChannel As IOsiChannel = Nothing

                ' When this is on, unique is switched to LOW, so the HIGH and AUTO same-scaling
                ' channels and every LOW channel follow the LOW same-scaling channel.
                If Me.OsiControl.SameScalingForAllChannelsEnabled Then
                    sameChannel = Me.OsiControl.SameScalingChannel(Enums.UniqueState.LOW)
                    unique = Enums.UniqueState.LOW

                    channels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.HIGH))
                    channels.Add(Me.OsiControl.SameScalingChannel(Enums.UniqueState.AUTO))
                Else
                    sameChannel = Me.OsiControl.SelectedChannel(unique)
                End If

                ' Removing and re-adding the handlers in the Finally both use the same, possibly
                ' reassigned, unique value.
                Me.OsiControl.RemoveChannelsHandlers(unique)

                If sameChannel Is Nothing Then Return False

                MyBase.ShowTotalClip()

                ' The source's own override is cleared first, so its RangeY below is read with no
                ' override active.
                result = result Or Me.deSyncChannel(sameChannel)
                channels.AddRange(DirectCast(Me.OsiControl.OsiChannels(unique), IEnumerable(Of IOsiChannel)))
                ' The source is removed from the targets so that it is not overridden with its own
                ' range.
                channels.Remove(sameChannel)

                result = result Or Me.syncChannels(channels, sameChannel.RangeY)
                sameChannel = Nothing

                If result = False Then Return False

                DirectCast(Me.OsiControl, ImpacosiControl).OnRangeYoverridedChanged(New AxisEventArgs(DirectCast(Me.OsiControl, IZoomControl), Axis.YAxis))
                Return True

            Finally
                channels.Clear()
                channels = Nothing

                Me.OsiControl.AddChannelsHandlers(unique)
            End Try


        End Function

        Friend Function syncChannels(ByVal channels As IEnumerable(Of IOsiChannel), ByVal newRange As Structures.RangeF) As Boolean
            Dim result As Boolean

            For Each channel As IOsiChannel In channels
                ' Or, not OrElse, keeps setting every channel after the first change.
                result = result Or DirectCast(channel, IZoomControl).SetRangeYoverrided(True, newRange)
            Next

            Return result
        End Function

        Friend Function deSyncChannel(ByVal channel As IOsiChannel) As Boolean

            Return DirectCast(channel, IZoomControl).SetRangeYoverrided(False, Nothing)

        End Function


        Private Sub _OsiControl__ChannelsCreated(sender As Object, e As System.EventArgs) Handles _OsiControl._ChannelsCreated

            If Me._IsBusy_sameScalingUpdate Then Exit Sub

            Try
                Me._IsBusy_sameScalingUpdate = True

                Me.SyncSameScaling()

            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub

        Private Sub _OsiControl_ctrl_ControlAdded(sender As Object, e As ControlEventArgs) Handles _OsiControl_ctrl.ControlAdded

            ' Skipped while the control is opening; only child controls that are channels trigger
            ' a recompute.
            If Me.OsiControl.IsOpenning Then Exit Sub

            If TypeOf e.Control Is IOsiChannel Then
                Me.SyncSameScaling()
            End If
        End Sub

        Private Sub _OsiControl_ctrl_ControlRemoved(sender As Object, e As ControlEventArgs) Handles _OsiControl_ctrl.ControlRemoved

        End Sub

        Private Sub _OsiControl__UniqueChanged(sender As Object, e As OsiChannelEventArgs) Handles _OsiControl._UniqueChanged

            Me.SyncSameScaling()
        End Sub

        Private Sub Me__RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeTotalChanged

            ' Any non-X direction counts as a Y change, and the sender is passed on as the changed
            ' channel.
            If e.Direction <> Enums.Axis.XAxis Then
                Me.handleRangeYchanged(DirectCast(sender, IOsiChannel))
            End If
        End Sub

        Private Sub _Channel_RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles _OsiControl._RangeTotalChanged
            If e.Direction <> Enums.Axis.YAxis Then Exit Sub

            If TypeOf e.Control Is IOsiChannel Then

                ' The LOW instance ignores these events, and the other instances ignore channels
                ' outside their own group.
                Select Case MyBase.Unique
                    Case Enums.UniqueState.LOW
                        Exit Sub

                    Case Else

                        If DirectCast(e.Control, IOsiChannel).Unique <> Me.Unique Then Exit Sub

                End Select

                Me.handleRangeYchanged(DirectCast(e.Control, IOsiChannel))
            End If
        End Sub

        Private Sub _OsiControl__SameScalingForAllChannelsEnabledChanged(sender As Object, e As System.EventArgs) Handles _OsiControl._SameScalingForAllChannelsEnabledChanged

            If Me._IsBusy_sameScalingUpdate Then Exit Sub

            Try

                Me._IsBusy_sameScalingUpdate = True

                ' Only HIGH and AUTO instances whose group has channels resync here, because the
                ' switch changes which source syncChannels picks.
                Select Case MyBase.Unique

                    Case Enums.UniqueState.AUTO,
                        Enums.UniqueState.HIGH

                        If Me.OsiControl.OsiChannelCount(MyBase.Unique) = 0 Then Exit Sub
                        Me.syncChannels(MyBase.Unique)

                    Case Enums.UniqueState.LOW
                        Exit Sub
                End Select

            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub

        Private Sub _OsiControl__SelectedChannelChanged(sender As Object, e As SelectedChannelChangedEventArgs) Handles _OsiControl._SelectedChannelChanged

            ' Only the instance for the selected channel's group resyncs, since the selected
            ' channel is that group's source while same scaling for all is off.
            Select Case MyBase.Unique
                Case Enums.UniqueState.LOW
                    Exit Sub

                Case Else

                    If e.Channel.Unique <> Me.Unique Then Exit Sub

            End Select


            If Me._IsBusy_sameScalingUpdate Then Exit Sub


            Try
                Me._IsBusy_sameScalingUpdate = True

                Dim init As ImpacosiControl = DirectCast(Me.OsiControl, ImpacosiControl)

                Me.syncChannels(MyBase.Unique)

            Finally
                Me._IsBusy_sameScalingUpdate = False
            End Try
        End Sub
#End Region

    End Class

End Namespace
