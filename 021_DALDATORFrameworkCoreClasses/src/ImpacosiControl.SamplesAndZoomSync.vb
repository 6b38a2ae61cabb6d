' Feeds samples into the control's channels, writes each received sample to a data logger,
' forwards multi-channel settings to the channels and keeps every channel's zoom in step with the
' control's own zoom. Samples arrive either one by one (SetSample, SpreadSample) or as an array
' with one entry per channel that handelnewSamples routes by position. Most aggregate properties
' read the first enabled channel and write every enabled channel. When the zoom syncs, the
' control's zoom range is converted into each channel's coordinates through its CarSystemRenderer.
' The new zoom width is then compared with the last stored width to raise zoom-in, zoom-out or
' moved events.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.CONSTANTs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.GUI.Serialization
Imports DALDATOR.Framework.Core.Classes
Imports System.Drawing.Design
Imports DALDATOR.Framework.Core.Reflection

Namespace DALDATOR.Framework.Core.Classes

  Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl, IFotGraphControl, IOsiControl

#Region "methods"

    ''' <summary>
    ''' Returns a plain new instance of this class; subclasses override it to supply their own
    ''' viewer type.
    ''' </summary>
    Protected Overridable Function CreateHistoryViewer() As IOsiControl Implements IOsiControl.CreateHistoryViewer
      Return New ImpacosiControl
    End Function

#End Region

#Region "properties"


    Public Overridable ReadOnly Property HistoryData() As OsiHistoryData Implements DALDATOR.Core.INTERFACEs.IOsiControl.HistoryData
      <DebuggerNonUserCode()> _
      Get
        ' Gives back OfflineData only when it holds history data; any other offline data, or none,
        ' yields Nothing.
        If TypeOf OfflineData Is OsiHistoryData Then
          Return DirectCast(OfflineData, OsiHistoryData)
        End If
        Return Nothing
      End Get
    End Property

    Protected Overridable ReadOnly Property OnlineHistoryAutoSource() As OsiHistorySource Implements IOsiControl.OnlineHistoryAutoSource
      Get
        Return OsiHistorySource.History
      End Get
    End Property

#End Region

#Region "Methods"


#Region "History"

    ''' <summary>
    ''' One event-args object is shared by both controls. A non-Nothing argument must be an
    ''' ImpacosiControl, or the DirectCast throws InvalidCastException; a Nothing argument is
    ''' skipped.
    ''' </summary>
    Protected Overloads Sub RaisHistoryCopied(ByVal onlineControl As IOsiControl, ByVal historyControl As IOsiControl)
      Dim e As OsiHistoryCopiedEventArgs = New OsiHistoryCopiedEventArgs(onlineControl, historyControl)
      If onlineControl IsNot Nothing Then
        DirectCast(onlineControl, ImpacosiControl).OnHistoryCopied(e)
      End If
      If historyControl IsNot Nothing Then
        DirectCast(historyControl, ImpacosiControl).OnHistoryCopied(e)
      End If
      e = Nothing
    End Sub

    Protected Overridable Sub OnHistoryCopied(ByVal e As OsiHistoryCopiedEventArgs)
      ' The sender is this control, so a handler on either side can tell which control is
      ' reporting.
      RaiseEvent _HistoryCopied(Me, e)
    End Sub

#End Region

#End Region

#Region "IPointHistoryControl"

    Public Event _HistoryCopied(ByVal sender As Object, ByVal e As OsiHistoryCopiedEventArgs) Implements DALDATOR.Core.INTERFACEs.IOsiControl._HistoryCopied


#Region "properties"

    Public ReadOnly Property SampleRate() As Double Implements DALDATOR.Core.INTERFACEs.IOsiControl.SampleRate
      Get
        ' The loop returns on its first pass, so the value comes from the first enabled channel;
        ' with no enabled channel the rate is 0.
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return channel.SampleRate
        Next
        Return 0
      End Get
    End Property

#End Region


#End Region

#Region "IPointStreamWriter"

#Region "fields"

    ''' <summary>
    ''' The logger receives headers and samples; _sampleCounter is the current row number;
    ''' _nextUpdateDate limits how often the header is rewritten.
    ''' </summary>
    Private _dataLogger As IPointStreamDataLogger
    Private _sampleCounter As Integer
    Private _nextUpdateDate As Date

#End Region


#Region "properties"


    Private Sub onOpened_DataLogger_eachSample()
      ' A zero counter makes the next saveSample write the header first, and Date.MinValue lets
      ' the first throttled header update happen at once.
      _sampleCounter = 0
      _nextUpdateDate = Date.MinValue
    End Sub

    Private Sub onClosed_DataLogger_eachSample()
      _sampleCounter = 0
      _nextUpdateDate = Date.MinValue
    End Sub

#End Region

#Region "methods"

    Private Sub saveSample(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)


      ' i is the 1-based channel position; IndexOf gives -1 for an unknown channel, so i = 0 means
      ' the sample is ignored.
      Dim i As Integer = OsiChannels.IndexOf(e.Channel) + 1
      If i = 0 Then
        Exit Sub
      End If

      Dim startDate As Date = e.Channel.RangeXstartDate
      Dim endDate As Date = startDate
      ' The sample's X is taken as milliseconds after the channel's start, e.g. X = 1500 gives an
      ' end date 1.5 s after startDate.
      endDate = endDate.AddMilliseconds(e.Sample.X)

      If _sampleCounter = 0 Then
        _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, startDate, endDate)
      End If


      ' Only channel 1 advances the row, so the samples of all channels in one round share a row
      ' number; this relies on channel 1 arriving first in each round.
      If i = 1 Then
        _sampleCounter += 1
      End If

      _dataLogger.WriteStreamSample(sender, i, _sampleCounter, e.Sample.X, e.Sample.Y)

      ' The header is refreshed at most once per DateEx.MillisecondProSecond milliseconds, and
      ' only on the last channel's sample, so the row count it records covers complete rows.
      If Date.Now > _nextUpdateDate Then
        If i = OsiChannelCount Then
          _nextUpdateDate = Date.Now.AddMilliseconds(DateEx.MillisecondProSecond)
          _dataLogger.WriteStreamHeader(Me, OnlineData, _sampleCounter, startDate, endDate)
        End If
      End If

    End Sub

#End Region

#End Region

#Region "ICarSystemSample"

#Region "Properties"

    Public Property RangeXshiftShadow() As Double Implements IOsiControl.RangeXshiftShadow
      Get
        ' Reads from the first enabled channel; with none, Nothing becomes 0 for a Double. The
        ' setter assigns every enabled channel.
        For Each oC As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return oC.RangeXshiftShadow
        Next
        Return Nothing
      End Get
      Set(ByVal value As Double)
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          channel.RangeXshiftShadow = value

        Next
      End Set
    End Property

    Public Sub SetRangeXshiftShadow(ByVal value As Double) Implements IOsiControl.SetRangeXshiftShadow
      ' Unlike the property setter, this calls each channel's own Set method rather than assigning
      ' its property.
      For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
        channel.SetRangeXshiftShadow(value)
      Next
    End Sub

    Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean Implements IOsiControl.RangeXshiftShadowingRunning
      Get
        ' Taken from the first enabled channel only; False when no channel is enabled.
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return channel.RangeXshiftShadowingRunning
        Next
        Return False
      End Get
    End Property

    Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean Implements IOsiControl.RangeXshiftShadowingVisible
      Get
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return channel.RangeXshiftShadowingVisible
        Next
        Return False
      End Get
    End Property


    Public Property PointHistoryInterval() As Double Implements IOsiControl.PointHistoryInterval
      Get
        ' First enabled channel's value, or 0 when none is enabled; the setter writes every
        ' enabled channel.
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return channel.PointHistoryInterval
        Next
        Return Nothing
      End Get
      Set(ByVal value As Double)
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          channel.PointHistoryInterval = value
        Next
      End Set
    End Property

    Public ReadOnly Property PointHistoryVisible() As Boolean Implements IOsiControl.PointHistoryVisible
      Get
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          Return channel.PointHistoryVisible
        Next
        Return False
      End Get
    End Property

#End Region

#Region "Methods"

    Public Sub SetPointHistoryInterval(ByVal value As Double) Implements IOsiControl.SetPointHistoryInterval
      For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
        channel.SetPointHistoryInterval(value)
      Next
    End Sub

#End Region

#End Region

#Region "IPointSample"

#Region "RangeXtimeShifting"

#Region "Methods"


    Public Overridable Sub SetSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single) Implements IOsiControl.SetSample
      ' Clearing _spreadSampleCalled records that the latest sample was stored without spreading.
      ' channelIndex is 0-based, while the pause state takes a 1-based index, hence the + 1.
      If IsOpen = False Then Throw New ExOsiClosedException
      _spreadSampleCalled = False
      OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)
      If _pause IsNot Nothing Then setStatePauseSample(channelIndex + 1, sampleDate)
    End Sub

    Public Overridable Sub SetSamples(ByVal sampleArray() As OsiDateSample) Implements IOsiControl.SetSamples
      handelnewSamples(sampleArray, OsiSamplingMode.SetSample)
    End Sub

    Public Overridable Sub SpreadSamples(ByVal sampleArray() As OsiDateSample) Implements IOsiControl.SpreadSamples
      handelnewSamples(sampleArray, OsiSamplingMode.SpreadSample)
    End Sub

    ''' <summary>
    ''' Each array position is a channel index, so the length must equal the channel count. Null or
    ''' wrongly sized input throws before any channel changes.
    ''' </summary>
    Private Sub handelnewSamples(ByVal sampleArray() As OsiDateSample, ByVal samplingMode As OsiSamplingMode)

      If sampleArray Is Nothing Then Throw New ExNullParamException("sampleArray")
      If sampleArray.Length <> OsiChannelCount Then
        Throw New ArgumentException("Samples lenght must be similar to channels length. Reasone: correct index is required.")
      End If


      Dim nullSample As New OsiDateSample()
      Dim sample As OsiDateSample

      For index = 0 To sampleArray.Length - 1
        sample = sampleArray(index)
        ' An entry equal to a default sample stores nothing. It shifts the channel instead:
        ' without a date when its ticks are 0, or to the entry's date when its value is NaN.
        If sample = nullSample Then
          If sample.Date.Ticks = 0 Then
            OsiChannel(index).ShiftSamples()
          ElseIf Single.IsNaN(sample.Value) Then
            OsiChannel(index).ShiftSamples(sample.Date)
          End If
          Continue For
        End If
        ' In spread mode every entry also recomputes the spread range before its sample is stored.
        Select Case samplingMode
          Case OsiSamplingMode.SetSample
            SetSample(index, sample.Date, sample.Value)
          Case OsiSamplingMode.SpreadSample
            SpreadSample(index, sample.Date, sample.Value)
        End Select
      Next

    End Sub


    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
      ' Channels are drawn first, so the titles are painted on top of them.
      DrawChannels()
      DrawTitles()
    End Sub

    Public Overridable Sub SpreadSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single) Implements IOsiControl.SpreadSample
      If IsOpen = False Then Throw New ExOsiClosedException
      ' Unlike SetSample, the spread range is recomputed before storing, so the new sample lands
      ' inside the spread window.
      _spreadSampleCalled = True
      spreadRangeX()
      OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)
      If _pause IsNot Nothing Then setStatePauseSample(channelIndex + 1, sampleDate)
    End Sub

    ''' <summary>
    ''' For each channel, the spread width is its X range, shifted by the current spread maximum,
    ''' minus the milliseconds elapsed since its start (the base start when RangeXcounted) plus 10.
    ''' The width is clamped at 0 and applied as (0, -width). Example: Diff 10000 with 3990 ms
    ''' elapsed gives 10000 - 4000 = 6000, so the spread becomes (0, -6000).
    ''' </summary>
    Private Sub spreadRangeX()
      Dim _rangeXbase As Double
      Dim _rangeXdiff As RangeF
      Dim counted As Boolean
      Dim spreadWidth As Double

      Dim i As Integer = 0
      counted = RangeXcounted
      For Each oC As IOsiChannel In OsiChannels
        ' When the enumerated channel is not the one at index i, spreadWidth keeps the previous
        ' channel's value, or 0 on the first pass.
        If Object.ReferenceEquals(oC, OsiChannel(i)) = True Then
          _rangeXbase = DirectCast(oC, ICarSystem).RangeXspread.Max
          _rangeXdiff = DirectCast(oC, ICarSystem).RangeX + New RangeF(0, -1 * _rangeXbase)
          If counted Then
            spreadWidth = (System.DateTime.Now - oC.RangeXstartDatebase).TotalMilliseconds + 10
          Else
            spreadWidth = (System.DateTime.Now - DirectCast(oC, ICarSystem).RangeXstartDate).TotalMilliseconds + 10
          End If
          spreadWidth = _rangeXdiff.Diff - spreadWidth
        End If
        spreadWidth = If(spreadWidth > 0, spreadWidth, 0)
        DirectCast(oC, ICarSystem).SetRangeXspread(New RangeF(0, -1 * spreadWidth))
        i += 1
      Next
    End Sub

#End Region

#End Region

#Region "RangeXtimeShifting"

#End Region

#End Region

#Region "IDrawPoints"

    Protected Friend Overridable Property DrawPoints_MouseMovement() As Boolean Implements IOsiControl.DrawPoints_MouseMovement
      Get
        For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
          ' The first enabled channel's renderer must be a CarSystemRenderer. With no enabled
          ' channel the Assert fires in debug builds and False is returned.
          Return CType(DirectCast(channel, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement
        Next
        System.Diagnostics.Debug.Assert(False)
        Return Nothing
      End Get
      Set(ByVal Value As Boolean)
        SetDrawPoints_MouseMovement(Value)
      End Set
    End Property

    Protected Friend Overridable Function SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean Implements IOsiControl.SetDrawPoints_MouseMovement
      Dim oC As IOsiChannel
      Dim modified As Boolean

      For Each oC In OsiChannels(UniqueState.Enabled)
        ' OrElse only skips the comparison once a change is found; the assignment still runs for
        ' every enabled channel. The result is True when any flag actually changed.
        modified = modified OrElse CType(DirectCast(oC, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement <> Value
        CType(DirectCast(oC, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement = Value
      Next
      Return modified
    End Function

#End Region

#Region "ICursor"

#Region "Properties"

    Public Overridable Function SetPointMarked(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointMarked
      Dim flag As Boolean = False
      ' Every channel is covered, not only enabled ones, plus the settings channel.
      ' Non-short-circuit Or makes sure every SetPointMarked call runs.
      For Each oC As IOsiChannel In OsiChannels
        flag = flag Or oC.SetPointMarked(value)
      Next
      If _settingsChannel IsNot Nothing Then
        flag = flag Or _settingsChannel.SetPointMarked(value)
      End If
      Return flag
    End Function

    Public Overridable Property PointMarked() As Boolean Implements IOsiControl.PointMarked
      Get
        ' Uses the first channel's flag, falls back to the settings channel when there are no
        ' channels, and otherwise returns False.
        For Each channel As IOsiChannel In OsiChannels
          Return channel.PointMarked
        Next

        If _settingsChannel IsNot Nothing Then
          Return _settingsChannel.PointMarked
        End If

        Return False
      End Get
      Set(ByVal value As Boolean)
        SetPointMarked(value)
      End Set
    End Property


#End Region

#Region "EventFunctions"

    Protected Overridable Sub OnChannelPointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
      ' Re-raised with the control as sender, while the args still carry the originating channel.
      RaiseEvent _PointMarkedChanged(Me, e)
    End Sub

#End Region

#Region "Events"
    Public Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Implements IOsiControl._PointMarkedChanged
#End Region

#End Region

#Region "Members"

#Region "LoadColors"

#Region "EventFunctions"


#End Region

#End Region

#End Region

#Region "EventFunctions"

#Region "Events"

    Private Sub DALDATORCarSystemControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
      ' Each enabled channel gets the control's current clip rectangle so its drawing stays inside
      ' it.
      For Each channel As IOsiChannel In OsiChannels(UniqueState.Enabled)
        DirectCast(channel, ICarSystem).SetClipRectangle(ClipRectangle)
      Next
    End Sub


#End Region

#End Region

#Region "Methods"


#Region "RangeZoom"

    ''' <summary>
    ''' The last absolute zoom width per axis. It is Nothing until the first sync, so the first sync
    ''' counts as a move rather than a zoom.
    ''' </summary>
    Private _lastZoomDiffX As Integer?
    Private _lastZoomDiffY As Integer?

    Private Sub setState_channels_RangeZoom_XY(ByVal e As ControlEventArgs)
      sync_channels_RangeZoom_X()
      sync_channels_RangeZoom_Y()
    End Sub


    Private Function sync_channels_RangeZoom_X() As Boolean
      Return sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeXzoom, Axis.X)
    End Function

    Private Function sync_channels_RangeZoom_Y() As Boolean
      Return sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeYzoom, Axis.Y)
    End Function

    ''' <summary>
    ''' Returns False only when there is no channel collection; otherwise True, even when an
    ''' exception was handled. Every channel is synced, enabled or not, with the zoom values rounded
    ''' to Integer by CInt.
    ''' </summary>
    Private Function sync_channels_RangeZoom(ByVal rangeZoom As RangeF, ByVal axis As Axis) As Boolean
      Dim rangeOsi As RangeF
      If OsiChannels Is Nothing Then
        Return False
      End If
      Try
        Dim renderer As CarSystemRenderer
        For Each channel As IOsiChannel In AllOsiChannels

          renderer = DirectCast(DirectCast(channel, ICarSystem).Renderer, CarSystemRenderer)
          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              rangeOsi.Min = renderer.GetCarSysX(RangeBounds, DirectCast(channel, ICarSystem).RangeX, CInt(rangeZoom.Min), False)
              rangeOsi.Max = renderer.GetCarSysX(RangeBounds, DirectCast(channel, ICarSystem).RangeX, CInt(rangeZoom.Max), False)

            Case DALDATOR.Core.Enums.Axis.Y
              rangeOsi.Min = renderer.GetCarSysY(RangeBounds, DirectCast(channel, ICarSystem).RangeY, CInt(rangeZoom.Min), False)
              rangeOsi.Max = renderer.GetCarSysY(RangeBounds, DirectCast(channel, ICarSystem).RangeY, CInt(rangeZoom.Max), False)
          End Select

          ' X ranges are kept with Min <= Max, while Y ranges are kept with Min >= Max; Reverse
          ' swaps the ends when the order is wrong.
          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              If rangeOsi.Diff < 0 Then rangeOsi.Reverse()
            Case DALDATOR.Core.Enums.Axis.Y
              If rangeOsi.Diff > 0 Then rangeOsi.Reverse()
          End Select

          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              ' A channel's zoom is set only when it differs, so unchanged channels see no update.
              If rangeOsi <> DirectCast(channel, IZoomControl).RangeXzoom Then
                DirectCast(channel, IZoomControl).SetRangeXzoom(rangeOsi)
              End If
            Case DALDATOR.Core.Enums.Axis.Y
              If rangeOsi <> DirectCast(channel, IZoomControl).RangeYzoom Then
                DirectCast(channel, IZoomControl).SetRangeYzoom(rangeOsi)
              End If
          End Select
        Next

        renderer = Nothing
        rangeOsi = Nothing

        Dim newDiff As Integer = CInt(Math.Abs(rangeZoom.Diff))
        ' The first call falls back to newDiff, so the widths compare equal. Example: last 200,
        ' new 150 gives zoom in; new 250 gives zoom out; new 200 counts as moved.
        ' OnZoomRangeChanged is raised in every case.
        Dim zoomDiff As Integer = If(axis = DALDATOR.Core.Enums.Axis.X, _lastZoomDiffX, _lastZoomDiffY).GetValueOrDefault(newDiff)
        If axis = DALDATOR.Core.Enums.Axis.X Then
          _lastZoomDiffX = newDiff
        Else
          _lastZoomDiffY = newDiff
        End If
        Dim isZoomIn As Boolean = newDiff < zoomDiff
        Dim isZoomOut As Boolean = newDiff > zoomDiff
        Dim isMoved As Boolean = newDiff = zoomDiff
        Dim args As New AxisEventArgs(Me, axis)
        If isZoomIn Then
          OnZoomIn(args)
        End If
        If isZoomOut Then
          OnZoomOut(args)
        End If
        If isMoved Then
          OnZoomMoved(args)
        End If
        OnZoomRangeChanged(args)
        args = Nothing
      Catch ex As Exception
        ' Exceptions are wrapped and reported here instead of being rethrown, so a failing channel
        ' ends the sync without reaching the caller.
        Basics.HandleException(Me, New ExConsoleException(ex))
      End Try
      Return True
    End Function

    Protected Overridable ReadOnly Property RangeBounds() As Rectangle Implements IOsiControl.RangeBounds
      Get
        ' A rectangle at the origin, with width from this control's RangeX.Max and height from its
        ' RangeY.Min, rounded by CInt; the renderers use it as their pixel area.
        Return New Rectangle(0, 0, CInt(DirectCast(Me, ICarSystem).RangeX.Max), CInt(DirectCast(Me, ICarSystem).RangeY.Min))
      End Get
    End Property

#End Region

#End Region

  End Class

End Namespace
