' Pushes Y-axis and stepped-X settings out to the oscilloscope channels, picks the channel that
' drives each side's scale, writes samples into channels by index and runs a data logger
' alongside. Three same-scaling channels (left, right, all) are created together and are read
' without null checks by ScalingChannel, SameScalingSelected and
' SetSameScalingForAllChannelsEnabled, so they must exist before those are used. Samples arrive
' through SetSample, SpreadSample or an array handled by handelnewSamples. A spread sample first
' recomputes every channel's X spread from the time elapsed. The logger is created when channels
' are created, is fed from the Sampled handler and is released on close.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures
Imports System.ComponentModel 'TypeConverter and ExpandableObject converter



Namespace DALDATOR.Framework.Core.Classes
  'CLASS: ONLY FOR EXTERN USAGE -----------------------------------------------------------------------------
  <TypeConverter(GetType(ExpandableObjectConverter))> _
  <ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")> _
  <DebuggerDisplay("{ToString}")> _
  Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region " SetRangeXstepped "

    ''' <summary>
    ''' The value goes to each channel first and then to the settings channel, if there is one.
    ''' </summary>
    Public Overridable Sub SetRangeXstepped(ByVal value As Boolean) Implements ICarSystem.SetRangeXstepped
      For Each e As IOsiChannel In OsiChannels
        e.SetRangeXstepped(value)
      Next
      If Not _settingsChannel Is Nothing Then _settingsChannel.SetRangeXstepped(value)
    End Sub

    Public ReadOnly Property RangeXstepped() As Boolean Implements ICarSystem.RangeXstepped
      Get
        ' The loop returns the first channel's value on its first pass. The settings channel is
        ' asked only when there are no channels, and False comes back when neither exists.
        For Each c As IOsiChannel In OsiChannels
          Return c.RangeXstepped
        Next
        If Not _settingsChannel Is Nothing Then Return _settingsChannel.RangeXstepped
        Return False
      End Get
    End Property

#End Region

#Region " SetRangeY "

    Public Overrides Function SetRangeY(ByVal value As RangeF) As Boolean Implements ICarSystem.SetRangeY
      Return SetRangeY(value, UniqueState.ALL)
    End Function

    ''' <summary>
    ''' The first Select is a guard for one-sided requests. It returns False before
    ''' SetRangeYtotalClip runs if no scaling channel exists for that side or its range already
    ''' equals value. ALL requests skip the guard and always clip.
    ''' </summary>
    Public Overloads Function SetRangeY(ByVal value As RangeF, ByVal unique As UniqueState) As Boolean
      If OsiChannels Is Nothing Then Return False
      Select Case unique
        Case UniqueState.ALL
        Case UniqueState.UNIQUE_AFTER, UniqueState.UNIQUE_BEFORE
          Dim channelCOMPARES As IOsiChannel = ScalingChannel(unique)
          If channelCOMPARES Is Nothing Then Return False
          If channelCOMPARES.RangeY = value Then Return False
      End Select
      SetRangeYtotalClip()

      Select Case unique

        Case UniqueState.ALL
          Dim changed As Boolean = False
          For Each channel As IOsiChannel In OsiChannels(unique)
            ' Or does not short-circuit, so every channel gets the range. Three channels returning
            ' False, True, False give True.
            changed = changed Or channel.SetRangeY(value)
          Next
          Return changed

        Case UniqueState.UNIQUE_AFTER, UniqueState.UNIQUE_BEFORE
          Dim channel As IOsiChannel = ScalingChannel(unique)
          If channel Is Nothing Then Return False
          Return channel.SetRangeY(value)

        ' Any other UniqueState value still reaches SetRangeYtotalClip above and then reports
        ' False.
        Case Else
          Return False
      End Select

    End Function

#End Region

#Region " ScalingChannel Left Right Bottom None "

    Public Overridable ReadOnly Property LeftScalingChannel() As IOsiChannel Implements ICarSystem.LeftScalingChannel
      Get
        Return ScalingChannel(UniqueState.UNIQUE_BEFORE)
      End Get
    End Property

    Public Overridable ReadOnly Property RightScalingChannel() As IOsiChannel Implements ICarSystem.RightScalingChannel
      Get
        Return ScalingChannel(UniqueState.UNIQUE_AFTER)
      End Get
    End Property

    ''' <summary>
    ''' With same scaling for all enabled, the ALL channel is returned whatever side is asked for.
    ''' Otherwise ALL throws ArgumentException, and a side returns its same-scaling channel when
    ''' that channel is Selected, else SelectedChannel for that side. The same-scaling channels must
    ''' already be built by ctrSameScalingChannel.
    ''' </summary>
    Protected Overridable ReadOnly Property ScalingChannel(ByVal unique As UniqueState) As IOsiChannel
      Get
        Dim result As IOsiChannel
        If SameScalingForAllChannelsEnabled Then
          result = SameScalingChannel(UniqueState.ALL)
        Else
          If unique = UniqueState.ALL Then Throw New ArgumentException("You can find out the current selected scalings channel for the right or the left site but not both.", unique.ToString)
          If SameScalingChannel(unique).Selected Then
            result = SameScalingChannel(unique)
          Else
            result = SelectedChannel(unique)
          End If
        End If
        Return result
      End Get
    End Property

#End Region

#Region " Array "

    ''' <summary>
    ''' The layout is one entry per channel in index order, then left, right and all same-scaling
    ''' channels. Four channels give seven entries, with the ALL channel at index 6. Nothing comes
    ''' back until the collection and all three same-scaling channels exist, and each cast needs the
    ''' channel to implement IZoomControl.
    ''' </summary>
    Public Overridable ReadOnly Property RangeArray() As RangeF() Implements IZoomControl.RangeArray

      Get
        If _osiChannelCollection Is Nothing OrElse _sameScalingChannel_left Is Nothing OrElse _sameScalingChannel_right Is Nothing OrElse _sameScalingChannel_all Is Nothing Then Return Nothing
        Dim resultList As New List(Of RangeF)
        For i As Integer = 0 To Me.OsiChannelCount - 1
          Dim e As IOsiChannel = Me.OsiChannel(i)
          resultList.Add(DirectCast(Me.OsiChannel(i), IZoomControl).RangeYbase)


          e = Nothing
        Next

        resultList.Add(DirectCast(SameScalingChannel(UniqueState.UNIQUE_BEFORE), IZoomControl).RangeYbase)
        resultList.Add(DirectCast(SameScalingChannel(UniqueState.UNIQUE_AFTER), IZoomControl).RangeYbase)
        resultList.Add(DirectCast(SameScalingChannel(UniqueState.ALL), IZoomControl).RangeYbase) 'WICHTIG !!!!!!!!!!!!

        Return resultList.ToArray
      End Get
    End Property

#End Region

#Region " Pixel "

    ''' <summary>
    ''' A range with positive Diff is reversed first. MyBase.SetRangeY sets only the control's own Y
    ''' range, bypassing this class's override that fans out to the channels.
    ''' </summary>
    Public Overridable Function SetRangeYpixel(ByVal value As RangeF) As Boolean
      If value.Diff > 0 Then value = value.Reverse
      Return MyBase.SetRangeY(value)
    End Function

    Public Overridable Function SetRangeYzoomPixel(ByVal value As RangeF) As Boolean
      If value.Diff > 0 Then value = value.Reverse
      ' The call goes through the IZoomControl interface, so whatever SetRangeYzoom implementation
      ' that interface maps to handles the reversed range.
      Return DirectCast(Me, IZoomControl).SetRangeYzoom(value)
    End Function

    ''' <summary>
    ''' The getter reads the base Y range directly, and the setter applies the same Diff reversal as
    ''' SetRangeYpixel.
    ''' </summary>
    Public Overridable Property RangeYpixel() As RangeF
      Get
        Return MyBase.RangeY
      End Get
      Set(ByVal value As RangeF)
        SetRangeYpixel(value)
      End Set
    End Property

    Public Overridable Property RangeYzoomPixel() As RangeF
      Get
        Return MyBase.RangeYzoom
      End Get
      Set(ByVal value As RangeF)
        SetRangeYzoomPixel(value)
      End Set
    End Property

#End Region

#Region " Channel Events "

    ''' <summary>
    ''' These handlers re-raise channel axis changes through the control's own On methods, so
    ''' listeners on the control see them.
    ''' </summary>
    Private Sub OnChannelRangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
      OnRangeTotalChanged(e)
    End Sub

    Private Sub OnChannelRangeYoverridedChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
      OnRangeYoverridedChanged(e)
    End Sub

#End Region

#Region " SetRangeY Options "

    ''' <summary>
    ''' Text, alignment, tick option and zoom-enabled stay on the control itself and are not passed
    ''' to the channels.
    ''' </summary>
    Public Overrides Sub SetRangeYtext(ByVal value As String)
      MyBase.SetRangeYtext(value)
    End Sub

    Public Overrides Sub SetRangeYtextAlign(ByVal value As ContentAlignment)
      MyBase.SetRangeYtextAlign(value)
    End Sub

    Public Overrides Sub SetRangeYticksOption(ByVal value As ScalingTickOption)
      MyBase.SetRangeYticksOption(value)
    End Sub

    Public Overrides Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean
      Return MyBase.SetRangeYzoomEnabled(value)
    End Function

    ''' <summary>
    ''' Grid count, time span, unit, reversal, start date and user grid step are set on each channel
    ''' only; the base control is not called.
    ''' </summary>
    Public Overrides Sub SetRangeYgridCount(ByVal value As Integer)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYgridCount(value)
      Next
    End Sub

    Public Overrides Sub SetRangeYtimeSpan(ByVal value As TimeSpan)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYtimeSpan(value)
      Next
    End Sub

    'value>0 wird nicht überprüft
    Public Overrides Sub SetRangeYtimeSpan(ByVal value As Double)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYtimeSpan(value)
      Next
    End Sub

#End Region

#Region " SetRangeYunit "

    ''' <summary>
    ''' Or without short-circuit gives every channel the unit, returning True if any channel
    ''' changed.
    ''' </summary>
    Public Overrides Function SetRangeYunit(ByVal value As String) As Boolean
      Dim e As Boolean = False
      For Each channel As IOsiChannel In OsiChannels
        e = e Or channel.SetRangeYunit(value)
      Next
      Return e
    End Function

#End Region

    ''Sets the minimum gap between lower and upper limit, <c>ManipulationCount</c>-Parameter is depending on this value. The value is <c>0</c> or negative the zooming is disabled.
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Sub SetRangeYzoomMinDif(ByVal value As Int32)
      ' The member is hidden from the designer, the property grid and IntelliSense, and only
      ' forwards to the base.
      MyBase.SetRangeYzoomMinDif(value)
    End Sub

#Region " SetRangeYreversed "

    Public Overrides Sub SetRangeYreversed(ByVal value As Boolean)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYreversed(value)
      Next
    End Sub

#End Region

    Public Overrides Sub SetRangeYstartDate(ByVal value As Date)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYstartDate(value)
      Next
    End Sub

    'Sets the Grid Step by giving the user the ability to set his own value.
    Public Overrides Sub SetRangeYgridUserStep(ByVal value As Double)
      For Each channel As IOsiChannel In OsiChannels
        channel.SetRangeYgridUserStep(value)
      Next
    End Sub

    Public Overrides Sub Refresh()
      MyBase.Refresh()
    End Sub

    'SAMESCALING -----------------------------------------------------------------------------
#Region " SAME_SCALING "

#Region " ControlsOnly() "

    ''' <summary>
    ''' Left is UNIQUE_BEFORE, right is UNIQUE_AFTER and all is ALL. They are created as a set in
    ''' ctrSameScalingChannel and released as a set in disposeSameScalingChannel.
    ''' </summary>
    Private WithEvents _sameScalingChannel_all As OsiSameScalingChannel


    Private WithEvents _sameScalingChannel_left As OsiSameScalingChannel


    Private WithEvents _sameScalingChannel_right As OsiSameScalingChannel


    ''' <summary>
    ''' Handlers are attached right after construction, so events from these channels reach the
    ''' control like those of ordinary channels.
    ''' </summary>
    Private Sub ctrSameScalingChannel()
      _sameScalingChannel_left = New OsiSameScalingChannel(Me, UniqueState.UNIQUE_BEFORE)
      _sameScalingChannel_right = New OsiSameScalingChannel(Me, UniqueState.UNIQUE_AFTER)
      _sameScalingChannel_all = New OsiSameScalingChannel(Me, UniqueState.ALL)
      Me.AddChannelHandlers(_sameScalingChannel_left)
      Me.AddChannelHandlers(_sameScalingChannel_right)
      Me.AddChannelHandlers(_sameScalingChannel_all)
    End Sub


    Private Sub disposeSameScalingChannel()
      Me.disposeSameScalingChannel(_sameScalingChannel_left)
      Me.disposeSameScalingChannel(_sameScalingChannel_right)
      Me.disposeSameScalingChannel(_sameScalingChannel_all)
    End Sub
    ''' <summary>
    ''' Handlers are removed before Dispose, so the disposed channel can no longer call back into
    ''' the control. The ByRef parameter is copied back into the passed field, leaving it Nothing; a
    ''' second call then returns at the null check.
    ''' </summary>
    Private Sub disposeSameScalingChannel(ByRef channel As IOsiChannel)
      If channel Is Nothing Then Return
      Me.RemoveChannelHandlers(channel)
      channel.Dispose()
      channel = Nothing
    End Sub


    ''' <summary>
    ''' Resizing, SetCarSysBounds and SetAutoSize all call SetStateSameScalingChannelBounds after
    ''' their own work.
    ''' </summary>
    Private Sub DaldatorOsiControl_Resize_ClipRectangle(ByVal sender As Object, ByVal e As System.EventArgs)
      Me.SetStateSameScalingChannelBounds()
    End Sub


    ''' <summary>
    ''' The base bounds are set first, then each channel in AllOsiChannels, and finally the
    ''' same-scaling bounds.
    ''' </summary>
    Public Overrides Sub SetCarSysBounds(ByVal value As System.Drawing.Rectangle)
      MyBase.SetCarSysBounds(value)
      For Each e As IOsiChannel In AllOsiChannels
        e.SetCarSysBounds(value)
      Next
      Me.SetStateSameScalingChannelBounds()
    End Sub


    ''' <summary>
    ''' Unlike SetCarSysBounds, auto-size goes only to OsiChannels.
    ''' </summary>
    Public Overrides Sub SetAutoSize(ByVal value As Boolean)
      MyBase.SetAutoSize(value)
      For Each e As IOsiChannel In OsiChannels
        e.SetAutoSize(value)
      Next
      Me.SetStateSameScalingChannelBounds()
    End Sub


    Public Sub SetStateSameScalingChannelBounds()
    End Sub

#End Region

    ''' <summary>
    ''' The parameterless form always gives the ALL same-scaling channel.
    ''' </summary>
    Public ReadOnly Property SameScalingChannel() As IOsiChannel Implements IOsiControl.SameScalingChannel
      <DebuggerNonUserCode()> Get
        Return _sameScalingChannel_all
      End Get
    End Property

    Public ReadOnly Property SameScalingSelected(ByVal unique As UniqueState) As Boolean
      <DebuggerNonUserCode()> Get
        Return Me.SameScalingChannel(unique).Selected
      End Get
    End Property

    ''' <summary>
    ''' Every value except UNIQUE_AFTER and UNIQUE_BEFORE, ALL included, maps to the ALL channel.
    ''' </summary>
    Public ReadOnly Property SameScalingChannel(ByVal Unique As UniqueState) As IOsiChannel Implements IOsiControl.SameScalingChannel
      <DebuggerNonUserCode()> Get
        Select Case Unique
          Case UniqueState.UNIQUE_AFTER
            Return _sameScalingChannel_right
          Case UniqueState.UNIQUE_BEFORE
            Return _sameScalingChannel_left
          Case Else
            Return Me.SameScalingChannel
        End Select
      End Get
    End Property

#Region " SetSameScalingForAllChannelsEnabled "

    Public Overridable Sub SetSameScalingForAllChannelsEnabled(ByVal value As Boolean)
      ' Returning when the state is unchanged keeps the event from firing for a no-op. Zoom is
      ' unfrozen before the switch, and the total clip is shown before listeners are told.
      If value = SameScalingChannel(UniqueState.ALL).Selected Then Return

      SetZoomFreezed(False)
      SameScalingChannel(UniqueState.ALL).SetSelected(value)

      ShowTotalClip()
      OnSameScalingForAllChannelsEnabledChanged(System.EventArgs.Empty)

    End Sub

    Public Event _SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._SameScalingForAllChannelsEnabledChanged
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnSameScalingForAllChannelsEnabledChanged(ByVal e As System.EventArgs)
      RaiseEvent _SameScalingForAllChannelsEnabledChanged(Me, e)
    End Sub

    ''' <summary>
    ''' This getter, unlike the other readers, checks for Nothing, so it reports False before the
    ''' same-scaling channels are created.
    ''' </summary>
    Public ReadOnly Property SameScalingForAllChannelsEnabled() As Boolean Implements IOsiControl.SameScalingForAllChannelsEnabled
      Get
        Dim e As IOsiChannel = Me.SameScalingChannel(UniqueState.ALL)
        If e Is Nothing Then Return False
        Return e.Selected
      End Get
    End Property

#End Region

#End Region

    ''' <summary>
    ''' The first channel's sample rate stands for the control; 0 is returned when there are no
    ''' channels.
    ''' </summary>
    Public ReadOnly Property SampleRate() As Double Implements IOsiControl.SampleRate
      Get
        For Each e As IOsiChannel In OsiChannels(UniqueState.ALL)
          Return e.SampleRate
        Next
        Return 0
      End Get
    End Property


#Region " SetSample "

    ''' <summary>
    ''' The control must be open. Clearing _spreadSampleCalled marks the latest sample as a plain
    ''' one. channelIndex is zero-based, while setStatePause gets it plus one: channel 0 reports as
    ''' 1.
    ''' </summary>
    Public Overridable Sub SetSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
      If Not Me.IsOpen Then Throw New ExOsiClosedException
      _spreadSampleCalled = False
      Me.OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)

      If Not _pause Is Nothing Then setStatePause(channelIndex + 1, sampleDate)
    End Sub

    Public Overridable Sub SetSamples(ByVal sampleArray() As OsiDateSample)
      handelnewSamples(sampleArray, OsiSamplingMode.SET)
    End Sub

    Public Overridable Sub SpreadSamples(ByVal sampleArray() As OsiDateSample)
      handelnewSamples(sampleArray, OsiSamplingMode.SPREAD)
    End Sub

    ''' <summary>
    ''' Array position i feeds channel i, hence the length check. An entry equal to a new
    ''' OsiDateSample is not stored as a sample. With a zero-tick date the channel shifts with
    ''' ShiftSamples(); otherwise, with a NaN value, it shifts to that entry's date; otherwise
    ''' nothing happens. Other entries go through SetSample or SpreadSample by mode.
    ''' </summary>
    Private Sub handelnewSamples(ByVal sampleArray() As OsiDateSample, ByVal samplingMode As OsiSamplingMode)
      If sampleArray Is Nothing Then Throw New ExNullParamException("sampleArray")
      If sampleArray.Length <> Me.OsiChannelCount Then Throw New ArgumentException("Samples lenght must be similar to channels length. Reasone: correct index is required.")

      Dim osiSample, storage As OsiDateSample
      storage = New OsiDateSample

      For i As Integer = 0 To sampleArray.Length - 1
        osiSample = sampleArray(i)
        If osiSample = storage Then
          If osiSample.Date.Ticks = 0 Then
            Me.OsiChannel(i).ShiftSamples()
          ElseIf Single.IsNaN(osiSample.Value) Then
            Me.OsiChannel(i).ShiftSamples(osiSample.Date)
          End If
        Else
          Select Case samplingMode
            Case OsiSamplingMode.SET : SetSample(i, osiSample.Date, osiSample.Value)
            Case OsiSamplingMode.SPREAD : SpreadSample(i, osiSample.Date, osiSample.Value)
          End Select
        End If
      Next
    End Sub

#End Region


#Region " SpreadSample "

    ''' <summary>
    ''' Every channel's X spread is recomputed before this channel's sample is written.
    ''' </summary>
    Public Overridable Sub SpreadSample(ByVal channelIndex As Integer, ByVal sampleDate As Date, ByVal sampleValue As Single)
      If Not Me.IsOpen Then Throw New ExOsiClosedException
      _spreadSampleCalled = True
      spreadRangeX()
      Me.OsiChannel(channelIndex).SetSample(sampleDate, sampleValue)
      If Not _pause Is Nothing Then setStatePause(channelIndex + 1, sampleDate)
    End Sub

    ''' <summary>
    ''' For each channel, the current spread Max is subtracted from the top of RangeX. The time
    ''' since the start date plus 10 ms is subtracted from that range's Diff, and the remainder is
    ''' clamped at 0. For example, Diff 5000 with 1990 ms elapsed gives 3000, so the spread becomes
    ''' (0, -3000). Past 4990 ms the spread is (0, 0).
    ''' </summary>
    Private Sub spreadRangeX()
      'ein analog kanal...heisst: er bereitet vor
      Dim imp As Integer = 0
      Dim rangeXcounted As Boolean = Me.RangeXcounted

      Dim diffMillsec As Double
      Dim rangeMODIF As RangeF
      Dim voltOhneNull As Double

      ' Each channel computes its own spread from its own X range and start date.
      For Each e As IOsiChannel In OsiChannels
        '* die sample auf RangeX.Max ausrichten  wie beim Counter


        If e Is OsiChannel(imp) Then

          ' When the identity check above fails, these lines are skipped and the value from the
          ' previous pass (initially 0) is applied to this channel.
          Dim spreadMax As Double = e.RangeXspread.Max
          Dim volt As RangeF = e.RangeX
          Dim voltNullunterdruck As RangeF = New RangeF(0, -1 * spreadMax)
          rangeMODIF = volt + voltNullunterdruck

          ' In counted mode the elapsed time runs from the base start date instead of the current
          ' start date.
          If rangeXcounted Then
            diffMillsec = (Date.Now - e.RangeXstartDatebase).TotalMilliseconds + 10
          Else
            diffMillsec = (Date.Now - e.RangeXstartDate).TotalMilliseconds + 10
          End If

          voltOhneNull = rangeMODIF.Diff - diffMillsec
        End If

        If voltOhneNull > 0 Then
          voltOhneNull = voltOhneNull

        Else
          voltOhneNull = 0

        End If
        e.SetRangeXspread(New RangeF(0 / 1000, -1 * voltOhneNull))
        imp += 1
      Next
    End Sub

#End Region

    'DATA LOGGER -----------------------------------------------------------------------------
#Region " DATA_LOGGER "

    Private Sub ctrDataLogger()

    End Sub

    ''' <summary>
    ''' The template is disposed only when it implements IDisposable, and the reference is cleared
    ''' only in that case.
    ''' </summary>
    Private Sub disposeDataLogger()
      If Not Me.DataLoggerTemplate Is Nothing AndAlso TypeOf Me.DataLoggerTemplate Is IDisposable Then
        CType(Me.DataLoggerTemplate, IDisposable).Dispose()
        Me.DataLoggerTemplate = Nothing
      End If
    End Sub

    ''' <summary>
    ''' The handler runs only with data logging supported. The logger is created and its header
    ''' written before the per-sample counters and auto-save are set up.
    ''' </summary>
    Private Sub DaldatorOsiControl__ChannelsCreated(ByVal sender As Object, ByVal e As System.EventArgs)
      If Not DataLoggingSupported Then Exit Sub
      'jetzt ist Me accessible 
      onOpened_DataLogger_create()
      onOpened_DataLogger_eachSample()
      onOpened_DataLogger_autoSave()
    End Sub

    ''' <summary>
    ''' Nothing happens without a running logger. Otherwise the logger is closed and disposed before
    ''' the counters and auto-save are reset.
    ''' </summary>
    Private Sub Me__Closed(ByVal sender As Object, ByVal e As System.EventArgs)
      If _dataLogger Is Nothing Then Exit Sub
      onClosed_DataLogger_release()
      onClosed_DataLogger_eachSample()
      onClosed_DataLogger_autoSave()
    End Sub

    Private Sub Me__Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
      ' X-range synchronization runs for every sample, before any of the logging checks.
      OnSampled_RangeXsynchronized(e)
      If _dataLogger Is Nothing Then Exit Sub
      If Not _dataLogger.IsOpen Then Exit Sub
      If OnlineData Is Nothing Then Exit Sub
      ' Only byAuto and bySample write data; any other save mode writes nothing.
      Select Case OnlineData.SaveFileMode
        Case OsiSaveFileMode.byAuto : saveAuto(sender, e)
        Case OsiSaveFileMode.bySample : saveSample(sender, e)
      End Select
    End Sub


#End Region

#Region " Logging "

    ''' <summary>
    ''' An existing logger is kept, so a repeated call does not open a second stream. If opening
    ''' fails, the field is cleared before Dispose, so DataLoggingRunning stays False, and the cause
    ''' is rethrown wrapped in an ArgumentException.
    ''' </summary>
    Private Sub onOpened_DataLogger_create()
      If Not DataLoggingSupported Then Exit Sub
      If Not _dataLogger Is Nothing Then Exit Sub

      _dataLogger = Me.CreateDataLogger
      If _dataLogger Is Nothing Then Throw New ExNullParamException("DataLogger")

      Try : _dataLogger.OpenStreamWriter(Me, OnlineData.SaveFullFilename)
      Catch ex As Exception
        Dim failedLogger As IPointStreamDataLogger = _dataLogger
        _dataLogger = Nothing
        failedLogger.Dispose()
        Throw New ArgumentException("Data logger can not be started. Reason:" & ex.Message)
      End Try

      onOpened_DataLogger_writeHeader()
    End Sub

    ''' <summary>
    ''' Channel 0's RangeXstartDate serves as both the range start and the first sample date. With
    ''' no channels, no header is written.
    ''' </summary>
    Private Sub onOpened_DataLogger_writeHeader()
      If Me.OsiChannelCount = 0 Then Exit Sub
      Dim firstSampleRangeXstartDate, firstSampleDate As Date
      firstSampleRangeXstartDate = OsiChannel(0).RangeXstartDate
      firstSampleDate = firstSampleRangeXstartDate
      _dataLogger.WriteStreamHeader(Me, OnlineData, 0, firstSampleRangeXstartDate, firstSampleDate)
    End Sub

    ''' <summary>
    ''' The stream is closed before Dispose, and the field is cleared so DataLoggingRunning turns
    ''' False.
    ''' </summary>
    Private Sub onClosed_DataLogger_release()
      If _dataLogger Is Nothing Then Exit Sub
      _dataLogger.CloseStreamWriter()
      _dataLogger.Dispose()
      _dataLogger = Nothing
    End Sub

#Region " Logging Consultant "

    ''' <summary>
    ''' The file name comes from the data object that matches OpenMode. HISTORY data is cast to
    ''' OsiOfflineData. A missing data object or any other mode gives String.Empty.
    ''' </summary>
    Public Overridable ReadOnly Property FullFilename() As String
      <DebuggerNonUserCode()> Get
        Select Case Me.OpenMode
          Case OsiOpenMode.ONLINE : If Me.OnlineData IsNot Nothing Then Return Me.OnlineData.SaveFullFilename
          Case OsiOpenMode.OFFLINE : If Me.OfflineData IsNot Nothing Then Return Me.OfflineData.OfflineFullFilename
          Case OsiOpenMode.HISTORY : If Me.HistoryData IsNot Nothing Then Return CType(Me.HistoryData, OsiOfflineData).OfflineFullFilename
        End Select
        Return String.Empty
      End Get
    End Property

#End Region

    'data logger mandatory
    Private _dataLogger As IPointStreamDataLogger
    ''' <summary>
    ''' The logger is Nothing whenever logging is not running.
    ''' </summary>
    Public Overridable ReadOnly Property DataLogger() As IPointStreamDataLogger _
      Implements IOsiControl.DataLogger
      <DebuggerNonUserCode()> Get
        Return _dataLogger
      End Get
    End Property

    '----------------------------------------------
    'data logger template
    Protected Overridable Function CreateDataLogger() As IPointStreamDataLogger
      'TEMPLATE
      If Not Me.DataLoggerTemplate Is Nothing Then
        ' A fresh instance of the template's runtime type is made through its parameterless
        ' constructor; the template object itself never logs. Without a template the default
        ' DataLogger is used.
        Return DirectCast(Activator.CreateInstance(Me.DataLoggerTemplate.GetType), IPointStreamDataLogger)
      End If
      Return New DataLogger
    End Function
    Private Function IOsiControl_CreateDataLogger() As IPointStreamDataLogger Implements IOsiControl.CreateDataLogger
      Return CreateDataLogger()
    End Function

    Private _dataLoggerTemplate As IPointStreamDataLogger
    Public Overridable Property DataLoggerTemplate() As IPointStreamDataLogger _
      Implements IOsiControl.DataLoggerTemplate
      <DebuggerNonUserCode()> Get
        Return _dataLoggerTemplate
      End Get
      Set(ByVal value As IPointStreamDataLogger)
        SetDataLoggerTemplate(value)
      End Set
    End Property

    ''' <summary>
    ''' The earlier template is replaced without being disposed.
    ''' </summary>
    Public Overridable Sub SetDataLoggerTemplate(ByVal value As IPointStreamDataLogger)
      _dataLoggerTemplate = value
    End Sub

    Public Overridable ReadOnly Property DataLoggingRunning() As Boolean


      Get
        Return Not Me.DataLogger Is Nothing
      End Get
    End Property

    ''' <summary>
    ''' Logging needs OnlineData with a non-empty SaveFullFilename.
    ''' </summary>
    Public Overridable ReadOnly Property DataLoggingSupported() As Boolean
      Get
        If Me.OnlineData Is Nothing Then Return False
        If String.IsNullOrEmpty(Me.OnlineData.SaveFullFilename) Then Return False
        Return True
      End Get
    End Property

#Region " SampleCounter "

    ''' <summary>
    ''' The sample counter and next update date are reset both when logging opens and when it
    ''' closes.
    ''' </summary>
    Private Sub onOpened_DataLogger_eachSample()
      _sampleCounter = 0
      _nextUpdateDate = Nothing
    End Sub

    Private Sub onClosed_DataLogger_eachSample()
      _sampleCounter = 0
      _nextUpdateDate = Nothing
    End Sub

#End Region

#End Region

  End Class

End Namespace
