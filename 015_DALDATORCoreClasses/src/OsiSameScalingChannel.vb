' Maintains a summary channel for one channel group, Channel_A, Channel_B or All. It holds the
' combined Y range of the group's members and pushes one common Y range back onto them.
' SyncSameScaling reads each member's own Y range with its override briefly off, merges them into
' one span, unit and X range, and stores the result here. syncChannels goes the other way: it
' takes the selected channel's range, or the All summary's range when same scaling covers all
' channels, and sets it as an override on every other member. Handlers on the host's events route
' channel creation, additions, group changes, selection changes and Y range changes into these two
' paths, and two busy flags stop the cycle from re-entering itself.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Imports DALDATOR.Core.Structures
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Friend Class OsiSameScalingChannel : Inherits OsiChannel : Implements IOsiSameScaling

  ''' <summary>
  ''' The same host is held twice: as a Control for the WinForms ControlAdded, ControlRemoved and
  ''' Paint events, and as IOsiControl for the channel events.
  ''' </summary>
  Private WithEvents _OsiControl_ctrl As Control
  Private WithEvents _OsiControl As IOsiControl
  ''' <summary>
  ''' Set while ranges are being pushed onto members, so the range events that push raises return
  ''' early instead of starting another push.
  ''' </summary>
  Private _IsBusy_sameScalingUpdate As Boolean
  ''' <summary>
  ''' Set while SyncSameScaling runs on this instance, so a nested call on the same instance returns
  ''' False.
  ''' </summary>
  Private _isBusy_SetState As Boolean

  Public Sub New(ByVal osiControl As IOsiControl, ByVal unique As UniqueState)
    MyBase.New()
    _OsiControl_ctrl = CType(osiControl, Control)
    _OsiControl = osiControl
    ' The group must be set before the name and the first sync, because both read it.
    Call Me.SetUnique(unique)

    PerformLanguageChanged()

    Pen = New Pen(Color.FromArgb(255, 0, 0, 0))

    Me.Name = Me.Name & "_" & unique.ToString
    ' Computes the initial union of the group's ranges. It returns False with no effect if the
    ' group has no channels yet.
    Call Me.SyncSameScaling()
  End Sub

  Public Overrides Function ToString() As String
    Return RangeYtext
  End Function

  ''' <summary>
  ''' Shows a fixed "All" label with no unit, and uses the untranslated text when no language object
  ''' is supplied.
  ''' </summary>
  Private Sub OsiTotalChannel__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged
    Dim userText As String = ""
    Dim unitText As String = ""
    userText = "All"
    unitText = ""
    Dim key As Translate = Translate.I0000059_x_x__ALL
    If e.Language Is Nothing Then
      Call SetRangeYtext(String.Concat(userText, unitText))
    Else
      Call SetRangeYtext(String.Concat(e.Language.Get(key, userText), unitText))
    End If
  End Sub

  Public ReadOnly Property OsiControl() As IOsiControl
    Get
      Return _OsiControl
    End Get
  End Property

#Region "Synchronisierung"

  Private Sub _OsiControl__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _OsiControl._ChannelsCreated
    If Me._IsBusy_sameScalingUpdate Then Exit Sub
    Try
      Me._IsBusy_sameScalingUpdate = True
      Call Me.SyncSameScaling()
    Finally
      Me._IsBusy_sameScalingUpdate = False
    End Try
  End Sub

  Private Sub _OsiControl_ctrl_ControlAdded(ByVal sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlAdded
    ' Additions during opening are ignored, and only channel controls trigger a resync.
    If OsiControl.IsOpenning Then Exit Sub
    If TypeOf e.Control Is IOsiChannel Then
      Call SyncSameScaling()
    End If
  End Sub
  Private Sub _OsiControl_ctrl_ControlRemoved(ByVal sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlRemoved
  End Sub

  Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, e As OsiChannelEventArgs) Handles _OsiControl._UniqueChanged
    Call SyncSameScaling()
  End Sub

  Private Sub Me__RangeTotalChanged(sender As Object, e As AxisEventArgs) Handles Me._RangeTotalChanged
    ' Every direction except X is passed on, and the sender is cast to a channel.
    If e.Direction = Axis.X Then Exit Sub
    Call handleRangeYchanged(DirectCast(sender, IOsiChannel))
  End Sub
  Private Sub _Channel_RangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _OsiControl._RangeTotalChanged
    If e.Direction <> Axis.Y Then Exit Sub
    If Not TypeOf e.Control Is IOsiChannel Then Exit Sub
    ' The All summary ignores single-channel range events, so only the A and B summaries react,
    ' and only to members of their own group.
    Select Case Me.Unique
      Case UniqueState.All
        Exit Sub
    End Select
    If DirectCast(e.Control, IOsiChannel).Unique <> Me.Unique Then Exit Sub
    Call handleRangeYchanged(DirectCast(e.Control, IOsiChannel))
  End Sub

#Region "Sync"

  Private Sub _OsiControl__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, e As System.EventArgs) Handles _OsiControl._SameScalingForAllChannelsEnabledChanged
    If Me._IsBusy_sameScalingUpdate Then Exit Sub
    Try
      Me._IsBusy_sameScalingUpdate = True
      Select Case Unique
        Case UniqueState.All
          Exit Sub
        Case UniqueState.Channel_A, UniqueState.Channel_B
          ' An A or B group with no channels is left alone; otherwise its ranges are pushed again
          ' under the new global setting.
          If OsiControl.OsiChannelCount(Unique) = 0 Then Exit Sub
          Call syncChannels(Unique)
      End Select
    Finally
      Me._IsBusy_sameScalingUpdate = False
    End Try
  End Sub

  Private Sub _OsiControl__SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs) Handles _OsiControl._SelectedChannelChanged
    Select Case Unique
      Case UniqueState.All
        Exit Sub
    End Select
    If e.Channel.Unique <> Unique Then Exit Sub
    If Me._IsBusy_sameScalingUpdate Then Exit Sub
    Try
      Me._IsBusy_sameScalingUpdate = True
      Call Me.syncChannels(Unique)
    Finally
      Me._IsBusy_sameScalingUpdate = False
    End Try
  End Sub

  Private Sub handleRangeYchanged(ByVal channel As IOsiChannel)
    If Me._IsBusy_sameScalingUpdate Then Exit Sub
    Try
      Me._IsBusy_sameScalingUpdate = True
      ' A change on the group's own summary refreshes the summaries, while a change on a member
      ' pushes the reference range onto the group again.
      If channel Is OsiControl.SameScalingChannel(Unique) Then
        Call handleSameScalingRangeYchanged()
      Else
        Call Me.syncChannels(Unique)
      End If
    Finally
      Me._IsBusy_sameScalingUpdate = False
    End Try
  End Sub
  Private Sub handleSameScalingRangeYchanged()
    Select Case Unique
      Case UniqueState.Channel_A, UniqueState.Channel_B
        ' The All summary's union includes the A and B summaries, so it is recomputed before this
        ' group pushes its range.
        DirectCast(OsiControl.SameScalingChannel(UniqueState.All), OsiSameScalingChannel).SyncSameScaling()
        Call Me.syncChannels(Unique)
      Case UniqueState.All
        Call Me.syncChannels(UniqueState.All)
    End Select
  End Sub

#End Region

  Private Sub _OsiControl_ctrl_Paint(ByVal sender As Object, e As PaintEventArgs) Handles _OsiControl_ctrl.Paint
    ' Only the first All channel is read, because the loop ends after one pass. It copies layout,
    ' clip and X range so this channel draws in the same frame.
    For Each total As IOsiChannel In OsiControl.OsiChannels(UniqueState.All)
      If AutoSize <> total.AutoSize Then Me.SetAutoSize(total.AutoSize)
      If CarSysBounds <> total.CarSysBounds Then Me.SetCarSysBounds(total.CarSysBounds)
      If CarSysPadding <> total.CarSysPadding Then Me.SetCarSysPadding(total.CarSysPadding)
      If ClipRectangle <> total.ClipRectangle Then Me.SetClipRectangle(total.ClipRectangle)
      If Not RangeX = total.RangeX Then Me.SetRangeX(total.RangeX)
      If Not RangeXzoom = total.RangeXzoom Then Me.SetRangeXzoom(total.RangeXzoom)
      Exit For
    Next
  End Sub

  Friend Function syncChannels(ByVal channel As IOsiChannel) As Boolean
    If channel Is Nothing Then Exit Function
    Return syncChannels(channel.Unique)
  End Function

  Friend Function syncChannels(ByVal unique As UniqueState) As Boolean
    Dim resultChannels As New List(Of IOsiChannel)
    Try
      If OsiControl.IsClosing Then Return False
      Dim sameScalingChannel As IOsiChannel = Nothing
      ' With global same scaling, the reference is the All summary, the group becomes All, and the
      ' A and B summaries join the targets, so they all receive one Y range.
      If OsiControl.SameScalingForAllChannelsEnabled Then
        sameScalingChannel = OsiControl.SameScalingChannel(UniqueState.All)
        unique = UniqueState.All
        resultChannels.Add(OsiControl.SameScalingChannel(UniqueState.Channel_B))
        resultChannels.Add(OsiControl.SameScalingChannel(UniqueState.Channel_A))
      Else
        sameScalingChannel = OsiControl.SelectedChannel(unique)
      End If

      ' Handlers are detached while ranges are written. Finally re-attaches them for the same
      ' group value, even on an early return.
      OsiControl.RemoveChannelsHandlers(unique)

      If sameScalingChannel Is Nothing Then Return False

      ShowTotalClip()

      Dim syncChannelRangeY As Boolean = False
      ' The reference loses any override, so its own natural range drives the others.
      syncChannelRangeY = syncChannelRangeY Or deSyncChannel(sameScalingChannel)

      resultChannels.AddRange(OsiControl.OsiChannels(unique))
      resultChannels.Remove(sameScalingChannel)
      syncChannelRangeY = syncChannelRangeY Or syncChannels(resultChannels, sameScalingChannel.RangeY)
      sameScalingChannel = Nothing
      ' The control event is raised only when at least one channel actually changed.
      If syncChannelRangeY = False Then Return False
      DirectCast(OsiControl, DaldatorZoomControl).OnRangeYoverridedChanged(New AxisEventArgs(OsiControl, Axis.Y))
      Return True
    Finally
      resultChannels.Clear()
      resultChannels = Nothing
      OsiControl.AddChannelsHandlers(unique)
    End Try
  End Function

  Friend Function syncChannels(ByVal channels As IEnumerable(Of IOsiChannel), ByVal newRange As RangeF) As Boolean
    Dim result As Boolean = False
    For Each c As IOsiChannel In channels
      ' Uses Or rather than OrElse, so every channel is set even after one reports a change, and
      ' the result is True if any did.
      result = result Or c.SetRangeYoverrided(True, newRange)
    Next
    Return result
  End Function
  Friend Function deSyncChannel(ByVal channel As IOsiChannel) As Boolean
    ' Nothing yields the default RangeF, which is passed while the override is switched off.
    Return channel.SetRangeYoverrided(False, Nothing)
  End Function
#End Region

#Region ":: Get"

  Public Overloads Function SetRangeY() As Boolean Implements INTERFACEs.IOsiSameScaling.SetRangeY
    Return SyncSameScaling()
  End Function

#End Region

#Region ":: Sync"

  Public Function SyncSameScaling() As Boolean Implements IOsiSameScaling.SyncSameScaling
    ' Re-entry on this instance, a missing host or an empty group returns False without touching
    ' any state.
    If _isBusy_SetState Then
      Return False
    ElseIf OsiControl Is Nothing Then
      Return False
    ElseIf OsiControl.OsiChannelCount(Unique) = 0 Then
      Return False
    End If
    _isBusy_SetState = True
    Try
      Dim constEmptyUnit As String = "<Empty>"
      Dim constEmptyRange As New RangeF(0, 0)
      ' The union starts at (0,0), so the result always spans zero. For example, members (2,5) and
      ' (-1,3) give (-1,5), but (2,5) alone gives (0,5).
      Dim resultRangeY As RangeF = constEmptyRange
      Dim resultRangeX As RangeF = resultRangeY
      Dim resultRangeYunit As String = constEmptyUnit

      ' While the host closes, the summary is reset to empty ranges and no unit.
      If OsiControl.IsClosing Then
        Call SetRangeYoverrided(False)
        Call SetRangeX(constEmptyRange)
        Call SetRangeY(constEmptyRange)
        Call SetRangeYunit(Nothing)
        Return False
      End If

      getSameScalingTotalRangeData(resultRangeY, resultRangeX, resultRangeYunit, constEmptyUnit, constEmptyRange)

      Return setSameScalingTotalRangeData(resultRangeY, resultRangeX, resultRangeYunit, constEmptyUnit, constEmptyRange)
    Finally
      _isBusy_SetState = False
    End Try
  End Function
  Private Sub getSameScalingTotalRangeData(ByRef resultRangeY As RangeF, ByRef resultRangeX As RangeF, ByRef resultRangeYunit As String, ByVal constEmptyUnit As String, ByVal constEmptyRange As RangeF)
    Select Case Unique
      Case UniqueState.Channel_A, UniqueState.Channel_B
        ' Here an A or B summary just adopts the All summary's Y range after refreshing it. X and
        ' unit keep their empty markers, so only Y can be set afterwards.
        If OsiControl.SameScalingForAllChannelsEnabled Then
          DirectCast(OsiControl.SameScalingChannel(UniqueState.All), OsiSameScalingChannel).SyncSameScaling()
          resultRangeY = DirectCast(OsiControl.SameScalingChannel(UniqueState.All), IOsiChannel).RangeY
          Exit Sub
        End If
    End Select
    Dim resultChannels As New List(Of IOsiChannel)
    resultChannels.AddRange(OsiControl.OsiChannels(Unique))
    If Unique = UniqueState.All Then
      ' Outside opening, the All union also covers the A and B summaries of non-empty groups.
      If OsiControl.IsOpenning = False Then
        If OsiControl.OsiChannelCount(UniqueState.Channel_B) > 0 Then
          resultChannels.Add(OsiControl.SameScalingChannel(UniqueState.Channel_B))
        End If
        If OsiControl.OsiChannelCount(UniqueState.Channel_A) > 0 Then
          resultChannels.Add(OsiControl.SameScalingChannel(UniqueState.Channel_A))
        End If
      End If
    End If
    For Each c As IOsiChannel In resultChannels
      ' The override is switched off to read the member's own range, then restored to its previous
      ' state.
      Dim enabled As Boolean = c.RangeYoverrided
      Call c.SetRangeYoverrided(False)
      If c.RangeY.Min < resultRangeY.Min Then resultRangeY.Min = c.RangeY.Min
      If c.RangeY.Max > resultRangeY.Max Then resultRangeY.Max = c.RangeY.Max
      Call c.SetRangeYoverrided(enabled)
      ' The X range is taken from the last member visited.
      resultRangeX = c.RangeX
      ' The first member's unit replaces the placeholder, and any later mismatch gives an empty
      ' unit; for example, V and V give V, while V and A give empty.
      If resultRangeYunit = constEmptyUnit Then
        resultRangeYunit = c.RangeYunit
      ElseIf resultRangeYunit <> c.RangeYunit Then
        resultRangeYunit = ""
      End If
    Next
    resultChannels = Nothing
  End Sub

  Private Function setSameScalingTotalRangeData(ByVal resultRangeY As RangeF, ByVal resultRangeX As RangeF, ByVal resultRangeYunit As String, ByVal constEmptyUnit As String, ByVal constEmptyRange As RangeF) As Boolean
    Dim result As Boolean = False
    Try
      ' A result equal to (0,0) counts as nothing found and leaves the current range in place. A
      ' changed range also resets the zoom to the full span.
      If resultRangeY <> constEmptyRange Then
        If RangeY <> resultRangeY Then
          result = result Or SetRangeY(resultRangeY)
          result = result Or SetRangeYzoom(resultRangeY)
        End If
      End If
      If resultRangeX <> constEmptyRange Then
        If RangeX <> resultRangeX Then
          result = result Or SetRangeX(resultRangeX)
          result = result Or SetRangeXzoom(resultRangeX)
        End If
      End If
      setSameScalingTotalRangeData = result
    Finally
      ' The unit is written even if setting the ranges throws, but only when a member supplied
      ' one.
      If resultRangeYunit <> constEmptyUnit Then
        SetRangeYunit(resultRangeYunit)
      End If
    End Try
  End Function

#End Region

End Class
