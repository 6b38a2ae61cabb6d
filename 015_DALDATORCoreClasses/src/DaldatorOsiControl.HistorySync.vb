' Keeps a control opened as history and the online control it came from in two-way sync. On
' opening, it links the online source and this control, then pushes the online viewer settings
' into this control. After that, change events from either side are copied to the other, by
' channel index for channel settings. All copying goes through handleHistorySync, whose
' _ignoreEvent flag stops the target's own change event from bouncing back. The file also passes
' language changes to the channels, reports neighbour point indices and builds a shared pen table.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region "HistorySync"

    ''' <summary>
    ''' Online source control. Its events and the matching events of _history go to the same
    ''' handlers, which use the sender to decide the copy direction.
    ''' </summary>
    Private WithEvents _online As IPointStreamViewerOnline
    ''' <summary>
    ''' Set to this instance in the Opened handler, so events from the history side come from this
    ''' control itself.
    ''' </summary>
    Private WithEvents _history As IPointStreamViewerOffline
    ''' <summary>
    ''' Gate for copying channel selection. It stays False until a history link exists and goes back
    ''' to False when the link is torn down.
    ''' </summary>
    Private _channelSelectedEventEnabled As Boolean


    ''' <summary>
    ''' Starts with selection sync off. It is only switched on after _online and _history are both
    ''' set.
    ''' </summary>
    Private Sub ctrHistorySync()
        _osiControl = Me
        Me._channelSelectedEventEnabled = False
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing detaches their Handles-bound handlers, so no
    ''' further sync happens after this runs.
    ''' </summary>
    Private Sub disposeHistorySync()
        _osiControl = Nothing
        _online = Nothing
        _history = Nothing
        Me._channelSelectedEventEnabled = False
    End Sub

    'Wird bei DaldatorOsiControl einen Open ausgelöst, werden _online und _history 
    'entsprechend gesetzt und die Events gefetcht.
    Private Sub _osiControl_historySync__Opened(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Only a control opened as history links itself to an online source. In any other mode
        ' nothing is wired.
        If Me.OpenMode <> OsiOpenMode.OpenAsHistory Then Exit Sub
        _online = Me.HistoryData.SourceOnlineControl
        _history = Me

        ' This must happen before the SelectedChannelChanged push below, or handleHistorySync
        ' skips copying the selection.
        Me._channelSelectedEventEnabled = True

        ' Each call passes no channel, so it runs the channel-less branch of handleHistorySync.
        ' Names handled only in the channel-indexed part have no effect in these calls.
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_xy)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_PenChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_PenColorChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_PointMarkedChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_RangeYtextChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_SteppedChanged)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_x)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_y)
        Me.handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged)

    End Sub

    ''' <summary>
    ''' When the online source closes, both links are dropped so neither control keeps updating the
    ''' other.
    ''' </summary>
    Private Sub _online__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._Closed
        disposeHistorySync()
    End Sub

#Region "EVT_Module"

    ''' <summary>
    ''' Every handler in this region follows one pattern. An event from _online copies online to
    ''' history, and any other sender copies history to online.
    ''' </summary>
    Private Sub _Online__PenChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) _
    Handles _online._PenChanged, _history._PenChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Channel, _online, _history, _constEvent_PenChanged)
        Else
            Me.handleHistorySync(e.Channel, _history, _online, _constEvent_PenChanged)
        End If
    End Sub

    Private Sub _Online__PenColorChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) _
    Handles _online._PenColorChanged, _history._PenColorChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Channel, _online, _history, _constEvent_PenColorChanged)
        Else
            Me.handleHistorySync(e.Channel, _history, _online, _constEvent_PenColorChanged)
        End If
    End Sub

    Private Sub _Online__RangeTextChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.CarSystemEventArgs) _
    Handles _online._RangeTextChanged, _history._RangeTextChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Control, _online, _history, _constEvent_RangeYtextChanged)
        Else
            Me.handleHistorySync(e.Control, _history, _online, _constEvent_RangeYtextChanged)
        End If
    End Sub

    Private Sub _online__RangeXsteppedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs) _
    Handles _online._RangeXsteppedChanged, _history._RangeXsteppedChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Control, _online, _history, _constEvent_SteppedChanged)
        Else
            Me.handleHistorySync(e.Control, _history, _online, _constEvent_SteppedChanged)
        End If
    End Sub

    Private Sub _online__PointMarkedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) _
    Handles _online._PointMarkedChanged, _history._PointMarkedChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Channel, _online, _history, _constEvent_PointMarkedChanged)
        Else
            Me.handleHistorySync(e.Channel, _history, _online, _constEvent_PointMarkedChanged)
        End If
    End Sub

    Private Sub _online__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _online._SameScalingForAllChannelsEnabledChanged, _history._SameScalingForAllChannelsEnabledChanged
        If sender Is _online Then
            Me.handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled)
        Else
            Me.handleHistorySync(Nothing, _history, _online, _constEvent_SameScalingForAllChannelsEnabled)
        End If
    End Sub

    Private Sub _online__SelectedChannelChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SelectedChannelChangedEventArgs) _
    Handles _online._SelectedChannelChanged, _history._SelectedChannelChanged
        If sender Is _online Then
            Me.handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
        Else
            Me.handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelChanged)
        End If
    End Sub

    Private Sub _history__SelectedChannelFocusedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _online._SelectedChannelFocusedChanged, _history._SelectedChannelFocusedChanged
        If sender Is _online Then
            Me.handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged)
        Else
            Me.handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelFocusedChanged)
        End If
    End Sub


    ''' <summary>
    ''' The event name is the zoom prefix plus the axis direction text. It is acted on only if the
    ''' result equals one of the zoom constants compared in handleHistorySync.
    ''' </summary>
    Private Sub _history__ZoomEnabledChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.AxisEventArgs) _
    Handles _online._ZoomEnabledChanged, _history._ZoomEnabledChanged
        If sender Is _online Then
            Me.handleHistorySync(Nothing, _online, _history, _constEvent_zoom_ & e.Direction.ToString)
        Else
            Me.handleHistorySync(Nothing, _history, _online, _constEvent_zoom_ & e.Direction.ToString)
        End If
    End Sub

    ''' <summary>
    ''' IIf returns an Object, so CStr turns the chosen x or y unit constant back into a string.
    ''' </summary>
    Private Sub _online__RangeUnitChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.CarSystemEventArgs) _
    Handles _online._RangeUnitChanged, _history._RangeUnitChanged
        If sender Is _online Then
            Me.handleHistorySync(e.Control, _online, _history, CStr(IIf(e.Direction = Axis.x, _constEvent_xUnitChanged, _constEvent_yUnitChanged)))
        Else
            Me.handleHistorySync(e.Control, _history, _online, CStr(IIf(e.Direction = Axis.x, _constEvent_xUnitChanged, _constEvent_yUnitChanged)))
        End If
    End Sub

    Private Sub _history__ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _online._ShowCursorsChanged, _history._ShowCursorsChanged
        If sender Is _online Then
            Me.handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged)
        Else
            Me.handleHistorySync(Nothing, _history, _online, _constEvent_ShowCursorsChanged)
        End If
    End Sub


#End Region


#Region "handleSync"
    ''' <summary>
    ''' Re-entrancy guard. While a value is being copied, the target raises its own change event,
    ''' and this flag makes that nested call return at once.
    ''' </summary>
    Private _ignoreEvent As Boolean

    ''' <summary>
    ''' Copies one setting named by eventName from sourceViewer to targetViewer. With no channel it
    ''' copies a viewer-wide setting. With a channel it copies that channel's setting to the channel
    ''' at the same position in the target's AllOsiChannels.
    ''' </summary>
    Private Sub handleHistorySync(ByVal channel As IOsiChannel, ByVal sourceViewer As IOsiControl,
                                   ByVal targetViewer As IOsiControl, ByVal eventName As String)

        If Me._ignoreEvent Then Exit Sub

        If sourceViewer Is Nothing Then Exit Sub
        If targetViewer Is Nothing Then Exit Sub

        ' The flag is cleared in Finally, so an exception in a setter cannot leave sync switched
        ' off for good.
        Try
            Me._ignoreEvent = True
            Dim indexInViewer As Integer
            If channel Is Nothing Then
                Select Case eventName
                    Case Is = _constEvent_ShowCursorsChanged
                        ' Both viewers must implement IPointStreamViewerOffline here, or CType
                        ' throws.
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
                    Case Is = _constEvent_SelectedChannelChanged

                        If Me._channelSelectedEventEnabled Then
                            ' The starting candidate is the source's selected channel across all
                            ' uniqueness groups.
                            Dim states As List(Of IOsiChannel) = New List(Of IOsiChannel)
                            states.Add(sourceViewer.SelectedChannel(UniqueState.All))

                            ' Unless the focused-channel mode is on, the candidates are rebuilt
                            ' per uniqueness group. A group contributes its same-scaling channel
                            ' if that channel is selected, otherwise all of its channels.
                            If Not sourceViewer.SelectedChannelFocused Then

                                Dim uniqueFilter As UniqueState
                                Dim nonUniqueFilter As UniqueState

                                ' Both cases assign the same pair of filters. A Unique value
                                ' matching neither case leaves both filters at their default.
                                Select Case states.Item(0).Unique
                                    Case UniqueState.NonUnique
                                        uniqueFilter = UniqueState.Unique
                                        nonUniqueFilter = UniqueState.NonUnique
                                    Case UniqueState.Unique
                                        nonUniqueFilter = UniqueState.NonUnique
                                        uniqueFilter = UniqueState.Unique
                                End Select

                                ' The initial entry is discarded, and only the group-based
                                ' candidates are checked below.
                                states.Clear()
                                If sourceViewer.SameScalingSelected(uniqueFilter) = True Then
                                    states.Add(sourceViewer.SameScalingChannel(uniqueFilter))
                                Else
                                    states.AddRange(sourceViewer.OsiChannels(uniqueFilter))
                                End If


                                If sourceViewer.SameScalingSelected(nonUniqueFilter) = True Then
                                    states.Add(sourceViewer.SameScalingChannel(nonUniqueFilter))
                                Else
                                    states.AddRange(sourceViewer.OsiChannels(nonUniqueFilter))
                                End If

                            End If

                            Dim t As Integer
                            For Each oc As IOsiChannel In states
                                If oc.Selected Then
                                    ' Selection is mapped by position. If the source's selected
                                    ' channel sits at index 3 of AllOsiChannels, target item 3 is
                                    ' selected. This relies on both viewers listing channels in
                                    ' the same order.
                                    t = sourceViewer.AllOsiChannels.IndexOf(oc)
                                    ' A candidate not found in AllOsiChannels gives -1 and is
                                    ' skipped.
                                    If t >= 0 Then targetViewer.SelectChannel(targetViewer.AllOsiChannels.Item(t))
                                End If
                            Next

                        End If

                End Select
                ' Channel-less events end here, and the Finally block still clears the guard.
                Exit Sub
            End If

            ' The changed channel is located in the source. A channel not in the source's
            ' AllOsiChannels is ignored.
            indexInViewer = sourceViewer.AllOsiChannels.IndexOf(channel)
            If indexInViewer < 0 Then Exit Sub

            Select Case eventName
                Case Is = _constEvent_SteppedChanged
                    ' The stepped setting is copied at viewer level, even though the event carried
                    ' a channel.
                    targetViewer.SetRangeXstepped(sourceViewer.RangeXstepped)
                Case Is = _constEvent_PenChanged
                    targetViewer.AllOsiChannels(indexInViewer).SetPen(sourceViewer.AllOsiChannels(indexInViewer).Pen)
                Case Is = _constEvent_PenColorChanged
                    ' The target channel is put into forced-set mode only for this SetPenColor
                    ' call. DeForceNextSetXXX runs in Finally, so the mode is cleared even if
                    ' setting the colour throws.
                    Try
                        CType(targetViewer.AllOsiChannels(indexInViewer), ICarSystemControl).ForceNextSetXXX()
                        targetViewer.AllOsiChannels(indexInViewer).SetPenColor(sourceViewer.AllOsiChannels(indexInViewer).PenColor)
                    Finally
                        CType(targetViewer.AllOsiChannels(indexInViewer), ICarSystemControl).DeForceNextSetXXX()
                    End Try
                Case Is = _constEvent_RangeYtextChanged
                    ' Range text and units are set through ICarSystem, so both channels at this
                    ' index must implement it.
                    CType(targetViewer.AllOsiChannels(indexInViewer), ICarSystem).SetRangeYtext(CType(sourceViewer.AllOsiChannels(indexInViewer), ICarSystem).RangeYtext)
                Case Is = _constEvent_PointMarkedChanged
                    targetViewer.AllOsiChannels(indexInViewer).SetPointMarked(sourceViewer.AllOsiChannels(indexInViewer).PointMarked)
                Case Is = _constEvent_xUnitChanged
                    CType(targetViewer.AllOsiChannels(indexInViewer), ICarSystem).SetRangeXunit(CType(sourceViewer.AllOsiChannels(indexInViewer), ICarSystem).RangeXunit)
                Case Is = _constEvent_yUnitChanged
                    CType(targetViewer.AllOsiChannels(indexInViewer), ICarSystem).SetRangeYunit(CType(sourceViewer.AllOsiChannels(indexInViewer), ICarSystem).RangeYunit)
            End Select

        Finally
            Me._ignoreEvent = False
        End Try

    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Sets the new language on every channel in OsiChannels. The three same-scaling channels are
    ''' updated separately after the loop.
    ''' </summary>
    Private Sub DaldatorOsiControl__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs)

        For Each oc As IOsiChannel In Me.OsiChannels
            CType(oc, ILanguageProperty).SetLanguage(e.Language)
        Next

        ' Each same-scaling channel must implement ILanguageProperty, or CType throws.
        CType(Me.SameScalingChannel(UniqueState.Unique), ILanguageProperty).SetLanguage(e.Language)
        CType(Me.SameScalingChannel(UniqueState.NonUnique), ILanguageProperty).SetLanguage(e.Language)
        CType(Me.SameScalingChannel(UniqueState.All), ILanguageProperty).SetLanguage(e.Language)

    End Sub


#Region "INTERFACEs"

#Region "IOsiControl"


    ''' <summary>
    ''' Returns one neighbour index per channel, in OsiChannels order. With no channels the array
    ''' has upper bound -1, so it is empty. Each channel must be a concrete OsiChannel for the cast.
    ''' </summary>
    Public Function GetMouseNeighborPointIndexArray() As Integer() Implements IOsiControl.GetMouseNeighborPointIndexArray
        Dim arr(Me.OsiChannels.Count - 1) As Integer
        For i As Integer = 0 To Me.OsiChannels.Count - 1
            arr(i) = CType(CType(Me.OsiChannel(i), OsiChannel).GetMouseNeighborPointIndex, Integer)
        Next
        Return arr
    End Function

    ''' <summary>
    ''' Takes the x-minimum neighbour index from the first channel and returns -1 when there are no
    ''' channels.
    ''' </summary>
    Public Overridable Function GetRangeXminNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXminNeighborPointIndex
        If Me.OsiChannels.Count = 0 Then Return -1
        Return CType(CType(Me.OsiChannel(0), OsiChannel).GetRangeXminNeighborPointIndex, Integer)
    End Function

    ''' <summary>
    ''' Takes the x-maximum neighbour index from the last channel. With three channels it reads
    ''' channel index 2. It returns -1 when there are no channels.
    ''' </summary>
    Public Overridable Function GetRangeXmaxNeighborPointIndex() As Integer Implements IOsiControl.GetRangeXmaxNeighborPointIndex
        If Me.OsiChannels.Count = 0 Then Return -1
        Return CType(CType(Me.OsiChannel(Me.OsiChannels.Count - 1), OsiChannel).GetRangeXmaxNeighborPointIndex, Integer)
    End Function

#End Region


#End Region

    ''' <summary>
    ''' A table of 23 fully opaque pens, shared by all instances. The shared constructor builds it
    ''' once, before the type is first used.
    ''' </summary>
    Private Shared PenArray As Pen()
    Shared Sub New()
        PenArray = New Pen() {New Pen(Color.FromArgb(255, 0, 0, 255)), New Pen(Color.FromArgb(255, 255, 0, 0)), New Pen(Color.FromArgb(255, 0, 128, 0)), New Pen(Color.FromArgb(255, 128, 128, 0)), New Pen(Color.FromArgb(255, 85, 107, 47)), New Pen(Color.FromArgb(255, 255, 165, 0)), New Pen(Color.FromArgb(255, 154, 205, 50)), New Pen(Color.FromArgb(255, 0, 0, 139)), New Pen(Color.FromArgb(255, 184, 134, 11)), New Pen(Color.FromArgb(255, 169, 169, 169)), New Pen(Color.FromArgb(255, 139, 0, 139)), New Pen(Color.FromArgb(255, 85, 107, 47)), New Pen(Color.FromArgb(255, 233, 150, 122)), New Pen(Color.FromArgb(255, 143, 188, 139)), New Pen(Color.FromArgb(255, 47, 79, 79)), New Pen(Color.FromArgb(255, 0, 206, 209)), New Pen(Color.FromArgb(255, 255, 20, 147)), New Pen(Color.FromArgb(255, 0, 191, 255)), New Pen(Color.FromArgb(255, 178, 34, 34)), New Pen(Color.FromArgb(255, 34, 139, 34)), New Pen(Color.FromArgb(255, 255, 0, 255)), New Pen(Color.FromArgb(255, 220, 220, 220)), New Pen(Color.FromArgb(255, 30, 144, 255))}
    End Sub

End Class
