' Keeps a history oscilloscope view in step with the online viewer it was opened from, and also
' builds its channels from offline data. When the Opened handler runs in history mode, it links
' the online source, copies zoom and per-channel settings from online to history, and then copies
' scaling, selection and cursor state. After that, paired event handlers pass each change from
' whichever side raised it to the other, through a single dispatcher. The dispatcher sets a
' reentrancy flag so a mirrored change is not echoed back. Channels are matched by their index in
' AllOsiChannels, so both viewers must list channels in the same order.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
<TypeConverter(GetType(ExpandableObjectConverter))>
<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")>
<DebuggerDisplay("{ToString}")>
Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl
    Implements ICsharpOsiControl
    Implements IFotGraphControl

    ''' <summary>
    ''' The online source viewer. Being WithEvents, its Handles clauses bind on assignment and
    ''' unbind when set to Nothing.
    ''' </summary>
    Private WithEvents _online As IPointStreamViewerOnline
    ''' <summary>
    ''' The history side, which is this control itself, seen through the offline viewer interface.
    ''' </summary>
    Private WithEvents _history As IPointStreamViewerOffline

    ''' <summary>
    ''' Constructor-time setup: the selection mirror stays disabled until the Opened handler has
    ''' linked both viewers.
    ''' </summary>
    Private Sub ctrHistorySync()
        _osiControl = Me
        _channelSelectedEventEnabled = False

    End Sub

    ''' <summary>
    ''' Clearing the WithEvents fields detaches every Handles-bound handler below, so no further
    ''' changes are mirrored in either direction.
    ''' </summary>
    Private Sub disposeHistorySync()
        _osiControl = Nothing
        _online = Nothing
        _history = Nothing
        _channelSelectedEventEnabled = False
    End Sub

    ''' <summary>
    ''' Does the initial one-way copy from online to history. In any other open mode the viewers are
    ''' not linked.
    ''' </summary>
    Private Sub _osiControl_historySync__Opened(ByVal sender As Object, ByVal e As System.EventArgs)
        If OpenMode <> OsiOpenMode.History Then
            Exit Sub
        End If

        ' CType throws InvalidCastException if the source control does not implement the online
        ' interface. If the source is Nothing, every later dispatcher call returns without doing
        ' anything.
        _online = CType(HistoryData.SourceOnlineControl, IPointStreamViewerOnline)
        _history = CType(Me, IPointStreamViewerOffline)

        ' Enabled before the copies below, so the selected-channel copy further down actually
        ' applies.
        _channelSelectedEventEnabled = True
        ' Copies the combined XY zoom switch first, before any per-channel copy.
        handleHistorySync(Nothing, _online, _history, _constEvent_xy)

        If _online IsNot Nothing Then
            ' Each online channel is copied to the history channel at the same index.
            For Each onlineChannel As IOsiChannel In _online.AllOsiChannels
                handleHistorySync(onlineChannel, _online, _history, _constEvent_PenChanged)
                handleHistorySync(onlineChannel, _online, _history, _constEvent_PenColorChanged)
                handleHistorySync(onlineChannel, _online, _history, _constEvent_PointMarkedChanged)
                handleHistorySync(onlineChannel, _online, _history, _constEvent_RangeYtextChanged)
                handleHistorySync(onlineChannel, _online, _history, _constEvent_SteppedChanged)
            Next
        End If
        ' Viewer-level state is copied after the channels. This includes selection, which looks up
        ' channels that must already exist on both sides.
        handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled)
        handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
        handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged)
        handleHistorySync(Nothing, _online, _history, _constEvent_x)
        handleHistorySync(Nothing, _online, _history, _constEvent_y)
        handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged)
    End Sub

    ''' <summary>
    ''' Once the online viewer closes, the link is dropped and history stops mirroring.
    ''' </summary>
    Private Sub _online__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._Closed
        disposeHistorySync()
    End Sub

    ''' <summary>
    ''' Every handler below follows the same pattern. It checks by reference which side raised the
    ''' event and passes that side as the source and the other as the target.
    ''' </summary>
    Private Sub _Online__PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PenChanged, _history._PenChanged
        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PenChanged)
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PenChanged)
        End If
    End Sub

    Private Sub _Online__PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PenColorChanged, _history._PenColorChanged
        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PenColorChanged)
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PenColorChanged)
        End If
    End Sub

    ''' <summary>
    ''' e.Control is cast to a channel. A control that is not an IOsiChannel makes CType throw.
    ''' </summary>
    Private Sub _Online__RangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Handles _online._RangeTextChanged, _history._RangeTextChanged
        If sender Is _online Then
            handleHistorySync(CType(e.Control, IOsiChannel), _online, _history, _constEvent_RangeYtextChanged)
        Else
            handleHistorySync(CType(e.Control, IOsiChannel), _history, _online, _constEvent_RangeYtextChanged)
        End If
    End Sub

    ''' <summary>
    ''' The channel only locates an index. The value copied is the viewer-level RangeXstepped. With
    ''' a Nothing control, the dispatcher takes the channel-less branch, which has no stepped case,
    ''' so nothing happens.
    ''' </summary>
    Private Sub _online__RangeXsteppedChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _online._RangeXsteppedChanged, _history._RangeXsteppedChanged
        If sender Is _online Then
            handleHistorySync(CType(e.Control, IOsiChannel), _online, _history, _constEvent_SteppedChanged)
        Else
            handleHistorySync(CType(e.Control, IOsiChannel), _history, _online, _constEvent_SteppedChanged)
        End If
    End Sub

    Private Sub _online__PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PointMarkedChanged, _history._PointMarkedChanged
        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PointMarkedChanged)
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PointMarkedChanged)
        End If
    End Sub

    Private Sub _online__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._SameScalingForAllChannelsEnabledChanged, _history._SameScalingForAllChannelsEnabledChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled)
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SameScalingForAllChannelsEnabled)
        End If
    End Sub

    Private Sub _online__SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs) Handles _online._SelectedChannelChanged, _history._SelectedChannelChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelChanged)
        End If
    End Sub

    Private Sub _history__SelectedChannelFocusedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._SelectedChannelFocusedChanged, _history._SelectedChannelFocusedChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged)
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelFocusedChanged)
        End If
    End Sub

    ''' <summary>
    ''' The event name is built from _constEvent_zoom_ plus the axis name. It has an effect only if
    ''' the result equals one of the zoom names the dispatcher checks for.
    ''' </summary>
    Private Sub _history__ZoomEnabledChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _online._ZoomEnabledChanged, _history._ZoomEnabledChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_zoom_ & e.Direction.ToString())
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_zoom_ & e.Direction.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Chooses the X or Y unit event by axis. IIf evaluates both constants and returns an Object,
    ''' hence the CStr.
    ''' </summary>
    Private Sub _online__RangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Handles _online._RangeUnitChanged, _history._RangeUnitChanged
        If sender Is _online Then
            handleHistorySync(CType(e.Control, IOsiChannel), _online, _history, CStr(IIf(e.Direction = Axis.X, _constEvent_xUnitChanged, _constEvent_yUnitChanged)))
        Else
            handleHistorySync(CType(e.Control, IOsiChannel), _history, _online, CStr(IIf(e.Direction = Axis.X, _constEvent_xUnitChanged, _constEvent_yUnitChanged)))
        End If

    End Sub

    ''' <summary>
    ''' Cursor visibility is mirrored in both directions, like the other settings.
    ''' </summary>
    Private Sub _history__ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _history._ShowCursorsChanged, _online._ShowCursorsChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged)
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_ShowCursorsChanged)
        End If
    End Sub

    ''' <summary>
    ''' Copies one named setting from sourceViewer to targetViewer. Setting the target raises the
    ''' target's own change event, which re-enters here. Because _ignoreEvent is still True at that
    ''' point, the echo is dropped instead of looping back. A Nothing source or target makes the
    ''' call do nothing.
    ''' </summary>
    Private Sub handleHistorySync(ByVal channel As IOsiChannel, ByVal sourceViewer As INTERFACEs.IOsiControl, ByVal targetViewer As IOsiControl, ByVal eventName As String)
        If _ignoreEvent Then
        Else
            If sourceViewer Is Nothing Then
            Else
                If targetViewer Is Nothing Then
                Else
                    ' The Finally resets the flag even if a setter throws. Without it, all later
                    ' syncing would stay blocked.
                    Try
                        _ignoreEvent = True
                        Dim channelIndex As Integer
                        ' A Nothing channel means a viewer-level setting. A name not listed in
                        ' this Select is silently ignored.
                        If channel Is Nothing Then
                            Select Case eventName
                                Case _constEvent_ShowCursorsChanged
                                    ' Both viewers are cast to the offline interface. This throws
                                    ' if either side does not implement it.
                                    DirectCast(targetViewer, IPointStreamViewerOffline).SetShowCursors(DirectCast(sourceViewer, IPointStreamViewerOffline).ShowCursors)


                                Case _constEvent_SameScalingForAllChannelsEnabled
                                    targetViewer.SetSameScalingForAllChannelsEnabled(sourceViewer.SameScalingForAllChannelsEnabled)
                                Case _constEvent_SelectedChannelFocusedChanged
                                    targetViewer.SetSelectedChannelFocused(sourceViewer.SelectedChannelFocused)
                                Case _constEvent_x
                                    targetViewer.SetRangeXzoomEnabled(sourceViewer.RangeXzoomEnabled)
                                Case _constEvent_y
                                    targetViewer.SetRangeYzoomEnabled(sourceViewer.RangeYzoomEnabled)
                                Case _constEvent_xy
                                    targetViewer.SetZoomEnabled(sourceViewer.ZoomEnabled)
                                Case _constEvent_SelectedChannelChanged
                                    ' This stays False until the Opened handler enables it, so
                                    ' selection changes before linking are not mirrored.
                                    If _channelSelectedEventEnabled = False Then
                                    Else
                                        Dim listPenSelected = New List(Of IOsiChannel)
                                        ' Starts with the group-channel selection. When the source
                                        ' is focused, this single entry is the whole list.
                                        listPenSelected.Add(sourceViewer.SelectedChannel(UniqueState.GroupChannel))
                                        If sourceViewer.SelectedChannelFocused Then
                                            'Falls focused, dann ja keine wechsel der channelSelectedChannel, weil ist ja immer .SelectedChannel(1)
                                        Else 'ansonsten
                                            ' Net effect of the following Select: if the selected
                                            ' channel's Unique is SingleChannel,
                                            ' uniqueSingleChannel ends as None and
                                            ' uniqueGroupChannel as SingleChannel. For None or any
                                            ' other value, both stay None.
                                            Dim uniqueSingleChannel = UniqueState.None
                                            Dim uniqueGroupChannel = UniqueState.None
                                            Select Case listPenSelected(0).Unique
                                                Case UniqueState.None
                                                    uniqueSingleChannel = UniqueState.SingleChannel
                                                    uniqueSingleChannel = UniqueState.None
                                                Case UniqueState.SingleChannel
                                                    uniqueGroupChannel = UniqueState.None
                                                    uniqueGroupChannel = UniqueState.SingleChannel
                                            End Select
                                            ' The list is rebuilt with two groups. For each state,
                                            ' either its same-scaling channel (when
                                            ' SameScalingSelected) or all its channels are added.
                                            ' When both states are None, the same group is added
                                            ' twice.
                                            listPenSelected.Clear()
                                            If sourceViewer.SameScalingSelected(uniqueSingleChannel) Then
                                                listPenSelected.Add(sourceViewer.SameScalingChannel(uniqueSingleChannel))
                                            Else
                                                listPenSelected.AddRange(sourceViewer.OsiChannels(uniqueSingleChannel))
                                            End If
                                            If sourceViewer.SameScalingSelected(uniqueGroupChannel) Then
                                                listPenSelected.Add(sourceViewer.SameScalingChannel(uniqueGroupChannel))
                                            Else
                                                listPenSelected.AddRange(sourceViewer.OsiChannels(uniqueGroupChannel))
                                            End If
                                        End If

                                        ' Only channels whose Selected flag is True are passed on.
                                        ' Each one is selected on the target at the same index it
                                        ' has in the source's AllOsiChannels.
                                        For Each channelSelected In listPenSelected

                                            If Not channelSelected.Selected Then
                                            Else
                                                channelIndex = sourceViewer.AllOsiChannels.IndexOf(channelSelected)
                                                ' A channel missing from AllOsiChannels gives -1 and
                                                ' is skipped. The target must have at least as many
                                                ' channels as the source, otherwise the indexer
                                                ' fails.
                                                If channelIndex < 0 Then
                                                Else
                                                    targetViewer.SelectChannel(targetViewer.AllOsiChannels(channelIndex))
                                                End If
                                            End If
                                        Next

                                    End If

                            End Select
                        Else
                            ' Per-channel settings are matched by position. A channel that is not
                            ' in the source list (index -1) is ignored.
                            channelIndex = sourceViewer.AllOsiChannels.IndexOf(channel)
                            If channelIndex < 0 Then
                            Else
                                Select Case eventName

                                    Case _constEvent_SteppedChanged
                                        ' This copies the viewer-level stepped flag, not a
                                        ' per-channel value.
                                        targetViewer.SetRangeXstepped(sourceViewer.RangeXstepped)
                                    Case _constEvent_PenChanged
                                        targetViewer.AllOsiChannels(channelIndex).SetPen(sourceViewer.AllOsiChannels(channelIndex).Pen)
                                    Case _constEvent_PenColorChanged
                                        Try
                                            ' The color set is wrapped between ForceNextSetXXX and
                                            ' DeForceNextSetXXX on the target channel. The Finally
                                            ' ensures DeForce runs even if SetPenColor throws.
                                            DirectCast(targetViewer.AllOsiChannels(channelIndex), ICarSystemControl).ForceNextSetXXX()
                                            targetViewer.AllOsiChannels(channelIndex).SetPenColor(sourceViewer.AllOsiChannels(channelIndex).PenColor)
                                        Finally
                                            DirectCast(targetViewer.AllOsiChannels(channelIndex), ICarSystemControl).DeForceNextSetXXX()
                                        End Try
                                    Case _constEvent_RangeYtextChanged
                                        ' Y range text belongs to the ICarSystem view of a
                                        ' channel, so both source and target channels are cast to
                                        ' it.
                                        CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeYtext(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeYtext)
                                    Case _constEvent_PointMarkedChanged
                                        targetViewer.AllOsiChannels(channelIndex).SetPointMarked(sourceViewer.AllOsiChannels(channelIndex).PointMarked)
                                    Case _constEvent_xUnitChanged
                                        ' Units are copied per axis through ICarSystem, following
                                        ' the X/Y choice made in the unit handler.
                                        CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeXunit(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeXunit)
                                    Case _constEvent_yUnitChanged
                                        CType(targetViewer.AllOsiChannels(channelIndex), ICarSystem).SetRangeYunit(CType(sourceViewer.AllOsiChannels(channelIndex), ICarSystem).RangeYunit)
                                End Select

                            End If

                        End If
                    Finally
                        ' Re-arms the dispatcher for the next genuine change.
                        _ignoreEvent = False
                    End Try

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the new language to every channel in OsiChannels and to the three same-scaling
    ''' channels, one for each UniqueState. Each of these must implement ILanguageProperty, or CType
    ''' throws.
    ''' </summary>
    Private Sub DaldatorOsiControl__LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs)
        For Each osiControl As IOsiChannel In OsiChannels
            CType(osiControl, ILanguageProperty).SetLanguage(e.Language)
        Next
        CType(SameScalingChannel(UniqueState.SingleChannel), ILanguageProperty).SetLanguage(e.Language)
        CType(SameScalingChannel(UniqueState.None), ILanguageProperty).SetLanguage(e.Language)
        CType(SameScalingChannel(UniqueState.GroupChannel), ILanguageProperty).SetLanguage(e.Language)
    End Sub

    ''' <summary>
    ''' Returns one neighbor index per channel, in OsiChannels order. With no channels, ret is
    ''' declared as ret(-1), a zero-length array. Each channel must be the concrete OsiChannel
    ''' class, or DirectCast throws.
    ''' </summary>
    Public Function GetMouseNeighborPointIndexArray() As Integer() Implements IOsiControl.GetMouseNeighborPointIndexArray
        Dim ret(OsiChannels.Count - 1) As Integer

        For i As Integer = 0 To OsiChannels.Count - 1
            ret(i) = CInt(DirectCast(OsiChannel(i), DALDATOR.Framework.Core.Classes.OsiChannel).GetMouseNeighborPointIndex())
        Next

        Return ret

    End Function

    ''' <summary>
    ''' Only the first channel is asked. With no channels the result is -1, which callers can test
    ''' before indexing.
    ''' </summary>
    Public Overridable Function GetRangeXminNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXminNeighborPointIndex
        If OsiChannels.Count = 0 Then
            Return -1
        Else
            Return CInt(DirectCast(OsiChannel(0), DALDATOR.Framework.Core.Classes.OsiChannel).GetRangeXminNeighborPointIndex())
        End If

    End Function

    ''' <summary>
    ''' This is the counterpart to the minimum: the last channel answers, and -1 still means there
    ''' are no channels.
    ''' </summary>
    Public Overridable Function GetRangeXmaxNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXmaxNeighborPointIndex
        If OsiChannels.Count = 0 Then
            Return -1
        Else
            Return CInt(DirectCast(OsiChannel(OsiChannels.Count - 1), DALDATOR.Framework.Core.Classes.OsiChannel).GetRangeXmaxNeighborPointIndex())
        End If


    End Function

    ''' <summary>
    ''' Switches the control to offline mode and builds its channels from the stored recording.
    ''' </summary>
    Public Overridable Sub Open(ByVal offlineData As OsiOfflineData) Implements IOsiControl.Open
        _isOffline = True
        SetOfflineData(offlineData)
        ' Evaluated after SetOfflineData has stored the new data. The control counts as history
        ' exactly when HistoryData is present.
        _isHistory = Not HistoryData Is Nothing


        With offlineData
            Dim rangeYunitArray As String() = .RangeYunitarray
            Dim rangeYnameArray As String() = .RangeYnamearray
            Dim penArray As System.Drawing.Pen() = .PenArray
            Dim uniqueArray As UniqueState() = .UniqueArray
            ' The X span is passed in milliseconds. For example, a start of 10:00:00 and an end of
            ' 10:00:02.5 give 2500. The next argument is a fixed 0.
            Me.CreateChannels(.ChannelCount, .StartDate, .EndDate.Subtract(.StartDate).TotalMilliseconds, 0, .RangeYarray, rangeYunitArray, rangeYnameArray, penArray, uniqueArray, .PointMarked, .PointTotalClipVisible, .TabpageSettings, .RangeXgridCount, .RangeXgridHistoryBoardCount, .RangeXzoomMinDiff, .RangeXdisplayFormat, .FlagArray)
            ' The same array objects handed to CreateChannels are written back into offlineData
            ' afterwards.
            offlineData.setDataArray(rangeYunitArray, rangeYnameArray, penArray, uniqueArray)
            ' Links the data back to this control, so offlineData knows which control displays it.
            offlineData.OsiControl = Me
        End With

    End Sub

End Class
End Namespace
