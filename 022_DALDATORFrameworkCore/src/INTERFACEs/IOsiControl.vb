Option Compare Binary
Option Explicit On 
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs

''' <summary>
''' The Option lines above apply to this file only. An osi control is both an IZoomControl and an
''' IPause. Many members below come in an unscoped form and in a form with an extra UniqueState
''' parameter.
''' </summary>
Public Interface IOsiControl

  Inherits IZoomControl, IPause

#Region "as OsciControl"

#Region "Mouse Neighbours"

#Region "PointMarked"
  ''' <summary>
  ''' Also declared on IOsiChannel. The control's copy has its own setter function and its own
  ''' _PointMarkedChanged event.
  ''' </summary>
  Property PointMarked() As Boolean
  Function SetPointMarked(ByVal value As Boolean) As Boolean
#End Region


#End Region 'Mouse Neighbours

  Property DrawPoints_MouseMovement() As Boolean
  Function SetDrawPoints_MouseMovement(ByVal value As Boolean) As Boolean

  ReadOnly Property LeftScalingChannel() As IOsiChannel
  ReadOnly Property RightScalingChannel() As IOsiChannel
  ''' <summary>
  ''' The default member is keyed by UniqueState, so control(unique) returns this channel.
  ''' OsiChannel(index) is not a default member and must be named.
  ''' </summary>
  Default ReadOnly Property ScalingChannel(ByVal unique As UniqueState) As IOsiChannel

#Region "copy clip mouse point backup sample"
  ''' <summary>
  ''' The control repeats the backup members except the sample itself, which only
  ''' IOsiChannel.BackupCopyClipMousePointSample returns.
  ''' </summary>
  Function BackupCopyClipMousePointSampleData() As Boolean
  Sub ResetCopyClipMousePointSample()
  ReadOnly Property BackupCopyClipMousePointSampleAvailable() As Boolean
#End Region

  ReadOnly Property RangeBounds() As Rectangle

  ''' <summary>
  ''' Four separate read-only Booleans, next to the read-only OpenMode.
  ''' </summary>
  ReadOnly Property IsOnline() As Boolean
  ReadOnly Property IsOffline() As Boolean
  ReadOnly Property IsHistory() As Boolean
  ReadOnly Property IsDemo() As Boolean

#Region "flags"

  Property FlagVisible() As OsiFlagParam
  Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean

#End Region


#End Region

  ''' <summary>
  ''' Settable both by property and by SetPointTotalClipVisible; only the function returns a result.
  ''' </summary>
  Property PointTotalClipVisible() As Boolean
  Function SetPointTotalClipVisible(ByVal value As Boolean) As Boolean
  Event _PointTotalClipVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  Event _ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs)
  Event _PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  Event _PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

#Region "sample shift"

#Region "device data shift"
  ''' <summary>
  ''' The overloads differ by parameter type: Integer for a channel index, Date for a time. The
  ''' combined form takes the channel index first.
  ''' </summary>
  Overloads Sub ShiftSamples()
  Overloads Sub ShiftSamples(ByVal curDate As Date)
  Overloads Sub ShiftSamples(ByVal channelIndex As Integer)
  Overloads Sub ShiftSamples(ByVal channelIndex As Integer, ByVal curDate As Date)
  ReadOnly Property RangeArray() As RangeF()
  Function SetRangeY(ByVal value As RangeF) As Boolean
  Function SetRangeY(ByVal value As RangeF, ByVal unique As UniqueState) As Boolean

#End Region

#End Region

#Region "pixel"
#Region "xAxis"
  Function SetRangeX(ByVal value As RangeF) As Boolean
  Function SetRangeXpixel(ByVal value As RangeF) As Boolean
  Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean
  Property RangeXpixel() As RangeF
  Property RangeXzoomPixel() As RangeF
#End Region
#Region "yAxis"
  Function SetRangeYpixel(ByVal value As RangeF) As Boolean
  Function SetRangeYzoomPixel(ByVal value As RangeF) As Boolean
  Property RangeYpixel() As RangeF
  Property RangeYzoomPixel() As RangeF

#End Region
#End Region

  Sub BlockPointArrays()
  Sub UnBlockPointArrays()
  Sub ShiftPointArrays()


#Region "pointstream"

  ReadOnly Property ProgressData() As ProgressData

#Region "data logger"
  ''' <summary>
  ''' DataLogger is read-only. DataLoggerTemplate can be set by property or by
  ''' SetDataLoggerTemplate.
  ''' </summary>
  ReadOnly Property DataLogger() As IPointStreamDataLogger
  Property DataLoggerTemplate() As IPointStreamDataLogger
  Sub SetDataLoggerTemplate(ByVal value As IPointStreamDataLogger)
  ReadOnly Property DataLoggingSupported() As Boolean
  ReadOnly Property DataLoggingRunning() As Boolean
  Function CreateDataLogger() As IPointStreamDataLogger
#End Region

  Function SaveRamToFile(ByVal fullFilename As String) As Boolean
  ''' <summary>
  ''' The async variant returns nothing. Only SaveRamToFile gives the caller a Boolean result.
  ''' </summary>
  Sub SaveRamToFileAsync(ByVal fullFilename As String)

  ReadOnly Property OpenData() As OsiOpenData

  ReadOnly Property OnlineHistoryAutoSource() As OsiHistorySource
  Function RefreshHistory() As IOsiControl
  Event _HistoryCopied(ByVal sender As Object, ByVal e As OsiHistoryCopiedEventArgs)

  Function CopyHistory() As IOsiControl
  Function CopyHistory(ByVal toHistoryControl As IOsiControl) As IOsiControl
  Function CopyHistory(ByVal sourceOnlineControl As IOsiControl, ByVal targetHistoryControl As IOsiControl) As IOsiControl
  Function CopyHistory(ByVal historySource As OsiHistorySource) As IOsiControl
  Function CopyHistory(ByVal toHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl
  ''' <summary>
  ''' Six CopyHistory overloads combine a source control, a target control and an OsiHistorySource
  ''' in different ways; each returns IOsiControl.
  ''' </summary>
  Function CopyHistory(ByVal sourceOnlineControl As IOsiControl, ByVal targetHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl

  ReadOnly Property HistoryData() As OsiHistoryData
  Sub CheckHistorySupport()


  ''' <summary>
  ''' creates and sets up an (offline) osi control based on this history osi control, sets an offline data controlMemory  (type data controlFile = data controlMemory)
  ''' based on this (history) osi control.
  ''' </summary>
  Function CreateHistoryViewer() As IOsiControl
#End Region


#Region "as SampleSource of OsiControl"

  ReadOnly Property SampleRate() As Double

#End Region

  ReadOnly Property FullFilename() As String


  ''' <summary>
  ''' Same names and types as the channel members, repeated on the control.
  ''' </summary>
  Property RangeXshiftShadow() As Double
  Sub SetRangeXshiftShadow(ByVal value As Double)
  ReadOnly Property RangeXshiftShadowingRunning() As Boolean
  ReadOnly Property RangeXshiftShadowingVisible() As Boolean
  ''' <summary>
  ''' if the optional history feature is enabled for an osi-control, on shifting a channel's samples the osi control's history board pointer array, defined by the active range, will be updated
  ''' </summary>
  Property PointHistoryInterval() As Double
  ReadOnly Property PointHistoryVisible() As Boolean
  Sub SetPointHistoryInterval(ByVal value As Double)

#Region "samples"
  ''' <summary>
  ''' adds an sample to the channel's collection with points and refreshes 
  ''' the points parameters adds an sample to the channel's collection with points and refreshes 
  ''' the points parameters
  ''' </summary>
  ''' <param name="channelIndex"></param>
  ''' <param name="sampleDate"></param>
  ''' <param name="sampleValue"></param>
  Sub SetSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
  ''' <summary>
  ''' SetSamples and SpreadSamples take arrays of OsiDateSample. The single-sample forms take
  ''' channelIndex, Date and Single separately.
  ''' </summary>
  Sub SetSamples(ByVal sampleArray() As OsiDateSample)
  Sub SpreadSamples(ByVal sampleArray() As OsiDateSample)
  Sub SpreadSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)

  ''' <summary>
  ''' Same name and argument type as IOsiChannel._Sampled, so one handler method can be attached to
  ''' both.
  ''' </summary>
  Event _Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
#End Region


#Region "RangeX-Shift"

#Region "snapshot rangex-shift"

  Event _ShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)

#End Region

#End Region


  ReadOnly Property OpenMode() As OsiOpenMode
#Region "as OsciControl"

#Region "data"
  ReadOnly Property OfflineData() As OsiOfflineData
  ReadOnly Property OnlineData() As OsiOnlineData
#End Region 'data

#Region "Events"

  Event _UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

  ''' <summary>
  ''' Occurs when the OSI control's Open process begins.
  ''' </summary>
  ''' <param name="sender">The OSI control that is beginning the Open process.</param>
  ''' <param name="e">Can be used to disallow the Open process by setting e.Cancel to true.</param>
  ''' <remarks>When the process is disallowed, the Open process won't be initiated.</remarks>
  Event _OpenBegin(ByVal sender As Object, ByVal e As CancelEventArgs)
  ''' <summary>
  ''' Occurs when an OSI channel is created.
  ''' </summary>
  ''' <param name="sender">The OSI control that created the channel.</param>
  ''' <param name="e">Identifies the created channel.</param>
  Event _ChannelCreated(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  ''' <summary>
  ''' Occurs when the Open data is assigned and the first shift is completed.
  ''' </summary>
  ''' <param name="sender">The OSI control that initiated the Open process</param>
  ''' <param name="e">Can be used as EventArgs.Empty placeholder.</param>
  ''' <remarks>As a post-shift event, this event is raised once after the Open data.</remarks>
  Event _Opened(ByVal sender As Object, ByVal e As System.EventArgs)
  ''' <summary>
  ''' Occurs when Closing process begins.
  ''' </summary>
  ''' <param name="sender">The OSI control that is beginning the closing process.</param>
  ''' <param name="e">Can be used to disallow the closing process by setting e.Cancel to True.</param>
  ''' <remarks>When the process is disallowed, the closing process won't be initiated.</remarks>
  Event _Closing(ByVal sender As Object, ByVal e As OsiControlCancelEventArgs)
  ''' <summary>
  ''' Occurs when the closing process is complete.
  ''' </summary>
  ''' <param name="sender">The OSI control that initiated the closing process</param>
  ''' <param name="e">Can be used as EventArgs.Empty placeholder.</param>
  ''' <remarks>As a post-close event, this event is raised once after Open and Close.</remarks>
  Event _Closed(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

  Sub SetSameScalingForAllChannelsEnabled(ByVal value As Boolean)
  ''' <summary>
  ''' Set only through SetSameScalingForAllChannelsEnabled.
  ''' </summary>
  ReadOnly Property SameScalingForAllChannelsEnabled() As Boolean
  ''' <summary>
  ''' Occurs when property sameScalingForAllChannelsEnabled is changed
  ''' </summary>
  Event _SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)


  ''' <summary>
  ''' Occurs before drawing the OSI channels
  ''' </summary>
  ''' <param name="sender">The OSI control that will begin drawing its channels</param>
  ''' <param name="e">Can be used to allow or disallow OSI channel drawing by setting e.Cancel to True or False, respectively.</param>
  ''' <remarks>
  ''' When used as an EventHandler(Of CancelEventArgs), the OSI channels are drawn only if drawing hasn't been disallowed. 
  ''' To intercept channel drawing and handle it independently, set the e.Cancel parameter to True in the event handler, 
  ''' thereby preventing the OSI control from being drawn. Intercepted channel drawing allows developers to implement custom drawing procedures.
  ''' </remarks>
  Event _DrawChannelBegin(ByVal sender As Object, ByVal e As AxisEventArgs)
  ''' <summary>
  ''' Occurs directly after the status of the visible property of an OSI channel is changed.
  ''' </summary>
  Event _ChannelVisibleChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
  ''' <summary>
  ''' Occurs after drawing the OSI channels.
  ''' </summary>
  ''' <param name="sender">The OSI control that has finished drawing its channels.</param>
  ''' <param name="e">Can be used as an EventArgs.Empty placeholder.</param>
  ''' <remarks>
  ''' Unlike a OsiControlCancelEventArgs based event's handler, EventArgs based event handlers can only monitor the completion of channel drawing without controlling it.
  ''' Since the channels have already been drawn, setting e.Cancel to True won't prevent the drawing.
  ''' </remarks>
  Event _DrawChannelEnd(ByVal sender As Object, ByVal e As AxisEventArgs)
  ''' <summary>
  ''' IsOpen, IsOpenning and IsClosing are read-only; none of them can be set through this contract.
  ''' </summary>
  ReadOnly Property IsClosing() As Boolean
  ReadOnly Property IsOpen() As Boolean
  ReadOnly Property SameScalingSelected(ByVal unique As UniqueState) As Boolean

  ''' <summary>
  ''' Both the add and remove handlers come in per-channel, all-channel and per-UniqueState forms.
  ''' </summary>
  Sub AddChannelHandlers(ByVal osiChannel As IOsiChannel)
  Sub RemoveChannelHandlers(ByVal osiChannel As IOsiChannel)
  Sub AddChannelsHandlers()
  Sub RemoveChannelsHandlers()

  ''' <summary>
  ''' Carries AxisEventArgs, while the channel event of the same name carries System.EventArgs, so
  ''' one handler cannot serve both.
  ''' </summary>
  Event _RangeXcountedChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
  Event _RangeXsteppedChanged(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.AxisEventArgs)


  Sub AddChannelsHandlers(ByVal unique As UniqueState)
  Sub RemoveChannelsHandlers(ByVal unique As UniqueState)

  Sub SetChannelsVisible(ByVal value As Boolean)
  Sub SetChannelsVisible(ByVal unique As UniqueState, ByVal value As Boolean)


  ReadOnly Property RangeYunit(ByVal unique As UniqueState) As String

#Region "osiChannel collection"
  ReadOnly Property OsiChannels() As IOsiChannelCollection
  ReadOnly Property OsiChannelCount() As Integer
  ReadOnly Property OsiChannel(ByVal channelIndex As Integer) As IOsiChannel
  ReadOnly Property FirstChannel() As IOsiChannel
  ReadOnly Property LastChannel() As IOsiChannel


#Region "selected channel"

  ''' <summary>
  ''' Changing and Changed use separate argument types: SelectedChannelChangingEventArgs and
  ''' SelectedChannelChangedEventArgs.
  ''' </summary>
  Event _SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs)
  Event _SelectedChannelChanging(ByVal sender As Object, ByVal e As SelectedChannelChangingEventArgs)
  ReadOnly Property SelectingChannel() As Boolean

  Sub SelectChannel(ByVal value As IOsiChannel)

  ReadOnly Property SelectedChannel() As IOsiChannel
  ''' <summary>
  ''' Indicates if the channel is focused. A focused channel receives a dash 0-2-0 pen to be distinguished from the other channels, 
  ''' while inactive channels typically have a dot 4-4 pen assigned. 
  ''' </summary>
  ''' <param name="value"></param>
  ''' <remarks>SelectChannel focused</remarks>
  ''' <returns></returns>
  Function SetSelectedChannelFocused(ByVal value As Boolean) As Boolean
  ''' <summary>
  ''' Indicates if the channel is focused. A focused channel receives a dash 0-2-0 pen to be distinguished from the other channels, 
  ''' while inactive channels typically have a dot 4-4 pen assigned. 
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks>SelectChannel focused</remarks>
  ReadOnly Property SelectedChannelFocused() As Boolean
  Event _SelectedChannelFocusedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region 'selected channel
#End Region 'osiChannel collection

#Region "the doers"

#Region "as public OsiControlCollection"

  ReadOnly Property SameScalingChannel() As IOsiChannel

#Region "osiChannelCollection"
  ReadOnly Property AllOsiChannels() As IOsiChannelCollection
  ''' <summary>
  ''' Each member here has an unscoped twin above; the UniqueState argument is the only difference
  ''' in signature.
  ''' </summary>
  ReadOnly Property OsiChannels(ByVal unique As UniqueState) As IOsiChannelCollection
  ReadOnly Property OsiChannelCount(ByVal unique As UniqueState) As Integer
  ReadOnly Property OsiChannel(ByVal unique As UniqueState, ByVal channelIndex As Integer) As IOsiChannel
  ReadOnly Property FirstChannel(ByVal unique As UniqueState) As IOsiChannel
  ReadOnly Property LastChannel(ByVal unique As UniqueState) As IOsiChannel

  ReadOnly Property SelectedChannel(ByVal unique As UniqueState) As IOsiChannel
  ReadOnly Property SameScalingChannel(ByVal unique As UniqueState) As IOsiChannel
  ReadOnly Property EmptyChannel(ByVal unique As UniqueState) As IOsiChannel
#End Region

#Region "create osiChannel"
  ''' <summary>
  ''' The template is set only through this method; OsiChannelTemplate is read-only.
  ''' </summary>
  Sub SetOsiChannelTemplate(ByVal value As IOsiChannel)
  Function CreateOsiChannel() As IOsiChannel
  ReadOnly Property OsiChannelTemplate() As IOsiChannel
#End Region
#End Region

#Region "Open/Close"

  ''' <summary>
  ''' The argument type picks the overload at compile time. Passing Nothing is ambiguous between the
  ''' two and needs a cast to OsiOfflineData or OsiOnlineData.
  ''' </summary>
  Overloads Sub Open(ByVal offlineData As OsiOfflineData)
  Overloads Sub Open(ByVal onlineData As OsiOnlineData)
  ReadOnly Property IsOpenning() As Boolean
  ''' <summary>
  ''' Closes the OSI control's open session.
  ''' </summary>
  ''' <remarks>
  ''' If the OSI control's open session is in progress, the Closing event is triggered, allowing the process to be canceled.
  ''' </remarks>
  ''' <returns>
  ''' True if the Closing process was successful; otherwise, False, False if the Closing event was canceled
  ''' </returns>
  Function Close() As Boolean

#End Region 'Open/Close


#Region "Draw Controll"
  Sub SetRangeXstepped(ByVal value As Boolean)
  ReadOnly Property RangeXstepped() As Boolean
  ''' <summary>
  ''' Shadows hides any same-named Refresh from the inherited interfaces, so a call through
  ''' IOsiControl binds to this one.
  ''' </summary>
  Shadows Sub Refresh()
  ''' <summary>
  ''' draws all channels of the collection
  ''' </summary>
  Sub DrawChannels()
  ''' <summary>
  ''' draws the graf official name, phrase and desired title
  ''' </summary>
  Sub DrawTitles()

#Region "Draw-Events"

#Region "draw OsiControl-Copy to ClipBord"

#Region "as public IOsiControlCollection"

  ''' <summary>
  ''' UShort sizes keep width and height within 0..65535. The userImage default of Nothing is
  ''' compiled into each caller.
  ''' </summary>
  Overloads Function CopyChannelsTotalViewClip(ByVal imageWidth As UShort _
                                               , ByVal imageHeight As UShort _
                                               , Optional ByVal userImage As Bitmap = Nothing) As Bitmap
  Overloads Function CopyChannelsTotalViewClip(ByVal unique As UniqueState _
                                               , ByVal imageWidth As UShort _
                                               , ByVal imageHeight As UShort _
                                               , Optional ByVal userImage As Bitmap = Nothing) As Bitmap
#End Region

#End Region
#End Region


#Region "as public OsiControlCollection"

  ''' <summary>
  ''' self explaining 
  ''' </summary>
  Sub SetRangeXcounted(ByVal value As Boolean)

  ReadOnly Property RangeXcounted() As Boolean

  ''' <summary>
  ''' Returns an Integer array, while the channel-level neighbour index methods return Double.
  ''' </summary>
  Overloads Function GetMouseNeighborPointIndexArray() As Integer()

  ''' <summary>
  ''' copy channels to clip board and delete what's in the clip board. clip board is used to save bits and pieces that are copied to draw channels over the workspace 
  ''' </summary>
  Overloads Sub ClearClipBoard()

  ''' <summary>
  ''' allows synchronisation of x axises of all channels which means a unity of legend and channels getting the same x ordinate.
  ''' </summary>
  ''' <param name="value">
  ''' trie     when synchronized RangeX Grid count will be set from the same channels 
  ''' false    RangeX system start from left channel bounary if diferent channels have diferent start in datetime 
  ''' </param>
  Sub SetRangeXsynchronized(ByVal value As Boolean)
  ''' <summary>
  ''' Read-only; SetRangeXsynchronized is its only setter in this contract.
  ''' </summary>
  ReadOnly Property RangeXsynchronized() As Boolean

  ''' <summary>
  ''' set rangeY,rangeX of synchronized channels use
  ''' RangeYgridCount
  ''' RangeXtimeSpan
  ''' also set rangeX precise startDate if startDate is bigger than FindChannelRangeXmin.startDate
  ''' </summary>
  Sub SyncRangeXchannels()

#Region "find osiChannels for create Rectangle"

  Function FindRangeXwidestChannel() As IOsiChannel
  Function FindRangeYwidestChannel() As IOsiChannel
  Function FindRangeXrightShiftedChannel() As IOsiChannel
  Function FindRangeXforeChannel() As IOsiChannel
  Function FindRangeXleftShiftedChannel() As IOsiChannel
  Function FindRangeXbackChannel() As IOsiChannel
#End Region

  ''' <summary>
  ''' Integer here, while IOsiChannel's methods of the same names return Double; moving between them
  ''' needs an explicit CType under Option Strict On.
  ''' </summary>
  Function GetRangeXminNeighborPointIndex() As Integer
  Function GetRangeXmaxNeighborPointIndex() As Integer

#End Region 'as public OsiControlCollection


#End Region 'Draw Controll


#Region "Setter"

  ''' <summary>
  ''' Sets the grid count
  ''' </summary>
  ''' <param name="value">Supports only positive values</param>
  Overloads Sub SetRangeXgridCount(ByVal value As Integer)

  Overloads Sub SetRangeYgridCount(ByVal value As Integer)

#Region "TimeSpan"
  ''' <summary>
  ''' A TimeSpan or a Double can be given. An Integer argument widens to Double and picks the Double
  ''' overload.
  ''' </summary>
  Overloads Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
  Overloads Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
  Overloads Sub SetRangeXtimeSpan(ByVal value As Double)
  Overloads Sub SetRangeYtimeSpan(ByVal value As Double)
#End Region


  Function SetRangeXunit(ByVal value As String) As Boolean
  Function SetRangeYunit(ByVal value As String) As Boolean

#Region "zooming"

#Region "zoomMinDif"
  Sub SetRangeXzoomMinDif(ByVal value As Integer)
  Sub SetRangeYzoomMinDif(ByVal value As Integer)
#End Region

#Region "zoom underflow"
  Sub SetRangeXreversed(ByVal value As Boolean)
  Sub SetRangeYreversed(ByVal value As Boolean)
#End Region

#End Region 'zooming

  ''' <summary>
  ''' Gets or sets the grid's absolute start date of the boundary x-values. This value is initially obtained from the controls range, but subsequent changes to this
  '''  value are not propagated back to the range.
  ''' </summary>
  Sub SetRangeXstartDate(ByVal value As Date)
  Sub SetRangeYstartDate(ByVal value As Date)

#Region "activates the desired feature"
  ''' <summary>
  ''' activates or deactivates zooming of the individual channel's x-axis
  ''' </summary>
  ''' <param name="value"/>
  Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
  ''' <summary>
  ''' activates or deactivates zooming of the individual channel's y-axis
  ''' </summary>
  ''' <param name="value"/>
  Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean
#End Region
  Sub SetRangeXgridUserStep(ByVal value As Double)
  Sub SetRangeYgridUserStep(ByVal value As Double)
  Sub SetRangeXgridHistoryBoardCount(ByVal value As Integer)
  ''' <summary>
  ''' There is a combined zoom switch and separate x and y switches, each returning Boolean. Their
  ''' states are read back through the read-only properties below.
  ''' </summary>
  Function SetZoomEnabled(ByVal value As Boolean) As Boolean
  ReadOnly Property RangeXzoomed() As Boolean
  ReadOnly Property RangeYzoomed() As Boolean
  ReadOnly Property RangeXzoomEnabled() As Boolean
  ReadOnly Property RangeYzoomEnabled() As Boolean
  ReadOnly Property Zoomed() As Boolean
  ReadOnly Property ZoomEnabled() As Boolean

  ''' <summary>
  ''' Sets the default color for all channels. The channels will be referenced by the osiChannelCollection.
  ''' </summary>
  ''' <param name="value">the color to use as default color</param>
  Sub SetDefaultChannelForeColor(ByVal value As Color)
  ReadOnly Property DefaultChannelForeColor() As Color


#End Region 'Setter


#End Region 'the doers

#End Region 'as OsciControl

End Interface

End Namespace
