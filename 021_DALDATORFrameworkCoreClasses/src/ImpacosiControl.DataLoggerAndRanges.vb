' Runs data logging, sample shifting, axis ranges and viewer-to-viewer setting sync for the
' oscilloscope control. When channels are created and an online file name is set, a logger is
' created, its stream writer opened and a first header written. After that, each Sampled event is
' sent by save mode to the auto or per-sample writer, and Closed closes and disposes the logger.
' Range setters clip the total range first and then pass the value on to the channels, while the
' pixel variants act on the control's own base range. Settings are copied between viewers by
' channel index, with a flag that blocks re-entry while a copy is in progress.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Core.Helper

Namespace DALDATOR.Framework.Core.Classes


    ''' <summary>Definiert die DALDATOR-Osizilloskop Control</summary>
    Partial Public Class ImpacosiControl
        Inherits DaldatorZoomControl
        Implements ICsharpOsiControl
        Implements IFotGraphControl
        Implements IOsiControl


        ''' <summary>
        ''' Copies one setting named by eventName from sourceViewer to targetViewer. With no channel
        ''' it handles viewer-wide settings; with a channel it finds that channel's index in the
        ''' source's AllOsiChannels and writes to the target channel at the same index, so both
        ''' viewers must list their channels in the same order. An empty or unmatched eventName does
        ''' nothing.
        ''' </summary>
        Private Sub handleHistorySync( _
                ByVal channel As IOsiChannel, _
                ByVal sourceViewer As IOsiControl, _
                ByVal targetViewer As IOsiControl, _
                ByVal eventName As String)

            ' Shared by both branches, and in the selection branch reused once for every synced
            ' channel.
            Dim channelIndex As Integer
            ' Setting the target raises its own change events, which can lead back here. The flag
            ' drops those nested calls, and the Finally clears it again even on the early Return
            ' or an exception.
            If _ignoreEvent Then Return
            If sourceViewer Is Nothing Then Return
            If targetViewer Is Nothing Then Return
            Try
                _ignoreEvent = True

                If channel Is Nothing Then
                    Select Case eventName

                        Case Is = _constEvent_ShowCursorsChanged
                            ' Both viewers are cast to IPointStreamViewerOffline, so this case
                            ' needs both to implement that interface.
                            CType(targetViewer, IPointStreamViewerOffline).SetShowCursors(CType(sourceViewer, IPointStreamViewerOffline).ShowCursors)

                        Case Is = _constEvent_SameScalingForAllChannelsEnabled
                            targetViewer.SetSameScalingForAllChannelsEnabled(sourceViewer.SameScalingForAllChannelsEnabled)

                        Case Is = _constEvent_SelectedChannelFocusedChanged
                            targetViewer.SetSelectedChannelFocused(sourceViewer.SelectedChannelFocused)

                        Case Is = _constEvent_x
                            targetViewer.SetRangeXzoomEnabled(sourceViewer.RangeXzoomEnabled)

                        Case Is = _constEvent_y
                            targetViewer.SetRangeYzoomEnabled(sourceViewer.RangeYzoomEnabled)

                        Case Is = _constEvent_xy
                            targetViewer.SetZoomEnabled(sourceViewer.ZoomEnabled)

                        ' Selection is mirrored only while _channelSelectedEventEnabled is set.
                        Case Is = _constEvent_SelectedChannelChanged

                            If _channelSelectedEventEnabled Then
                                Dim syncChannels As New List(Of IOsiChannel)

                                ' In focused mode only the source's selected channel is synced.
                                ' Otherwise that list is rebuilt from two groups of channels,
                                ' chosen by unique and its counterpart.
                                syncChannels.Add(sourceViewer.SelectedChannel())
                                If Not sourceViewer.SelectedChannelFocused Then
                                    Dim unique As UniqueState = syncChannels(0).Unique
                                    Dim sameScalingUnique As UniqueState

                                    ' Maps -1 to 0 and 0 to -1. Any other value leaves
                                    ' sameScalingUnique at the enum default of 0.
                                    Select Case unique
                                        Case -1 : sameScalingUnique = 0
                                        Case 0 : sameScalingUnique = -1
                                    End Select

                                    syncChannels.Clear()
                                    ' For each group, only the same-scaling channel is taken when
                                    ' it is selected; otherwise all channels of that group are
                                    ' taken.
                                    If sourceViewer.SameScalingSelected(unique) Then
                                        syncChannels.Add(sourceViewer.SameScalingChannel(unique))
                                    Else
                                        syncChannels.AddRange(sourceViewer.OsiChannels(unique))
                                    End If
                                    If sourceViewer.SameScalingSelected(sameScalingUnique) Then
                                        syncChannels.Add(sourceViewer.SameScalingChannel(sameScalingUnique))
                                    Else
                                        syncChannels.AddRange(sourceViewer.OsiChannels(sameScalingUnique))
                                    End If
                                End If

                                For Each c As IOsiChannel In syncChannels
                                    ' Only channels that are selected in the source are selected
                                    ' in the target, matched by index. A channel the source cannot
                                    ' find (index -1) is skipped.
                                    If c.Selected Then
                                        channelIndex = sourceViewer.AllOsiChannels.IndexOf(c)
                                        If channelIndex >= 0 Then
                                            targetViewer.SelectChannel(targetViewer.AllOsiChannels(channelIndex))
                                        End If
                                    End If
                                Next
                            End If
                    End Select
                Else
                    channelIndex = sourceViewer.AllOsiChannels.IndexOf(channel)
                    ' If the channel does not belong to the source, nothing is copied. The Finally
                    ' still resets the flag.
                    If channelIndex < 0 Then Return

                    Select Case eventName
                        Case Is = _constEvent_SteppedChanged : targetViewer.SetRangeXstepped(sourceViewer.RangeXstepped)
                        Case Is = _constEvent_PenChanged : targetViewer.AllOsiChannels(channelIndex).SetPen(sourceViewer.AllOsiChannels(channelIndex).Pen)
                        Case Is = _constEvent_PenColorChanged
                            ' ForceNextSetXXX is undone in Finally, so the target channel is not
                            ' left in the forced state if SetPenColor throws.
                            Try
                                CType(targetViewer.AllOsiChannels(channelIndex), ICarSystemControl).ForceNextSetXXX()
                                targetViewer.AllOsiChannels(channelIndex).SetPenColor(sourceViewer.AllOsiChannels(channelIndex).PenColor)
                            Finally
                                CType(targetViewer.AllOsiChannels(channelIndex), ICarSystemControl).DeForceNextSetXXX()
                            End Try
                        ' The Y text and the X and Y unit cases cast both channels to ICarSystem.
                        Case Is = _constEvent_RangeYtextChanged : CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeYtext(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeYtext)
                        Case Is = _constEvent_PointMarkedChanged : targetViewer.AllOsiChannels(channelIndex).SetPointMarked(sourceViewer.AllOsiChannels(channelIndex).PointMarked)
                        Case Is = _constEvent_xUnitChanged : CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeXunit(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeXunit)
                        Case Is = _constEvent_yUnitChanged : CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeYunit(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeYunit)
                    End Select
                End If
            Finally
                _ignoreEvent = False
            End Try
        End Sub

#Region "Event PenChanged"

        Public Event _PenChanged As IOsiControl._PenChangedEventHandler Implements IOsiControl._PenChanged

        ''' <summary>Löst das Event PenChanged aus</summary>
        Protected Overridable Sub OnChannelPenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
            ' Forwards a channel's pen event with this control as sender, passing the channel
            ' event args through unchanged.
            RaiseEvent _PenChanged(Me, e)
        End Sub

#End Region

#Region "Event PenColorChanged"

        Public Event _PenColorChanged As IOsiControl._PenColorChangedEventHandler Implements IOsiControl._PenColorChanged

        ''' <summary>Löst das Event PenColorChanged aus</summary>
        Protected Overridable Sub OnChannelPenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
            ' Same forwarding as for PenChanged, for the pen colour.
            RaiseEvent _PenColorChanged(Me, e)
        End Sub

#End Region

#Region "ShiftSamples"

        Public Overridable Sub ShiftSamples() Implements DALDATOR.Core.INTERFACEs.ICsharpOsiControl.ShiftSamples
            ' Uses the current time as the shift date.
            ShiftSamples(DateTime.Now)
        End Sub

        Public Overridable Sub ShiftSamples(ByVal curDate As Date) Implements DALDATOR.Core.INTERFACEs.ICsharpOsiControl.ShiftSamples
            ' A pending spread of the X range is done before the shift, so every channel shifts
            ' against the spread range.
            If _spreadSampleCalled Then spreadRangeX()
            For Each channel As IOsiChannel In OsiChannels
                channel.ShiftSamples(curDate)
            Next
        End Sub

        Public Overridable Sub ShiftSamples(ByVal channelIndex As Integer) Implements DALDATOR.Core.INTERFACEs.ICsharpOsiControl.ShiftSamples
            ' Uses the current time as the shift date for the one channel.
            ShiftSamples(channelIndex, DateTime.Now)
        End Sub

        Public Overridable Sub ShiftSamples(ByVal channelIndex As Integer, ByVal curDate As Date) Implements IOsiControl.ShiftSamples
            ' Same spread step as the all-channel overload, then only the channel at channelIndex
            ' is shifted.
            If _spreadSampleCalled Then spreadRangeX()
            OsiChannel(channelIndex).ShiftSamples(curDate)
        End Sub

#End Region

#Region "AutoSave"


        ''' <summary>
        ''' Setzt beim Opened die Zähler zurück
        ''' </summary>
        Private Sub onOpened_DataLogger_autoSave()
            ' The counter counts sample rounds not yet written. Starting at zero means the first
            ' auto save covers only points that came in after opening.
            _autoSave_missedCounter = 0
        End Sub

        ''' <summary>
        ''' Setzt beim Closed die Zähler zurück
        ''' </summary>
        ''' <remarks>Sicherheitshalber, da onOpened_DataLogger_autoSave auch gecalled
        ''' wird beim closed sehe ich gerade keine nachteile </remarks>
        Private Sub onClosed_DataLogger_autoSave()
            _autoSave_missedCounter = 0
        End Sub

        ''' <summary>
        ''' Runs on every sample in auto mode, but only acts once per full round, on the last
        ''' channel's sample. Each round bumps _autoSave_missedCounter. When the save interval has
        ''' passed, the last that many points of every channel are written, bracketed by a header,
        ''' and the point arrays are shifted.
        ''' </summary>
        Private Sub saveAuto(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
            BlockPointArrays()
            ' Example with 4 channels: a sample from index 3 gives 4, which is not below 4, so it
            ' goes on. A channel that is not found gives 0 and returns.
            Dim lastChannelIndex As Integer = OsiChannels.IndexOf(e.Channel) + 1 ' +1, weil IndexOf auf 0 startet
            If lastChannelIndex = 0 OrElse lastChannelIndex < OsiChannelCount Then Return

            For Each ch As IOsiChannel In OsiChannels
                ' Nothing is counted until every channel holds at least one point.
                If ch.PointCount = 0 Then Return
            Next

            _autoSave_missedCounter += 1
            ' On the first full round _nextUpdateDate is still EmptyDate. Nothing is written, and
            ' only the next save time is set at the end, so the rounds counted so far are written
            ' later.
            If _nextUpdateDate <> EmptyDate Then
                If DateTime.Now < _nextUpdateDate Then Return
                ' Example: channel 0 holds 500 points with 3 rounds missed, so points 497 to 499
                ' are written and _sampleCounter rises by 3. A negative start, because more rounds
                ' were counted than points exist, skips the save and keeps the counter.
                Dim pointStart As Integer = OsiChannel(0).PointCount - _autoSave_missedCounter
                Dim pointEnd As Integer = OsiChannel(0).PointCount
                If pointStart < 0 OrElse pointEnd < pointStart Then Return

                If Not ProgressData Is Nothing Then
                    ProgressData.SetMaximum(pointEnd)
                End If
                Dim startDate As Date = CType(OsiChannel(0), IScaling).RangeXstartDate
                Dim endDate As Date = startDate
                ' The header's end date is the start date plus the sample's X, taken as
                ' milliseconds.
                endDate = endDate.AddMilliseconds(e.Sample.X)
                CType(_dataLogger, IPointStreamWriter).WriteStreamHeader(Me, OnlineData, _sampleCounter, startDate, endDate)
                ' _sampleCounter is numbered per row across all channels. Channel numbers passed
                ' to the writer are 1-based. A channel shorter than channel 0 is skipped for rows
                ' it does not have.
                For i As Integer = pointStart To pointEnd - 1
                    _sampleCounter += 1
                    If Not ProgressData Is Nothing Then
                        ProgressData.SetValue(i + 1)
                    End If
                    For j As Integer = 1 To OsiChannelCount
                        Dim channel As IOsiChannel = OsiChannel(j - 1)
                        If i < channel.PointCount Then
                            CType(_dataLogger, IPointStreamWriter).WriteStreamSample(Me, j, _sampleCounter, channel.Point(i).X, channel.Point(i).Y)
                        End If
                    Next
                    If i = pointEnd - 1 Then Exit For
                Next
                ' Daten noch wegschreiben und header closen.
                ' FullRangezoom löst focus auf Channel aus, der dann sofort den Header schließt
                ' deshalb nach Loop noch einmal writestreamHeader ausführen
                CType(_dataLogger, IPointStreamWriter).WriteStreamHeader(Me, OnlineData, _sampleCounter, startDate, endDate)
                ' auto_missedCounter auf Null, damit er sich für das Closed eines Kanals merkt.
                _autoSave_missedCounter = 0
                ' The arrays are unblocked for the shift and then blocked again, the same state
                ' BlockPointArrays left at entry.
                UnBlockPointArrays()
                ShiftPointArrays()
                BlockPointArrays()
            End If
            ' Reached after a save or on the first round, but not on the early returns above.
            _nextUpdateDate = DateTime.Now.AddMilliseconds(OnlineData.SaveFileInterval)
        End Sub

#End Region

#Region "DataLogger"

        Private Sub ctrDataLogger()
        End Sub

        ''' <summary>
        ''' Only a template that implements IDisposable is disposed and cleared; any other template
        ''' stays set.
        ''' </summary>
        Private Sub disposeDataLogger()
            If Not DataLoggerTemplate Is Nothing Then
                If TypeOf DataLoggerTemplate Is IDisposable Then
                    CType(DataLoggerTemplate, IDisposable).Dispose()
                    DataLoggerTemplate = Nothing
                End If
            End If
        End Sub

        Private Sub DaldatorOsiControl__ChannelsCreated( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles Me._ChannelsCreated

            ' Creation is skipped without OnlineData or a save file name.
            ' onOpened_DataLogger_create also returns when a logger already exists, so a repeated
            ' event does not open a second one.
            If DataLoggingSupported Then
                onOpened_DataLogger_create()
                onOpened_DataLogger_eachSample()
                onOpened_DataLogger_autoSave()
            End If
        End Sub

        Private Sub Me__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._Closed
            ' The close steps run only while a logger exists, so a close without logging leaves
            ' the counters alone.
            If Not _dataLogger Is Nothing Then
                onClosed_DataLogger_release()
                onClosed_DataLogger_eachSample()
                onClosed_DataLogger_autoSave()
            End If
        End Sub

        Private Sub Me__Sampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs) Handles Me._Sampled
            ' X-range sync runs on every sample, whether or not logging is on.
            OnSampled_RangeXsynchronized(e)
            If Not _dataLogger Is Nothing AndAlso _dataLogger.IsOpen Then
                If OnlineData IsNot Nothing Then
                    ' Single mode writes nothing here.
                    Select Case OnlineData.SaveFileMode
                        Case OsiSaveFileMode.Auto
                            saveAuto(sender, e)
                        Case OsiSaveFileMode.Single

                        Case OsiSaveFileMode.Sample
                            saveSample(sender, e)
                    End Select
                End If
            End If
        End Sub

        ''' <summary>
        ''' Erzeugen und Starten des Datalogger, wird beim Create ausgeführt
        ''' </summary>
        Private Sub onOpened_DataLogger_create()
            ' Does nothing if logging is not supported or a logger already exists.
            If Not DataLoggingSupported OrElse Not _dataLogger Is Nothing Then Return

            _dataLogger = CreateDataLogger()
            ' A factory that returns Nothing is reported as an exception rather than leaving
            ' logging half set up.
            If _dataLogger Is Nothing Then Throw New ExNullParamException("DataLogger")
            Try
                CType(_dataLogger, IPointStreamWriter).OpenStreamWriter(Me, OnlineData.SaveFullFilename)
            Catch ex As Exception
                ' The field is cleared before disposing, so DataLogger and DataLoggingRunning
                ' never expose a logger whose open failed. The original error text is carried in
                ' the new exception's message.
                Dim failedLogger As IPointStreamDataLogger = _dataLogger
                _dataLogger = Nothing
                CType(failedLogger, IDisposable).Dispose()
                Throw New ArgumentException("Data logger can not be started. Reason:" & ex.Message)
            End Try
            ' Written only after the writer opened without error.
            onOpened_DataLogger_writeHeader()
        End Sub

        ''' <summary>Schreiben des ersten Headers</summary>
        Private Sub onOpened_DataLogger_writeHeader()
            ' Without channels there is no start date to take, so no header is written.
            If OsiChannelCount = 0 Then Return

            Dim startDate As Date = CType(OsiChannel(0), IScaling).RangeXstartDate
            Dim endDate As Date = startDate
            ' The first header has sample counter 0 and the same start and end date.
            CType(_dataLogger, IPointStreamWriter).WriteStreamHeader(Me, OnlineData, 0, startDate, endDate)
        End Sub

        ''' <summary>
        ''' Schließen und entsorgen des Datalogger, wird beim Closing ausgeführt
        ''' </summary>
        Private Sub onClosed_DataLogger_release()
            ' The writer is closed before disposing. Clearing the field makes DataLoggingRunning
            ' false and lets a later ChannelsCreated create a new logger.
            If _dataLogger IsNot Nothing Then
                CType(_dataLogger, IPointStreamWriter).CloseStreamWriter()
                CType(_dataLogger, IDisposable).Dispose()
                _dataLogger = Nothing
            End If
        End Sub

#End Region

#Region "IOsiControl.DataLogger Implementation"

        ''' <summary>Return the path of the current osi file (online, offline & history)</summary>
        <System.ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property FullFilename() As String Implements IOsiControl.FullFilename
            <DebuggerNonUserCode()> _
            Get
                ' The file comes from the data object that matches OpenMode. An unset data object
                ' or any other mode gives an empty string.
                Select Case OpenMode
                    Case OsiOpenMode.Online : If Not OnlineData Is Nothing Then Return OnlineData.SaveFullFilename
                    Case OsiOpenMode.Offline : If Not OfflineData Is Nothing Then Return OfflineData.OfflineFullFilename
                    ' HistoryData must be an OsiOfflineData for this cast.
                    Case OsiOpenMode.History : If Not HistoryData Is Nothing Then Return CType(HistoryData, OsiOfflineData).OfflineFullFilename
                End Select
                Return String.Empty
            End Get
        End Property

        Public Overridable ReadOnly Property DataLogger() As IPointStreamDataLogger Implements IOsiControl.DataLogger
            <DebuggerNonUserCode()> _
            Get
                Return _dataLogger
            End Get
        End Property

        ''' <summary>
        ''' Virtuelle Methode, die vererbt werden kann, um einen DeriveVirtuelle<see cref="IPointStreamDataLogger"/>
        ''' zurück zu geben.
        ''' </summary>
        Protected Overridable Function CreateDataLogger() As IPointStreamDataLogger Implements IOsiControl.CreateDataLogger
            If Not DataLoggerTemplate Is Nothing Then
                ' Only the template's runtime type is used. Activator.CreateInstance builds a new
                ' instance through its public parameterless constructor, so property values set on
                ' the template are not carried over.
                Return CType(System.Activator.CreateInstance(DataLoggerTemplate.GetType), IPointStreamDataLogger)
            Else
                Return New DataLogger
            End If
        End Function

        <System.ComponentModel.Browsable(False)> _
        Public Overridable Property DataLoggerTemplate() As IPointStreamDataLogger Implements IOsiControl.DataLoggerTemplate
            <DebuggerNonUserCode()> _
            Get
                Return _dataLoggerTemplate
            End Get
            Set(ByVal value As IPointStreamDataLogger)
                ' The setter goes through the overridable SetDataLoggerTemplate, so a derived
                ' class can intercept both paths.
                SetDataLoggerTemplate(value)
            End Set
        End Property
        Public Overridable Sub SetDataLoggerTemplate(ByVal value As IPointStreamDataLogger) Implements IOsiControl.SetDataLoggerTemplate
            _dataLoggerTemplate = value
        End Sub

        <System.ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property DataLoggingRunning() As Boolean Implements IOsiControl.DataLoggingRunning
            Get
                ' True from successful creation until release, regardless of save mode.
                Return Not Me.DataLogger Is Nothing
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property DataLoggingSupported() As Boolean Implements IOsiControl.DataLoggingSupported
            Get
                ' Logging needs online data with a non-empty save file name.
                If OnlineData Is Nothing Then Return False
                If String.IsNullOrEmpty(OnlineData.SaveFullFilename) Then Return False
                Return True
            End Get
        End Property

#End Region


#Region "RangeX, Y and Array"

        ''' <summary>
        ''' Setzt den x-Achsen-Anzeigebereich der OsiChannels.  Der range wird auch angewendet
        ''' wenn SameScalingForAllChannels=True.
        ''' </summary>
        ''' <param name="value">Der x-Achsen-Bereich, der für die Anzeige verwendet werden soll, ausgedrückt als
        ''' ein Zeiger zu System.Drawing.RectangleF-Struktur.</param>
        Public Overrides Function SetRangeX(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeX, IOsiControl.SetRangeX

            ' Returns False without clipping when there are no channels.
            If OsiChannels Is Nothing Then Return False

            ' The total clip is set before any channel receives the range.
            SetRangeXtotalClip()

            Dim valuesChanged As Boolean = False
            For Each channel As IOsiChannel In OsiChannels(UniqueState.Both)
                ' Or, unlike OrElse, evaluates both sides, so every channel gets the range even
                ' after one has reported a change. The result is True if any channel changed.
                valuesChanged = valuesChanged Or channel.SetRangeX(value)
            Next

            Return valuesChanged
        End Function

        Public Overridable Function SetRangeXpixel(ByVal value As RangeF) As Boolean Implements IOsiControl.SetRangeXpixel
            ' A range whose Diff is negative is reversed, so the base X range is never stored
            ' reversed. The channels are not touched here.
            If value.Diff() < 0 Then value = value.Reverse()
            Return MyBase.SetRangeX(value)
        End Function

        Public Overridable Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean Implements IOsiControl.SetRangeXzoomPixel
            If value.Diff() < 0 Then value = value.Reverse()
            ' Goes through the IZoomControl interface instead of MyBase, so whatever this instance
            ' uses to implement SetRangeXzoom runs.
            Return CType(Me, IZoomControl).SetRangeXzoom(value)
        End Function

        Public Overridable Property RangeXpixel() As RangeF Implements IOsiControl.RangeXpixel
            Get
                ' Reads the control's own base range, not a channel's.
                Return MyBase.RangeX
            End Get
            Set(ByVal value As RangeF)
                SetRangeXpixel(value)
            End Set
        End Property

        Public Overridable Property RangeXzoomPixel() As RangeF Implements IOsiControl.RangeXzoomPixel
            Get
                ' Reads the control's own base zoom range.
                Return MyBase.RangeXzoom
            End Get
            Set(ByVal value As RangeF)
                SetRangeXzoomPixel(value)
            End Set
        End Property

        Public Overrides Function SetRangeY(ByVal value As RangeF) As Boolean Implements IOsiControl.SetRangeY
            ' Without a side, the range is applied to all channels.
            Return SetRangeY(value, UniqueState.Both)
        End Function

        Public Overloads Function SetRangeY(ByVal value As RangeF, ByVal unique As UniqueState) As Boolean Implements IOsiControl.SetRangeY

            Dim channel As IOsiChannel

            If OsiChannels Is Nothing Then Return False

            ' For one side, a missing scaling channel or an equal range returns False before the
            ' total clip is changed.
            Select Case unique
                Case UniqueState.Left, UniqueState.Right
                    channel = ScalingChannel(unique)
                    If channel Is Nothing Then Return False
                    If channel.RangeY = value Then Return False
                ' Both skips the pre-check and goes straight to clipping.
                Case UniqueState.Both
            End Select

            SetRangeYtotalClip()

            Select Case unique
                Case UniqueState.Left, UniqueState.Right
                    ' The scaling channel is looked up again after clipping, and its own result is
                    ' returned.
                    channel = ScalingChannel(unique)
                    If channel Is Nothing Then Return False
                    Return channel.SetRangeY(value)

                Case UniqueState.Both
                    Dim valuesChanged As Boolean = False
                    ' As in SetRangeX, Or makes every channel get the range. A value other than
                    ' Left, Right or Both falls through both selects and returns False.
                    For Each channel In OsiChannels(unique)
                        valuesChanged = valuesChanged Or channel.SetRangeY(value)
                    Next
                    Return valuesChanged
            End Select
        End Function

        ''' <summary>Liefert die Scalings associated OsiChannel des Menus left or right oder bei Same scaling
        ''' den OsiChannel, der die SelectedScalings Range enthält. </summary>
        ''' <remarks>Im SameScalingsmodus koennen verschiedene Unique geliefert werden, deswegen darf ich die 
        ''' Range hier nicht anwenden.  Ich muss die Erzeugung der Range dem Aufrufer überlassen!
        ''' </remarks>
        Public Overridable ReadOnly Property LeftScalingChannel() As IOsiChannel Implements IOsiControl.LeftScalingChannel
            Get
                Return ScalingChannel(UniqueState.Left)
            End Get
        End Property

        ''' <summary>Element will be calculated by sub <see cref="SynchronizeScalings"></see>. Range is not
        ''' synchronized, we only use the RangeY of <see cref="_sameScalingChannel">Left</see> or
        ''' <see cref="_sameScalingChannel_Right">Right</see></summary>
        ''' <remarks>Im SameScalingsmodus koennen verschiedene Unique geliefert werden, deswegen darf ich die 
        ''' Range hier nicht anwenden.  Ich muss die Erzeugung der Range dem Aufrufer überlassen!
        ''' </remarks>
        Public Overridable ReadOnly Property RightScalingChannel() As IOsiChannel Implements IOsiControl.RightScalingChannel
            Get
                Return ScalingChannel(UniqueState.Right)
            End Get
        End Property

        ''' <summary>Liefert die Scalings associated OsiChannel des Menus left or right oder bei Same scaling
        ''' den OsiChannel, der die SelectedScalings Range enthält. </summary>
        ''' <remarks>Im SameScalingsmodus koennen verschiedene Unique geliefert werden, deswegen darf ich die 
        ''' Range hier nicht anwenden.  Ich muss die Erzeugung der Range dem Aufrufer überlassen!
        ''' </remarks>
        Protected Overridable ReadOnly Property ScalingChannel(ByVal unique As UniqueState) As IOsiChannel Implements IOsiControl.ScalingChannel
            Get
                ' In same-scaling mode the shared Both channel is returned for any side, including
                ' Both.
                If SameScalingForAllChannelsEnabled Then
                    Return SameScalingChannel(UniqueState.Both)
                ElseIf unique = UniqueState.Both Then
                    ' Outside same-scaling mode a side must be named; Both throws here.
                    Throw New ArgumentException("You can find out the current selected scalings channel for the right or the left site but not both.", unique.ToString())
                ElseIf SameScalingChannel(unique).Selected Then
                    Return SameScalingChannel(unique)
                Else
                    Return SelectedChannel(unique)
                End If
            End Get
        End Property

        ''' <summary>Liefert eine Liste von RangeF vom Typ Ybase aller Channels und beiden
        ''' sameScalingChannels.</summary>
        Public Overridable ReadOnly Property RangeArray() As RangeF() Implements IOsiControl.RangeArray
            Get
                ' Returns Nothing until the channel collection and all three same-scaling channels
                ' exist.
                If _osiChannelCollection Is Nothing _
                        OrElse _sameScalingChannel_left Is Nothing _
                        OrElse _sameScalingChannel_right Is Nothing _
                        OrElse _sameScalingChannel_all Is Nothing Then Return Nothing

                ' The order is the channels by index, then the Left, Right and Both same-scaling
                ' channels. With 4 channels the array has 7 entries.
                Dim lst As New List(Of RangeF)
                For i As Integer = 0 To Me.OsiChannelCount - 1
                    lst.Add(CType(OsiChannel(i), IZoomControl).RangeYbase)
                Next
                lst.Add(CType(Me.SameScalingChannel(UniqueState.Left), IZoomControl).RangeYbase)
                lst.Add(CType(Me.SameScalingChannel(UniqueState.Right), IZoomControl).RangeYbase)
                lst.Add(CType(Me.SameScalingChannel(UniqueState.Both), IZoomControl).RangeYbase)
                Return lst.ToArray
            End Get
        End Property

        Public Overridable Function SetRangeYpixel(ByVal value As RangeF) As Boolean Implements IOsiControl.SetRangeYpixel
            ' The opposite of the X pixel setter: a Y range whose Diff is positive is reversed, so
            ' the stored base Y range has Diff zero or below.
            If value.Diff() > 0 Then value = value.Reverse()
            Return MyBase.SetRangeY(value)
        End Function

#End Region

    End Class

End Namespace
