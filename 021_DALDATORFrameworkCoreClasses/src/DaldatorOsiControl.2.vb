' Partial class of an oscilloscope-style zoom control that works across its OsiChannels
' collection. It re-raises channel events with the control as sender, and scans the channels for
' extremes of X range, current position, shift and Y range. It also sets one visibility flag on
' every channel and tracks whether the selected channel is focused. Its largest part copies the
' visible data of an open online control into a history viewer. That copy blocks the source point
' arrays, snapshots them into OsiHistoryData, opens or refreshes the target, and unblocks before
' HistoryCopied is raised on both controls.
Imports System.ComponentModel

Imports DALDATOR.Framework
Imports DALDATOR.Framework.Core
Imports DALDATOR.Framework.Core.Classes.GdiControl
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Extentions
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Methods
Imports DALDATOR.Framework.Core.Nativ
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.TypeConverter

Namespace DALDATOR.Framework.Core.Classes
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), _
ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png"), _
DebuggerDisplay("{ToString}")> _
Partial Public Class DaldatorOsiControl
  Inherits DaldatorZoomControl
  Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region "Events only for C# Clients"

  Public Event _RangeXcountedChanged As IOsiControl._RangeXcountedChangedEventHandler Implements IOsiControl._RangeXcountedChanged

  ''' <summary>
  ''' The EventArgs argument is ignored. A sender that is not an IOsiChannel still raises the event,
  ''' but with a Nothing channel in the arguments, so handlers must allow for that.
  ''' </summary>
  Protected Friend Overridable Sub OnChannelVisibleChanged(sender As Object, e As System.EventArgs)

    If TypeOf sender Is IOsiChannel Then

      RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(DirectCast(sender, IOsiChannel)))
    Else

      RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(Nothing))
    End If
  End Sub

  Public Event _ChannelVisibleChanged As IOsiControl._ChannelVisibleChangedEventHandler Implements IOsiControl._ChannelVisibleChanged

  ''' <summary>
  ''' Handlers receive the channel's own event arguments unchanged, but the sender is this control
  ''' rather than the channel.
  ''' </summary>
  <DebuggerNonUserCode()> _
  Protected Overridable Sub OnChannelSampled(sender As Object, e As OsiChannelSampleEventArgs)

    RaiseEvent _Sampled(Me, e)
  End Sub

  Public Event _Sampled As IOsiControl._SampledEventHandler Implements IOsiControl._Sampled

  <DebuggerNonUserCode()> _
  Protected Overridable Sub OnChannelShiftChanged(sender As Object, e As OsiChannelShiftChangedEventArgs)

    RaiseEvent _ShiftChanged(Me, e)
  End Sub

  Public Event _ShiftChanged As IOsiControl._ShiftChangedEventHandler Implements IOsiControl._ShiftChanged

  ''' <summary>
  ''' The channel sender is dropped. The arguments go through the control's own range-text
  ''' notification.
  ''' </summary>
  <DebuggerNonUserCode()> _
  Protected Overridable Sub OnChannelRangeTextChanged(sender As Object, e As CarSystemEventArgs)

    OnRangeTextChanged(e)
  End Sub

  <DebuggerNonUserCode()> _
  Protected Overridable Sub OnChannelRangeUnitChanged(sender As Object, e As CarSystemEventArgs)

    OnRangeUnitChanged(e)
  End Sub


#End Region
#Region "ManusSachen"

#Region "Find RangeX"
  ''' <summary>
  ''' Compares channels by absolute Diff, so reversed ranges count by their width. For example,
  ''' ranges with Diff -8 and 5 give the -8 channel. The test is strict, so on ties the earlier
  ''' channel is kept. An empty collection returns Nothing.
  ''' </summary>
  Public Function FindRangeXwidestChannel() As IOsiChannel Implements IOsiControl.FindRangeXwidestChannel

    Dim resultChannel As IOsiChannel = Nothing
    Dim diffX As RangeF = Nothing

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If Math.Abs(osiChannel.RangeX.Diff()) > Math.Abs(diffX.Diff()) Then

        resultChannel = osiChannel
        diffX = osiChannel.RangeX
      End If
    Next

    Return resultChannel
  End Function

  ''' <summary>
  ''' Picks the channel with the largest xCur. It starts from Double.MinValue, so any finite value
  ''' qualifies and ties keep the first channel. A missing or empty collection yields Nothing.
  ''' </summary>
  Public Function FindRangeXforeChannel() As IOsiChannel Implements IOsiControl.FindRangeXforeChannel
    Dim resultChannel As IOsiChannel = Nothing
    Dim maxX As Double = Double.MinValue

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If osiChannel.xCur > maxX Then

        resultChannel = osiChannel
        maxX = osiChannel.xCur
      End If
    Next

    Return resultChannel
  End Function

  ''' <summary>
  ''' Mirror of FindRangeXforeChannel, picking the smallest xCur and starting from Double.MaxValue.
  ''' </summary>
  Public Function FindRangeXbackChannel() As IOsiChannel Implements IOsiControl.FindRangeXbackChannel

    Dim resultChannel As IOsiChannel = Nothing
    Dim minX As Double = Double.MaxValue

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If osiChannel.xCur < minX Then

        resultChannel = osiChannel
        minX = osiChannel.xCur
      End If
    Next

    Return resultChannel
  End Function

  ''' <summary>
  ''' Builds one range covering every channel's X range. For example, channels spanning 2..10 and
  ''' 5..20 give 2..20.
  ''' </summary>
  Public Function FindRangeXsync() As RangeF Implements IOsiControl.FindRangeXsync

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    Dim maxX As Double = Double.MinValue
    Dim minX As Double = Double.MaxValue

    For Each osiChannel As IOsiChannel In OsiChannels

      Dim rangeX As RangeF = osiChannel.RangeX

      ' A range with a negative Diff is reversed on the local copy, so its Min and Max are read in
      ' ascending order.
      If osiChannel.RangeX.Diff() < 0 Then

        rangeX.Reverse()
      End If

      If rangeX.Min < minX Then

        minX = rangeX.Min
      End If

      If rangeX.Max > maxX Then

        maxX = rangeX.Max
      End If
    Next

    ' Both sentinels stay untouched only when no channel was visited, and then an empty RangeF is
    ' returned.
    If maxX = Double.MinValue OrElse minX = Double.MaxValue Then

      Return New RangeF
    End If

    Return New RangeF(minX, maxX)
  End Function


  ''' <summary>
  ''' Returns the channel with the greatest RangeXshift. Ties keep the first channel, and an empty
  ''' collection gives Nothing.
  ''' </summary>
  Public Function FindRangeXrightShiftedChannel() As IOsiChannel Implements IOsiControl.FindRangeXrightShiftedChannel

    Dim resultChannel As IOsiChannel = Nothing
    Dim maxX As Double = Double.MinValue

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If osiChannel.RangeXshift > maxX Then

        resultChannel = osiChannel
        maxX = osiChannel.RangeXshift
      End If
    Next

    Return resultChannel
  End Function

  ''' <summary>
  ''' Returns the channel with the smallest RangeXshift, using the same tie and empty rules as the
  ''' right-shift search.
  ''' </summary>
  Public Function FindRangeXleftShiftedChannel() As IOsiChannel Implements IOsiControl.FindRangeXleftShiftedChannel

    Dim resultChannel As IOsiChannel = Nothing
    Dim minX As Double = Double.MaxValue

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If osiChannel.RangeXshift < minX Then

        resultChannel = osiChannel
        minX = osiChannel.RangeXshift
      End If
    Next

    Return resultChannel
  End Function


#End Region
#Region "Find Rangey"

  ''' <summary>
  ''' Y-axis counterpart of FindRangeXwidestChannel, with the same absolute-width comparison and
  ''' first-wins ties.
  ''' </summary>
  Public Function FindRangeYwidestChannel() As IOsiChannel Implements IOsiControl.FindRangeYwidestChannel

    Dim resultChannel As IOsiChannel = Nothing
    Dim diffY As RangeF = Nothing

    If OsiChannels Is Nothing Then

      Return Nothing
    End If

    For Each osiChannel As IOsiChannel In OsiChannels

      If Math.Abs(osiChannel.RangeY.Diff()) > Math.Abs(diffY.Diff()) Then

        resultChannel = osiChannel
        diffY = osiChannel.RangeY
      End If
    Next

    Return resultChannel
  End Function

#End Region

#End Region
#Region "ChannelManagment"


#Region "Flags"

  ''' <summary>
  ''' The getter reports the first channel flag that is not Undefined, so mixed flags show only the
  ''' first one found. It returns Undefined when every channel is Undefined or there are no
  ''' channels.
  ''' </summary>
  Public Overridable Property FlagVisible() As OsiFlagParam Implements IOsiControl.FlagVisible
    Get

      For Each chn As IOsiChannel In OsiChannels

        Dim flag = chn.FlagVisible

        If flag <> OsiFlagParam.Undefined Then

          Return flag
        End If
      Next

      Return OsiFlagParam.Undefined
    End Get
    Set(value As OsiFlagParam)
      SetFlagVisible(value)
    End Set
  End Property

  ''' <summary>
  ''' Every channel is assigned, even after a difference is found. OrElse only skips the comparison
  ''' once retVal is already True. The result is True if at least one channel changed, and False for
  ''' no channels.
  ''' </summary>
  Public Overridable Function SetFlagVisible(value As OsiFlagParam) As Boolean Implements IOsiControl.SetFlagVisible

    Dim retVal As Boolean = False
    For Each chn As IOsiChannel In OsiChannels

      retVal = retVal OrElse chn.FlagVisible <> value

      chn.FlagVisible = value
    Next

    Return retVal
  End Function


#End Region
#Region "SelectedChannel"

  ''' <summary>
  ''' An unchanged value returns False with no side effects. A real change first unfreezes the zoom,
  ''' then stores the value and raises the event, so handlers see the new state.
  ''' </summary>
  Public Overridable Function SetSelectedChannelFocused(value As Boolean) As Boolean Implements IOsiControl.SetSelectedChannelFocused

    If _selectedChannelFocused = value Then

      Return False
    End If

    SetZoomFreezed(False)

    _selectedChannelFocused = value

    OnSelectedChannelFocusedChanged(System.EventArgs.Empty)

    Return True
  End Function

  ''' <summary>
  ''' Replaces a same-scaling selection in the given unique group with that group's first channel.
  ''' The count check keeps index 0 valid.
  ''' </summary>
  Private Sub deselectSameScaling(unique As UniqueState)

    If SameScalingSelected(unique) AndAlso OsiChannelCount(unique) > 0 Then

      SelectChannel(OsiChannel(unique, 0))
    End If

  End Sub


  Public ReadOnly Property SelectedChannelFocused() As Boolean Implements IOsiControl.SelectedChannelFocused
    <DebuggerNonUserCode()> _
    Get

      Return _selectedChannelFocused
    End Get
  End Property

  '* Event Selected
  Protected Overridable Sub OnSelectedChannelFocusedChanged(e As System.EventArgs)

    RaiseEvent _SelectedChannelFocusedChanged(Me, e)
  End Sub

  Public Event _SelectedChannelFocusedChanged As IOsiControl._SelectedChannelFocusedChangedEventHandler Implements IOsiControl._SelectedChannelFocusedChanged


#End Region

#End Region
#Region "History Handling"

  ''' <summary>
  '''  Kopiert die Sichtbareen Bereiche in einen Zeitreihenchart
  ''' </summary>
  ''' <returns>Target COntrol</returns>
  ''' <remarks></remarks>
  Public Overridable Function CopyHistory() As IOsiControl Implements IOsiControl.CopyHistory

    ' All public CopyHistory overloads end in the three-argument version. A Nothing target there
    ' makes the source create a new viewer.
    Return CopyHistory(Me, Nothing, Me.OnlineHistoryAutoSource)
  End Function

  ''' <summary>
  '''  Kopiert die Sichtbareen Bereiche in einen Zeitreihenchart
  ''' </summary>
  ''' <param name="toHistoryControl">das Target Control</param>
  ''' <returns> toHistoryControl</returns>
  ''' <remarks></remarks>
  Public Overridable Function CopyHistory( _
                          toHistoryControl As IOsiControl) As IOsiControl Implements IOsiControl.CopyHistory

    Return CopyHistory(Me, toHistoryControl, Me.OnlineHistoryAutoSource)
  End Function

  ''' <summary>
  ''' The default source comes from sourceControl's OnlineHistoryAutoSource, not from this
  ''' instance's.
  ''' </summary>
  Protected Overridable Function CopyHistory( _
                              sourceControl As IOsiControl, _
                              targetHistoryControl As IOsiControl) As IOsiControl Implements IOsiControl.CopyHistory

    Return CopyHistory(sourceControl, targetHistoryControl, sourceControl.OnlineHistoryAutoSource)
  End Function

  ''' <summary>
  '''  Kopiert die Sichtbareen Bereiche in einen Zeitreihenchart
  ''' </summary>
  ''' <param name="historySource">Horizontale Range X  Achse</param>
  ''' <returns>Target COntrol</returns>
  ''' <remarks></remarks>
  Public Overridable Function CopyHistory( _
                              historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory

    Return CopyHistory(Me, Nothing, historySource)
  End Function


  ''' <summary>
  '''  Kopiert die Sichtbareen Bereiche in einen Zeitreihenchart
  ''' </summary>
  ''' <param name="toHistoryControl">das Target Control</param>
  ''' <param name="historySource">Horizontale Range X  Achse</param>
  ''' <returns>Target COntrol</returns>
  ''' <remarks></remarks>
  Public Overridable Function CopyHistory( _
                              toHistoryControl As IOsiControl, _
                              historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory

    Return CopyHistory(Me, toHistoryControl, historySource)
  End Function

  Protected Overridable Function CopyHistory( _
                              sourceControl As IOsiControl, _
                              targetHistoryControl As IOsiControl, _
                              historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory

    ' Only RangeXcounted falls through to the copy. Every other source throws ArgumentException
    ' naming historySource before anything is touched.
    Select Case historySource

      Case OsiHistorySource.RangeXcounted
      Case Else

        Throw New ArgumentException(New ArgumentException().Message, "historySource")
    End Select

    ' Runs before any viewer is created. A closed source throws ExOsiClosedException, and a source
    ' without OnlineData throws ExOsiHistoryNotSupportedException.
    sourceControl.CheckHistorySupport()

    If targetHistoryControl Is Nothing Then

      targetHistoryControl = sourceControl.CreateHistoryViewer()
    End If


    Try
      Dim startDate As DateTime = DateTime.Now
      Dim limitDate As DateTime = startDate.AddSeconds(5)

      ' If any channel is removing points, the method returns early. It copies no data and raises
      ' no HistoryCopied event, although a freshly created viewer is still returned.
      For Each osiChn As IOsiChannel In sourceControl.OsiChannels

        If osiChn.Points.Removing Then

          Return targetHistoryControl
        End If
      Next

      ' Blocking before building OsiHistoryData keeps the snapshot consistent. The outer Finally
      ' unblocks on every exit, including exceptions from Open or SetPoints.
      sourceControl.BlockPointArrays()

      Dim data As New OsiHistoryData(sourceControl)

      ' The existing viewer is refreshed in place only when it is open and its history came from
      ' this same source. In every other case it is closed and reopened with the new data. The
      ' DirectCast requires the target to be a DaldatorOsiControl.
      If (targetHistoryControl.IsOpen AndAlso Not targetHistoryControl.HistoryData Is Nothing AndAlso _
            targetHistoryControl.HistoryData.SourceOnlineControl Is sourceControl) Then

        DirectCast(targetHistoryControl, DaldatorOsiControl).RefreshHistory(data)
      Else

        targetHistoryControl.Close()
        targetHistoryControl.Open(data)
      End If


      ' Each target channel's old points are disposed before the snapshot array at the same index
      ' replaces them. The loop runs over the source channel count, so the target needs at least
      ' that many channels.
      If data.HistoryRamSampleCount > 0 Then

        For i As Integer = 0 To sourceControl.OsiChannelCount - 1

          targetHistoryControl.OsiChannel(i).Points.Dispose()

          targetHistoryControl.OsiChannel(i).SetPoints(data.HistoryRamPointArrays(i))
        Next
      End If

      With targetHistoryControl

        ' The Finally guarantees DeForceNextSetXXX runs even if SetRangeXcounted throws, so the
        ' forced state cannot leak into later set calls.
        If .RangeXcounted Then

          Try

            .ForceNextSetXXX()
            .SetRangeXcounted(True)
          Finally

            .DeForceNextSetXXX()
          End Try
        End If

      End With

      data = Nothing
    Finally

      sourceControl.UnBlockPointArrays()
    End Try

    ' Raised only after the source is unblocked, and only on the full copy path.
    RaisHistoryCopied(sourceControl, targetHistoryControl)

    Return targetHistoryControl
  End Function


  ''' <summary>
  ''' Sets the X start to the history start date and gives every channel a range from 0 to the span
  ''' in milliseconds. For example, a 2.5-second history gives RangeF(0, 2500). CInt throws
  ''' OverflowException for spans over Integer.MaxValue milliseconds, about 24.8 days.
  ''' </summary>
  Public Sub SetHistoryData(historyData As OsiHistoryData)

    Dim historyRamStartDate As DateTime = historyData.HistoryRamStartDate
    Dim historyRamMilliSecs As Integer = CInt((historyData.HistoryRamEndDate - historyData.HistoryRamStartDate).TotalMilliseconds)

    SetRangeXstartDate(historyRamStartDate)
    SetRangeXtotalClip()

    For Each chn As IOsiChannel In OsiChannels

      chn.SetRangeX(New RangeF(0, historyRamMilliSecs))
    Next
  End Sub


  ''' <summary>
  ''' The closed check comes first, so a closed control without online data reports
  ''' ExOsiClosedException.
  ''' </summary>
  Protected Overridable Sub CheckHistorySupport() Implements IOsiControl.CheckHistorySupport

    If Not IsOpen Then

      Throw New ExOsiClosedException()
    ElseIf OnlineData Is Nothing Then

      Throw New ExOsiHistoryNotSupportedException()
    End If
  End Sub

  ''' <summary>
  ''' The new control is not open. CopyHistory therefore takes its Close and Open branch for it.
  ''' </summary>
  Protected Overridable Function CreateHistoryViewer() As IOsiControl Implements IOsiControl.CreateHistoryViewer

    Return New DaldatorOsiControl()
  End Function

  ''' <summary>
  ''' Non-Nothing only when the offline data is an OsiHistoryData. Any other offline data, or none,
  ''' yields Nothing.
  ''' </summary>
  Public Overridable ReadOnly Property HistoryData() As OsiHistoryData Implements IOsiControl.HistoryData
    <DebuggerNonUserCode()> _
    Get

      If TypeOf OfflineData Is OsiHistoryData Then

        Return DirectCast(OfflineData, OsiHistoryData)
      End If
      Return Nothing
    End Get
  End Property


  Protected Overridable ReadOnly Property OnlineHistoryAutoSource() As OsiHistorySource Implements IOsiControl.OnlineHistoryAutoSource
    Get

      Return 1
    End Get
  End Property

  ''' <summary>
  ''' One OsiHistoryCopiedEventArgs instance is shared by both controls' handlers.
  ''' </summary>
  Protected Sub RaisHistoryCopied(onlineControl As IOsiControl, historyControl As IOsiControl)

    Dim e As New OsiHistoryCopiedEventArgs(onlineControl, historyControl)

    ' The source is notified before the viewer. Both controls must be DaldatorOsiControl for the
    ' DirectCast to succeed.
    If onlineControl IsNot Nothing Then

      DirectCast(onlineControl, DaldatorOsiControl).OnHistoryCopied(e)
    End If

    If historyControl IsNot Nothing Then

      DirectCast(historyControl, DaldatorOsiControl).OnHistoryCopied(e)
    End If

    e = Nothing
  End Sub

  Protected Overridable Sub OnHistoryCopied(e As OsiHistoryCopiedEventArgs)

    RaiseEvent _HistoryCopied(Me, e)
  End Sub

  Public Event _HistoryCopied As IOsiControl._HistoryCopiedEventHandler Implements IOsiControl._HistoryCopied

  ''' <summary>
  ''' Both a Nothing argument and a closed or non-history control throw ExOsiClosedException. The
  ''' range updates repeat SetHistoryData's.
  ''' </summary>
  Friend Function RefreshHistory(newHistoryData As OsiHistoryData) As IOsiControl

    If newHistoryData Is Nothing Then

      Throw New ExOsiClosedException()
    ElseIf Not IsOpen OrElse HistoryData Is Nothing Then

      Throw New ExOsiClosedException()
    End If

    Dim historyRamStartDate As DateTime = newHistoryData.HistoryRamStartDate
    Dim historyRamMilliSecs As Integer = CInt((newHistoryData.HistoryRamEndDate - newHistoryData.HistoryRamStartDate).TotalMilliseconds)

    SetRangeXstartDate(historyRamStartDate)
    SetRangeXtotalClip()

    For Each chn As IOsiChannel In OsiChannels

      chn.SetRangeX(New RangeF(0, historyRamMilliSecs))
    Next

    ' The old offline data is captured before SetOfflineData replaces it, so deleteOpenData
    ' receives the previous object rather than the new one. Passing the same instance skips the
    ' swap.
    If HistoryData IsNot newHistoryData Then

      Dim oldOffline As OsiOfflineData = _offlineData

      SetOfflineData(newHistoryData)

      deleteOpenData(oldOffline)
    End If

    Return Me
  End Function

  ''' <summary>
  ''' Re-copies from the recorded online source into this control. Because this control is open and
  ''' its history points to that source, CopyHistory refreshes in place instead of reopening.
  ''' </summary>
  Public Overridable Function RefreshHistory() As IOsiControl Implements IOsiControl.RefreshHistory

    If HistoryData Is Nothing Then

      Throw New ExNullParamException("HistoryData")
    ElseIf HistoryData.SourceOnlineControl Is Nothing Then

      Throw New ExNullParamException("HistoryData.SourceOnlineViewer")
    Else

      Return CopyHistory(HistoryData.SourceOnlineControl, Me)
    End If
  End Function


#End Region
#Region "Fields"

  ''' <summary>
  ''' Declared WithEvents, so Handles clauses can bind to the events of whichever control is
  ''' assigned.
  ''' </summary>
  Private WithEvents _osiControl As IOsiControl

#End Region
End Class
End Namespace
