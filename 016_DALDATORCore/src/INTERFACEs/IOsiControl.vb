' Declares the contract for a control that owns a set of IOsiChannel objects, opens online or
' offline data, and draws, zooms, pauses and records it. Data enters through Open and then through
' SetSample, SetSamples, SpreadSample and SpreadSamples, which either name a channel by index or
' carry OsiDateSample arrays. The channel events for pen, marking, uniqueness, sampling and
' shifting are redeclared here with identical argument types, so a channel's event arguments can
' be passed on unchanged. Many members come in pairs: one covers all channels and the other is
' narrowed by a UniqueState argument. IZoomControl and IPause are inherited.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Namespace INTERFACEs
Public Interface IOsiControl
    Inherits IZoomControl, IPause

    'PointMarked
    Property PointMarked() As Boolean
    Function SetPointMarked(ByVal value As Boolean) As Boolean

    'DrawPoints_MouseMovement
    Property DrawPoints_MouseMovement() As Boolean
    Function SetDrawPoints_MouseMovement(ByVal value As Boolean) As Boolean

    'SameScaling
    ReadOnly Property LeftScalingChannel() As IOsiChannel
    ReadOnly Property RightScalingChannel() As IOsiChannel
    ''' <summary>
    ''' This is a Default property, so control(uniqueState) returns the channel for that
    ''' UniqueState. LeftScalingChannel and RightScalingChannel are separate named accessors.
    ''' </summary>
    Default ReadOnly Property ScalingChannel(ByVal unique As UniqueState) As IOsiChannel
    Function BackupCopyClipMousePointSampleData() As Boolean
    Sub ResetCopyClipMousePointSample()
    ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean
    ReadOnly Property RangeBounds() As Rectangle

    'CurrentOrHistoryCurve
    ReadOnly Property IsOnline() As Boolean
    ReadOnly Property IsOffline() As Boolean
    ReadOnly Property IsHistory() As Boolean
    ReadOnly Property IsDemo() As Boolean

    'Flag
    Property FlagVisible() As OsiFlagParam
    Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean

    'PointTotalClipVisible
    Property PointTotalClipVisible() As Boolean
    Function SetPointTotalClipVisible(ByVal value As Boolean) As Boolean
    Event _PointTotalClipVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    'Event
    Event _ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Event _PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

    'PointHistory
    Sub ShiftSamples()
    ''' <summary>
    ''' The overloads cover every mix of all channels or one channelIndex, with or without a
    ''' caller-supplied Date, mirroring the two ShiftSamples overloads on IOsiChannel.
    ''' </summary>
    Sub ShiftSamples(ByVal curDate As Date)
    Sub ShiftSamples(ByVal channelIndex As Integer)
    Sub ShiftSamples(ByVal channelIndex As Integer, ByVal curDate As Date)

    ReadOnly Property RangeArray() As RangeF()

    ''' <summary>
    ''' Only SetRangeY has a UniqueState overload; SetRangeX and the pixel and zoom-pixel setters
    ''' take just the RangeF.
    ''' </summary>
    Overloads Function SetRangeY(ByVal value As RangeF) As Boolean
    Overloads Function SetRangeY(ByVal value As RangeF, ByVal unique As UniqueState) As Boolean

    Overloads Function SetRangeX(ByVal value As RangeF) As Boolean

    Function SetRangeXpixel(ByVal value As RangeF) As Boolean
    Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean
    Property RangeXpixel() As RangeF
    Property RangeXzoomPixel() As RangeF
    Function SetRangeYpixel(ByVal value As RangeF) As Boolean
    Function SetRangeYzoomPixel(ByVal value As RangeF) As Boolean
    Property RangeYpixel() As RangeF
    Property RangeYzoomPixel() As RangeF
    ''' <summary>
    ''' BlockPointArrays and UnBlockPointArrays take no arguments and return no token, so nothing
    ''' here ties a given UnBlockPointArrays call to an earlier BlockPointArrays call.
    ''' </summary>
    Sub BlockPointArrays()
    Sub UnBlockPointArrays()
    Sub ShiftPointArrays()

    'PointStreamDataLogger
    ReadOnly Property ProgressData() As ProgressData
    ''' <summary>
    ''' DataLogger is read-only, while DataLoggerTemplate is read-write and can also be set through
    ''' SetDataLoggerTemplate. CreateDataLogger returns an IPointStreamDataLogger. The same template
    ''' shape repeats for OsiChannelTemplate, SetOsiChannelTemplate and CreateOsiChannel.
    ''' </summary>
    ReadOnly Property DataLogger() As IPointStreamDataLogger
    Property DataLoggerTemplate() As IPointStreamDataLogger
    Sub SetDataLoggerTemplate(ByVal value As IPointStreamDataLogger)
    ReadOnly Property DataLoggingSupported() As Boolean
    ReadOnly Property DataLoggingRunning() As Boolean
    Function CreateDataLogger() As IPointStreamDataLogger

    'Save Ram To File
    Function SaveRamToFile(ByVal fullFilename As String) As Boolean
    Sub SaveRamToFileAsync(ByVal fullFilename As String)

    'OsiOpenData
    ReadOnly Property OpenData() As OsiOpenData
    
    'Refresh History
    ReadOnly Property OnlineHistoryAutoSource() As OsiHistorySource
    Function RefreshHistory() As IOsiControl

    'History
    Event _HistoryCopied(ByVal sender As Object, ByVal e As OsiHistoryCopiedEventArgs)
    ''' <summary>
    ''' There are six overloads: with no control, with a target history control, or with both source
    ''' and target controls, each with or without an OsiHistorySource. All of them return an
    ''' IOsiControl, and _HistoryCopied carries OsiHistoryCopiedEventArgs.
    ''' </summary>
    Overloads Function CopyHistory() As IOsiControl
    Overloads Function CopyHistory(ByVal toHistoryControl As IOsiControl) As IOsiControl
    Overloads Function CopyHistory(ByVal sourceOnlineControl As IOsiControl, ByVal targetHistoryControl As IOsiControl) As IOsiControl

    Overloads Function CopyHistory(ByVal historySource As OsiHistorySource) As IOsiControl
    Overloads Function CopyHistory(ByVal toHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl
    Overloads Function CopyHistory(ByVal sourceOnlineControl As IOsiControl, ByVal targetHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl


    ReadOnly Property HistoryData() As OsiHistoryData
    Sub CheckHistorySupport()
    Function CreateHistoryViewer() As IOsiControl

    ReadOnly Property SampleRate() As Double
    ReadOnly Property FullFilename() As String

    'RangeXshiftShadow
    Property RangeXshiftShadow() As Double
    Sub SetRangeXshiftShadow(ByVal value As Double)
    ReadOnly Property RangeXshiftShadowingRunning() As Boolean
    ReadOnly Property RangeXshiftShadowingVisible() As Boolean

    'PointHistoryInterval
    Property PointHistoryInterval() As Double
    ReadOnly Property PointHistoryVisible() As Boolean
    Sub SetPointHistoryInterval(ByVal value As Double)

    'Sample
    Sub SetSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
    Sub SetSamples(ByVal sampleArray As OsiDateSample())
    Sub SpreadSamples(ByVal sampleArray As OsiDateSample())
    Sub SpreadSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
    Event _Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
   
    Event _ShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)


    ReadOnly Property OpenMode() As OsiOpenMode
    ReadOnly Property OfflineData() As OsiOfflineData
    ReadOnly Property OnlineData() As OsiOnlineData
    Event _UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

    'Event
    Event _OpenBegin(ByVal sender As Object, ByVal e As CancelEventArgs)
    Event _ChannelCreated(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Event _Opened(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _Closing(ByVal sender As Object, ByVal e As OsiControlCancelEventArgs)
    Event _Closed(ByVal sender As Object, ByVal e As System.EventArgs)

    'SameScalingForAllChannels
    Sub SetSameScalingForAllChannelsEnabled(ByVal value As Boolean)
    ReadOnly Property SameScalingForAllChannelsEnabled() As Boolean
    Event _SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Unlike the IOsiChannel events of the same names, these four pass AxisEventArgs, so a handler
    ''' typed for AxisEventArgs cannot be attached to the channel versions.
    ''' </summary>
    Event _DrawChannelBegin(ByVal sender As Object, ByVal e As AxisEventArgs)
    Event _ChannelVisibleChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
    Event _DrawChannelEnd(ByVal sender As Object, ByVal e As AxisEventArgs)
    Event _RangeXcountedChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
    Event _RangeXsteppedChanged(ByVal sender As Object, ByVal e As AxisEventArgs)

    'State
    ReadOnly Property IsClosing() As Boolean
    ReadOnly Property IsOpen() As Boolean

    'SameScaling
    ReadOnly Property SameScalingSelected(ByVal unique As UniqueState) As Boolean

    'DataGridViewChannelInformation
    Sub AddChannelHandlers(ByVal osiChannel As IOsiChannel)
    Sub RemoveChannelHandlers(ByVal osiChannel As IOsiChannel)

    Sub AddChannelsHandlers()
    Sub RemoveChannelsHandlers()
    Sub AddChannelsHandlers(ByVal unique As UniqueState)
    Sub RemoveChannelsHandlers(ByVal unique As UniqueState)

    Sub SetChannelsVisible(ByVal value As Boolean)
    Sub SetChannelsVisible(ByVal unique As UniqueState, ByVal value As Boolean)

    ReadOnly Property RangeYunit(ByVal unique As UniqueState) As String

    'OsiChannel
    ReadOnly Property OsiChannels() As IOsiChannelCollection
    ReadOnly Property OsiChannelCount() As Integer
    ReadOnly Property OsiChannel(ByVal channelIndex As Integer) As IOsiChannel
    ReadOnly Property FirstChannel() As IOsiChannel
    ReadOnly Property LastChannel() As IOsiChannel

    'SelectedChannel
    Event _SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs)
    Event _SelectedChannelChanging(ByVal sender As Object, ByVal e As SelectedChannelChangingEventArgs)
    ReadOnly Property SelectingChannel() As Boolean
    Sub SelectChannel(ByVal value As IOsiChannel)
    ReadOnly Property SelectedChannel() As IOsiChannel

    'SelectedChannelFocused
    Function SetSelectedChannelFocused(ByVal value As Boolean) As Boolean
    ReadOnly Property SelectedChannelFocused() As Boolean
    Event _SelectedChannelFocusedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ReadOnly Property SameScalingChannel() As IOsiChannel

    'AllOsiChannels
    ReadOnly Property AllOsiChannels() As IOsiChannelCollection
    ReadOnly Property OsiChannels(ByVal unique As UniqueState) As IOsiChannelCollection
    ReadOnly Property OsiChannelCount(ByVal unique As UniqueState) As Integer
    ReadOnly Property OsiChannel(ByVal unique As UniqueState, ByVal channelIndex As Integer) As IOsiChannel
    ReadOnly Property FirstChannel(ByVal unique As UniqueState) As IOsiChannel
    ReadOnly Property LastChannel(ByVal unique As UniqueState) As IOsiChannel
    ReadOnly Property SelectedChannel(ByVal unique As UniqueState) As IOsiChannel
    ReadOnly Property SameScalingChannel(ByVal unique As UniqueState) As IOsiChannel
    ReadOnly Property EmptyChannel(ByVal unique As UniqueState) As IOsiChannel


    'OsiChannelTemplate
    Sub SetOsiChannelTemplate(ByVal value As IOsiChannel)
    Function CreateOsiChannel() As IOsiChannel
    ReadOnly Property OsiChannelTemplate() As IOsiChannel

    'Open
    Overloads Sub Open(ByVal offlineData As OsiOfflineData)
    Overloads Sub Open(ByVal onlineData As OsiOnlineData)

    ReadOnly Property IsOpenning() As Boolean

    Function Close() As Boolean

    'RangeXstepped
    Sub SetRangeXstepped(ByVal value As Boolean)
    ReadOnly Property RangeXstepped() As Boolean

    'Refresh
    Sub Refresh()

    'Draw
    Sub DrawChannels()
    Sub DrawTitles()

    'Clip
    Function CopyChannelsTotalViewClip(ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap
    Function CopyChannelsTotalViewClip(ByVal unique As UniqueState, ByVal imageWidth As UShort, ByVal imageHeight As UShort, Optional ByVal userImage As Bitmap = Nothing) As Bitmap

    'RangeXcounted
    Sub SetRangeXcounted(ByVal value As Boolean)
    ReadOnly Property RangeXcounted() As Boolean

    'PointMarked
    Function GetMouseNeighborPointIndexArray() As Integer()
    Sub ClearClipBoard()

    'RangeXsynchronized
    Sub SetRangeXsynchronized(ByVal value As Boolean)
    ReadOnly Property RangeXsynchronized() As Boolean
    Sub SyncRangeXchannels()

    Function FindRangeXwidestChannel() As IOsiChannel
    Function FindRangeXsync() As RangeF
    Function FindRangeYwidestChannel() As IOsiChannel
    Function FindRangeXrightShiftedChannel() As IOsiChannel
    Function FindRangeXforeChannel() As IOsiChannel
    Function FindRangeXleftShiftedChannel() As IOsiChannel
    Function FindRangeXbackChannel() As IOsiChannel

    ''' <summary>
    ''' These have the same names as the IOsiChannel functions but return Integer instead of Double,
    ''' so code moving between the two levels must convert; CInt turns 2.5 into 2.
    ''' </summary>
    Function GetRangeXminNeighborPointIndex() As Integer
    Function GetRangeXmaxNeighborPointIndex() As Integer

    Sub SetRangeXgridCount(ByVal value As Integer)
    Sub SetRangeYgridCount(ByVal value As Integer)

    ''' <summary>
    ''' Each axis has a TimeSpan overload and a Double overload; this declaration does not state the
    ''' unit of the Double.
    ''' </summary>
    Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
    Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
    Sub SetRangeXtimeSpan(ByVal value As Double)
    Sub SetRangeYtimeSpan(ByVal value As Double)
    Function SetRangeXunit(ByVal value As String) As Boolean
    Function SetRangeYunit(ByVal value As String) As Boolean

    Sub SetRangeXzoomMinDif(ByVal value As Integer)
    Sub SetRangeYzoomMinDif(ByVal value As Integer)

    Sub SetRangeXreversed(ByVal value As Boolean)
    Sub SetRangeYreversed(ByVal value As Boolean)

    Sub SetRangeXstartDate(ByVal value As Date)
    Sub SetRangeYstartDate(ByVal value As Date)

    Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
    Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean

    Sub SetRangeXgridUserStep(ByVal value As Double)
    Sub SetRangeYgridUserStep(ByVal value As Double)


    Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer)


    ''' <summary>
    ''' SetZoomEnabled sits beside the per-axis SetRangeXzoomEnabled and SetRangeYzoomEnabled.
    ''' Zoomed and ZoomEnabled likewise sit beside the per-axis zoomed and enabled flags, and how
    ''' the combined and per-axis values relate is not stated here.
    ''' </summary>
    Function SetZoomEnabled(ByVal value As Boolean) As Boolean

    ReadOnly Property RangeXzoomed() As Boolean
    ReadOnly Property RangeYzoomed() As Boolean

    ReadOnly Property RangeXzoomEnabled() As Boolean
    ReadOnly Property RangeYzoomEnabled() As Boolean

    ReadOnly Property Zoomed() As Boolean
    ReadOnly Property ZoomEnabled() As Boolean

    'DefaultChannelForeColor
    Sub SetDefaultChannelForeColor(ByVal value As Color)
    ReadOnly Property DefaultChannelForeColor() As Color

End Interface
End Namespace
