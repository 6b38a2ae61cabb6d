' Passes Y-axis settings from the control on to each of its channels, and picks out channels by
' comparing their X or Y ranges, current X position or X shift. Each setter walks OsiChannels and
' casts every channel to ICarSystem, IZoomControl or IScaling. That means every channel in the
' collection has to implement the interface its loop uses. Drawing runs only while the control is
' enabled and visible, and each channel receives the control's graphics object before it draws.
' The unique-state overloads choose the left collection, the right collection or the full one, and
' selection lookup uses _lastSelectedChannel, SameScalingChannel and the channels' Selected flags.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Interfaces
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing

Namespace DALDATOR.Framework.Core.Classes
  ''' <inheritdoc/>
  Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl, IFotGraphControl, IOsiControl

#Region "IZoomControl"

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYgridCount(value As Integer) Implements IOsiControl.SetRangeYgridCount
      ' Unlike the Find methods, this setter does not test OsiChannels for Nothing, so the
      ' collection must exist before it is called. The cast throws InvalidCastException for any
      ' channel that does not implement ICarSystem.
      For Each channel As IOsiChannel In Me.OsiChannels
        CType(channel, ICarSystem).SetRangeYgridCount(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYtimeSpan(value As TimeSpan) Implements IOsiControl.SetRangeYtimeSpan
      ' This overload forwards through IZoomControl rather than ICarSystem, so every channel must
      ' implement IZoomControl.
      For Each channel As IOsiChannel In Me.OsiChannels
        CType(channel, IZoomControl).SetRangeYtimeSpan(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYtimeSpan(value As Double) Implements IOsiControl.SetRangeYtimeSpan
      For Each channel As IOsiChannel In Me.OsiChannels
        CType(channel, IZoomControl).SetRangeYtimeSpan(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Function SetRangeYunit(value As String) As Boolean Implements IOsiControl.SetRangeYunit
      ' The result starts False, so an empty collection returns False.
      SetRangeYunit = False
      For Each channel As IOsiChannel In Me.OsiChannels
        ' Or evaluates both operands, so every channel receives the unit even after one has
        ' returned True. The result is True if at least one channel returned True; for example,
        ' False, True, False gives True.
        SetRangeYunit = SetRangeYunit Or CType(channel, ICarSystem).SetRangeYunit(value)
      Next
    End Function

    ''' <inheritdoc/>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Sub SetRangeYzoomMinDif(value As Integer) Implements IOsiControl.SetRangeYzoomMinDif
      ' Handled only by the base class; the value is not forwarded to the channels.
      MyBase.SetRangeYzoomMinDif(value)
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYreversed(value As Boolean) Implements IOsiControl.SetRangeYreversed
      For Each channel As IOsiChannel In Me.OsiChannels
        CType(channel, ICarSystem).SetRangeYreversed(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYstartDate(value As Date) Implements IOsiControl.SetRangeYstartDate
      For Each channel As IOsiChannel In Me.OsiChannels
        ' The start date is forwarded through IScaling, so each channel must implement that
        ' interface as well.
        CType(channel, IScaling).SetRangeYstartDate(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub SetRangeYgridUserStep(value As Double) Implements IOsiControl.SetRangeYgridUserStep
      For Each channel As IOsiChannel In Me.OsiChannels
        CType(channel, ICarSystem).SetRangeYgridUserStep(value)
      Next
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub Refresh() Implements IOsiControl.Refresh
      ' Delegates to the base class only; the channels are not refreshed one by one here.
      MyBase.Refresh()
    End Sub

#End Region

#Region "IOsiControl"

    ''' <inheritdoc/>
    Public Event _SelectedChannelChanging As IOsiControl._SelectedChannelChangingEventHandler Implements IOsiControl._SelectedChannelChanging

    ''' <inheritdoc/>
    Public Event _SelectedChannelChanged As IOsiControl._SelectedChannelChangedEventHandler Implements IOsiControl._SelectedChannelChanged

    ''' <inheritdoc/>
    Public Sub ClearClipBoard() Implements ICsharpOsiControl.ClearClipBoard

      For Each channel As IOsiChannel In Me.OsiChannels
        channel.ClearClipBoard()
      Next

    End Sub

    ''' <inheritdoc/>
    Public Function FindRangeXwidestChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeXwidestChannel

      ' Stays Nothing if the collection is missing or no channel's width beats the initial RangeF.
      Dim result As IOsiChannel = Nothing
      Dim rng As New RangeF

      If Not Me.OsiChannels Is Nothing Then
        For Each channelActual As IOsiChannel In Me.OsiChannels
          ' Widths are compared as absolute Diff, so a reversed range counts by its size. With
          ' Diffs of -10 and 8, the first channel wins because 10 > 8. The strict > keeps the
          ' earlier channel on a tie.
          If Math.Abs(CType(channelActual, ICarSystem).RangeX.Diff) > Math.Abs(rng.Diff) Then
            result = channelActual
            rng = CType(channelActual, ICarSystem).RangeX
          End If
        Next
      End If

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeXforeChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeXforeChannel

      ' A missing collection returns Nothing. An empty collection also ends with Nothing, because
      ' the loop never runs.
      If Me.OsiChannels Is Nothing Then
        Return Nothing
      End If

      Dim result As IOsiChannel = Nothing
      ' Starting at Double.MinValue lets the first channel win the comparison. The strict > keeps
      ' the earlier channel on a tie, so xCur values 3, 7, 7 select the second channel.
      Dim rng As Double = Double.MinValue

      For Each channelActual As IOsiChannel In Me.OsiChannels
        If channelActual.xCur > rng Then
          result = channelActual
          rng = channelActual.xCur
        End If
      Next

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeXbackChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeXbackChannel

      If Me.OsiChannels Is Nothing Then
        Return Nothing
      End If

      Dim result As IOsiChannel = Nothing
      ' Mirror of FindRangeXforeChannel: the smallest xCur wins, and the first channel wins a tie.
      Dim rng As Double = Double.MaxValue

      For Each channelActual As IOsiChannel In Me.OsiChannels
        If channelActual.xCur < rng Then
          result = channelActual
          rng = channelActual.xCur
        End If
      Next

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeXsync() As RangeF Implements ICsharpOsiControl.FindRangeXsync

      If Me.OsiChannels Is Nothing Then
        Return Nothing
      End If

      Dim result As RangeF

      ' The sentinels start at the opposite extremes so the first channel's bounds always replace
      ' them.
      Dim rangeMax As Double = Double.MinValue
      Dim rangeMin As Double = Double.MaxValue

      For Each channel As IOsiChannel In Me.OsiChannels
        Dim rng As RangeF = CType(channel, ICarSystem).RangeX
        ' A range with a negative Diff is reversed before its Min and Max are read. For example,
        ' channels with X ranges (0, 10) and (15, 5) have the second reversed first, and together
        ' they produce (0, 15).
        If rng.Diff < 0 Then rng.Reverse()
        If rng.Min < rangeMin Then
          rangeMin = rng.Min
        End If
        If rng.Max > rangeMax Then
          rangeMax = rng.Max
        End If
      Next

      ' A sentinel that is still unchanged means the loop saw no channel. In that case a new
      ' RangeF is returned instead of a range spanning the sentinels.
      If rangeMax = Double.MinValue Then
        result = New RangeF()
      ElseIf rangeMin = Double.MaxValue Then
        result = New RangeF()
      Else
        result = New RangeF(rangeMin, rangeMax)
      End If

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeXrightShiftedChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeXrightShiftedChannel

      Dim result As IOsiChannel = Nothing
      ' The largest RangeXshift wins, and the earliest channel is kept on a tie. Without a
      ' collection the result is Nothing.
      Dim rng As Double = Double.MinValue

      If Not Me.OsiChannels Is Nothing Then
        For Each channel As IOsiChannel In Me.OsiChannels
          If channel.RangeXshift > rng Then
            result = channel
            rng = channel.RangeXshift
          End If
        Next
      End If

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeXleftShiftedChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeXleftShiftedChannel

      Dim result As IOsiChannel = Nothing
      ' The smallest RangeXshift wins, and the earliest channel is kept on a tie.
      Dim rng As Double = Double.MaxValue

      If Not Me.OsiChannels Is Nothing Then
        For Each channel As IOsiChannel In Me.OsiChannels
          If channel.RangeXshift < rng Then
            result = channel
            rng = channel.RangeXshift
          End If
        Next
      End If

      Return result

    End Function

    ''' <inheritdoc/>
    Public Function FindRangeYwidestChannel() As IOsiChannel Implements ICsharpOsiControl.FindRangeYwidestChannel

      Dim result As IOsiChannel = Nothing
      Dim rng As New RangeF

      If Not Me.OsiChannels Is Nothing Then
        For Each channelActual As IOsiChannel In Me.OsiChannels
          ' Same rule as FindRangeXwidestChannel, applied to RangeY: the largest absolute Diff
          ' wins.
          If Math.Abs(CType(channelActual, ICarSystem).RangeY.Diff) > Math.Abs(rng.Diff) Then
            result = channelActual
            rng = CType(channelActual, ICarSystem).RangeY
          End If
        Next
      End If

      Return result

    End Function

    ''' <inheritdoc/>
    Public Overridable Sub DrawChannels() Implements ICsharpOsiControl.DrawChannels

      ' Nothing is drawn while the control is disabled or hidden. Each channel is handed the
      ' graphics object g through SetGraphics before DrawChannel, so every channel draws onto the
      ' control's current surface. The loop reads the field directly, so the collection must not
      ' be Nothing.
      If Me.Enabled AndAlso Me.Visible Then
        For Each channel As IOsiChannel In _osiChannelCollection
          CType(channel, ICarSystem).SetGraphics(g)
          channel.DrawChannel()
        Next
      End If

    End Sub

    ''' <inheritdoc/>
    Public Overridable Sub DrawTitles() Implements ICsharpOsiControl.DrawTitles

      If Me.Enabled AndAlso Me.Visible Then
        ' The X title is drawn before the Y title.
        Me.DrawTitleX()
        Me.DrawTitleY()
      End If

    End Sub

    ''' <inheritdoc/>
    Public Sub SetChannelsVisible(value As Boolean) Implements ICsharpOsiControl.SetChannelsVisible
      ' UniqueState.always falls into the Case Else branch of OsiChannels(unique), so this
      ' overload affects the full collection.
      SetChannelsVisible(DALDATOR.Core.Enums.UniqueState.always, value)
    End Sub

    ''' <inheritdoc/>
    Public Sub SetChannelsVisible(unique As UniqueState, value As Boolean) Implements ICsharpOsiControl.SetChannelsVisible

      Try

        ' Channel handlers are detached while Visible changes. The Finally block reattaches them
        ' even if setting Visible throws, and a single OnChannelVisibleChanged follows only after
        ' the loop completes.
        RemoveChannelsHandlers(unique)

        ' Each channel is cast to Control, so channels in this collection must be controls.
        For Each channel As Control In Me.OsiChannels(unique)
          channel.Visible = value
        Next

      Finally
        AddChannelsHandlers(unique)
      End Try

      OnChannelVisibleChanged(Me, System.EventArgs.Empty)
    End Sub

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannels As IOsiChannelCollection Implements ICsharpOsiControl.OsiChannels
      <DebuggerNonUserCode>
      Get
        Return _osiChannelCollection
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannelCount As Integer Implements ICsharpOsiControl.OsiChannelCount
      <DebuggerNonUserCode>
      Get
        ' A collection that was never created reports zero channels instead of throwing.
        If _osiChannelCollection Is Nothing Then
          Return 0
        End If
        Return _osiChannelCollection.Count
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannel(channelIndex As Integer) As IOsiChannel Implements ICsharpOsiControl.OsiChannel
      <DebuggerNonUserCode>
      Get

        ' A missing collection returns Nothing before the index is checked. Otherwise the valid
        ' indexes are 0 to Count-1, so with 3 channels, index 3 or -1 throws.
        If _osiChannelCollection Is Nothing Then Return Nothing
        If channelIndex < 0 Then Throw New ArgumentOutOfRangeException("channelIndex")
        If channelIndex > _osiChannelCollection.Count - 1 Then Throw New ArgumentOutOfRangeException("channelIndex")

        Return _osiChannelCollection.Item(channelIndex)

      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property FirstChannel As IOsiChannel Implements ICsharpOsiControl.FirstChannel

      <DebuggerNonUserCode>
      Get

        If Me.OsiChannels Is Nothing Then Return Nothing
        ' This check matters because OsiChannel(0) would throw ArgumentOutOfRangeException on an
        ' empty collection.
        If Me.OsiChannels.Count = 0 Then Return Nothing

        Return Me.OsiChannel(0)

      End Get

    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property LastChannel As IOsiChannel Implements ICsharpOsiControl.LastChannel

      <DebuggerNonUserCode>
      Get

        If Me.OsiChannels Is Nothing Then Return Nothing
        If Me.OsiChannels.Count = 0 Then Return Nothing

        ' The last valid index is Count-1; with 4 channels this reads index 3.
        Return Me.OsiChannel(Me.OsiChannels.Count - 1)

      End Get

    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannels(unique As UniqueState) As IOsiChannelCollection Implements ICsharpOsiControl.OsiChannels
      <DebuggerNonUserCode>
      Get
        ' The right and left states return their dedicated collections and throw
        ' ExParamNotSupportedException if that collection is Nothing. Every other state, including
        ' always, returns the full collection.
        Select Case unique
          Case DALDATOR.Core.Enums.UniqueState.right
            If _osiChannelCollection_right Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
            Return _osiChannelCollection_right
          Case DALDATOR.Core.Enums.UniqueState.left
            If _osiChannelCollection_left Is Nothing Then Throw New ExParamNotSupportedException(GetType(OsiChannelUniqueCollection).Name)
            Return _osiChannelCollection_left
          Case Else
            Return Me.OsiChannels
        End Select
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannelCount(unique As UniqueState) As Integer Implements ICsharpOsiControl.OsiChannelCount
      <DebuggerNonUserCode>
      Get
        ' Any ExParamNotSupportedException from OsiChannels(unique) propagates to the caller.
        Return Me.OsiChannels(unique).Count
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property OsiChannel(unique As UniqueState, channelIndex As Integer) As IOsiChannel Implements ICsharpOsiControl.OsiChannel
      <DebuggerNonUserCode>
      Get
        ' No index check is made here, so an out-of-range index behaves as the collection's Item
        ' does.
        Return Me.OsiChannels(unique).Item(channelIndex)
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property FirstChannel(unique As UniqueState) As IOsiChannel Implements ICsharpOsiControl.FirstChannel
      <DebuggerNonUserCode>
      Get
        ' The With block evaluates OsiChannels(unique) once, and an empty collection yields
        ' Nothing.
        With Me.OsiChannels(unique)
          If .Count = 0 Then
            Return Nothing
          End If
          Return .Items(0)
        End With
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property LastChannel(unique As UniqueState) As IOsiChannel Implements ICsharpOsiControl.LastChannel
      <DebuggerNonUserCode>
      Get
        With Me.OsiChannels(unique)
          If .Count = 0 Then
            Return Nothing
          End If
          Return .Items(.Count - 1)
        End With
      End Get
    End Property

    ''' <inheritdoc/>
    <DebuggerNonUserCode>
    Protected Overridable Function OnSelectedChannelChanging(ByVal e As SelectedChannelChangingEventArgs) As Boolean
      ' Handlers may set e.Cancel. Its value is read after all handlers have run, so True tells
      ' the caller that a handler asked to cancel the change.
      RaiseEvent _SelectedChannelChanging(Me, e)
      Return e.Cancel
    End Function

    ''' <inheritdoc/>
    <DebuggerNonUserCode>
    Protected Overridable Sub OnSelectedChannelChanged(ByVal e As SelectedChannelChangedEventArgs)
      RaiseEvent _SelectedChannelChanged(Me, e)
    End Sub

    ''' <inheritdoc/>
    Public ReadOnly Property SelectedChannel() As IOsiChannel Implements ICsharpOsiControl.SelectedChannel
      <DebuggerNonUserCode>
      Get
        ' The always state returns _lastSelectedChannel without inspecting the channels' Selected
        ' flags.
        Return Me.SelectedChannel(DALDATOR.Core.Enums.UniqueState.always)
      End Get
    End Property

    ''' <inheritdoc/>
    Public ReadOnly Property SelectedChannel(unique As UniqueState) As IOsiChannel Implements ICsharpOsiControl.SelectedChannel
      <DebuggerNonUserCode>
      Get
        Select Case unique
          Case DALDATOR.Core.Enums.UniqueState.always
            Return _lastSelectedChannel

          Case Else
            If _osiChannelCollection Is Nothing Then Return Nothing
            ' For left or right, SameScalingChannel(unique) is preferred when it is selected;
            ' otherwise the first selected channel of that collection is returned. If
            ' SameScalingChannel is Nothing, the result is Nothing even when some other channel is
            ' selected.
            If Me.SameScalingChannel(unique) Is Nothing Then Return Nothing
            If Me.SameScalingChannel(unique).Selected Then Return Me.SameScalingChannel(unique)

            For Each channelActual As IOsiChannel In Me.OsiChannels(unique)
              If channelActual.Selected Then Return channelActual
            Next

        End Select

        ' Reached when no channel in the chosen collection is selected.
        Return Nothing
      End Get
    End Property

#End Region

  End Class
End Namespace
