' Extends the zoomable chart control so that display formats reach its channels, and exposes its
' left and right channel sets and their same-scaling channels. It also exposes a flag setting
' applied to every channel and a clip-visibility switch that raises a change event. The larger
' part keeps a history view in step with the live view it was opened from. When this control opens
' in History mode, it binds the live source and itself through WithEvents fields and copies the
' current states across once. After that, each change event from either side is passed by
' handleHistorySync from the sender to the other view, until the live view closes and the links
' are cleared.
Option Explicit On
Option Infer On

Imports System.Drawing
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Collections
Imports DALDATOR.Framework.Core.Delegates
Imports System.ComponentModel

Namespace DALDATOR.Framework.Core.Classes

<TypeConverter(GetType(ExpandableObjectConverter)), ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png"), DebuggerDisplay("{ToString}")> _
Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl
    Implements IFotGraphControl
    Implements IOsiControl

#Region "Functions"

    ''' <summary>
    ''' The channels are updated only when the base class accepts the format, and the result reports
    ''' the base call alone, whatever the channels do with the value.
    ''' </summary>
    Public Overrides Function SetRangeXdisplayFormat(ByVal value As String) As Boolean
        If MyBase.SetRangeXdisplayFormat(value) Then
            ' A null channel collection skips the loop but still returns True, because the base
            ' already took the format.
            If Not AllOsiChannels Is Nothing Then
                For Each m_channel As IOsiChannel In OsiChannels
                    m_channel.SetRangeXdisplayFormat(value)
                Next
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern as the X format: if the base accepts, each channel in AllOsiChannels gets the Y
    ''' format, and the return value mirrors the base result.
    ''' </summary>
    Public Overrides Function SetRangeYdisplayFormat(ByVal value As String) As Boolean
        If MyBase.SetRangeYdisplayFormat(value) Then
            If Not AllOsiChannels Is Nothing Then
                For Each m_channel As IOsiChannel In AllOsiChannels
                    m_channel.SetRangeYdisplayFormat(value)
                Next
            End If
            Return True
        End If
        Return False
    End Function

#End Region 'Functions

#Region "Properties"
    ''' <summary>
    ''' Liefert die als erstes angemeldeten/die linke(n) OsiChannels
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows ReadOnly Property OsiChannels_Left() As OsiChannelPointCollection Implements ICsharpOsiControl.OsiChannels_Left
        Get
            ' The left set is the OsiChannels lookup filtered by UniqueState.LeftOnly; this
            ' property only forwards that state.
            Return OsiChannels(UniqueState.LeftOnly)
        End Get
    End Property
    ''' <summary>
    ''' Liefert die als zweites angemeldeten/die rechte(n) OsiChannels
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows ReadOnly Property OsiChannels_Right() As OsiChannelPointCollection Implements ICsharpOsiControl.OsiChannels_Right
        Get
            ' Mirror of the left accessor, filtered with UniqueState.RightOnly.
            Return OsiChannels(UniqueState.RightOnly)
        End Get
    End Property

    ''' <summary>
    ''' Liefert den SameScalingChannel der linken Seite
    ''' </summary>
    Public Shadows ReadOnly Property SameScalingChannel_Left() As IOsiSameScaling Implements ICsharpOsiControl.SameScalingChannel_Left
        Get
            ' Forwards to the SameScalingChannel lookup for the left side only.
            Return SameScalingChannel(UniqueState.LeftOnly)
        End Get
    End Property
    ''' <summary>
    ''' Liefert den SameScalingChannel der rechten Seite
    ''' </summary>
    Public Shadows ReadOnly Property SameScalingChannel_Right() As IOsiSameScaling Implements ICsharpOsiControl.SameScalingChannel_Right
        Get
            ' Forwards to the SameScalingChannel lookup for the right side only.
            Return SameScalingChannel(UniqueState.RightOnly)
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the property grid; the value is derived from the channels rather than stored on
    ''' the control.
    ''' </summary>
    <Category("Behavior - OsiControl"), [ReadOnly](True), Description("Effective OsiFlagParam for all Flag on every Channel"), Browsable(False)> _
    Public Overridable Shadows Property FlagVisible() As OsiFlagParam Implements IOsiControl.FlagVisible
        Get
            ' Returns the first channel flag that is not Unset, in collection order. With no
            ' channels, or with all of them Unset, the result is Unset, so channels that disagree
            ' are reported by their first set value.
            For Each osiChannel As IOsiChannel In OsiChannels
                Dim osiFlag As OsiFlagParam = osiChannel.FlagVisible
                If osiFlag <> OsiFlagParam.Unset Then Return osiFlag
            Next
            Return OsiFlagParam.Unset
        End Get
        Set(ByVal value As OsiFlagParam)
            SetFlagVisible(value)
        End Set
    End Property

    ''' <summary>
    ''' Writes the flag to every channel and returns True if at least one channel held a different
    ''' value beforehand.
    ''' </summary>
    Public Overridable Overloads Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean Implements IOsiControl.SetFlagVisible
        Dim changed As Boolean = False
        For Each osiChannel As IOsiChannel In OsiChannels
            ' OrElse only skips the comparison once a change is found; the assignment below still
            ' runs for each channel. For example, with flags (value, Unset), the second channel
            ' makes changed True.
            changed = changed OrElse Not osiChannel.FlagVisible = value
            osiChannel.FlagVisible = value
        Next
        Return changed
    End Function


    ''' <summary>
    ''' Backing store for PointTotalClipVisible; only SetPointTotalClipVisible writes it.
    ''' </summary>
    Dim _pointTotalClipVisible As Boolean
    Public Function SetPointTotalClipVisible(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointTotalClipVisible
        ' An unchanged value returns False without raising the event, so listeners are only told
        ' about real changes.
        If _pointTotalClipVisible = value Then Return False
        _pointTotalClipVisible = value
        OnPointTotalClipVisibleChanged(System.EventArgs.Empty)
        Return True
    End Function

    ''' <summary>
    ''' Raised only from OnPointTotalClipVisibleChanged after the field has been updated, so
    ''' handlers read the new value.
    ''' </summary>
    Public Event _PointTotalClipVisibleChanged As IOsiControl._PointTotalClipVisibleChangedEventHandler Implements IOsiControl._PointTotalClipVisibleChanged
    <DebuggerNonUserCode()> _
    Protected Overridable Overloads Sub OnPointTotalClipVisibleChanged(ByVal e As System.EventArgs)
        RaiseEvent _PointTotalClipVisibleChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The setter discards the Boolean from SetPointTotalClipVisible; callers that need to know
    ''' whether anything changed must call the method directly.
    ''' </summary>
    Public Property PointTotalClipVisible() As Boolean Implements IOsiControl.PointTotalClipVisible
        <DebuggerNonUserCode()> _
        Get
            Return _pointTotalClipVisible
        End Get
        Set(ByVal value As Boolean)
            SetPointTotalClipVisible(value)
        End Set
    End Property

#End Region 'Properties

#Region "OsiControlHistorySync"

    ''' <summary>
    ''' WithEvents links for history sync. _osiControl watches this control's own Opened event,
    ''' _online is the live source and _history is this control; the handlers below are wired to
    ''' both _online and _history.
    ''' </summary>
    Dim WithEvents _osiControl As IOsiControl
    Dim WithEvents _online As IPointStreamViewerOnline
    Dim WithEvents _history As IPointStreamViewerOffline

    ''' <summary>
    ''' Assigning Me to the WithEvents field is what makes the Opened handler receive this control's
    ''' own event. Channel-selected events stay off until a History open turns them on.
    ''' </summary>
    Private Sub ctrHistorySync()
        _osiControl = Me
        '//geändert dd 22.07.2014
        _channelSelectedEventEnabled = False
        '//Ende geändert
    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing detaches every handler bound to them, so no state
    ''' is passed between views until the next History open binds them again.
    ''' </summary>
    Private Sub disposeHistorySync()
        _osiControl = Nothing
        _online = Nothing
        _history = Nothing
        _channelSelectedEventEnabled = False
    End Sub

    Private Sub _osiControl_historySync__Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles _osiControl._Opened
        ' Sync is set up only for History opens; any other open mode leaves _online and _history
        ' unset, so none of the change handlers fire.
        If OpenMode = OsiOpenMode.History Then
            ' The live control this history view was created from becomes the other side of the
            ' sync.
            _online = HistoryData.SourceOnlineControl
            ' This control is stored as the offline side, so its own change events also reach the
            ' shared handlers.
            _history = Me
            '//geändert dd 22.07.2014
            _channelSelectedEventEnabled = True
            '//Ende geändert
            handleHistorySync(Nothing, _online, _history, _channelSelectedEventEnabled) '<--907 ReadWrite??
            '//Geändert dd. 25.07.2013
            ' These calls copy each state once from the live view to the history view, so the
            ' history view starts in step before any change event arrives. The channel settings
            ' are copied channel by channel.
            If _online IsNot Nothing Then
                For Each onlineChannel As IOsiChannel In _online.AllOsiChannels
                    handleHistorySync(onlineChannel, _online, _history, _constEvent_PenChanged)
                    handleHistorySync(onlineChannel, _online, _history, _constEvent_PenColorChanged)
                    handleHistorySync(onlineChannel, _online, _history, _constEvent_PointMarkedChanged)
                    handleHistorySync(onlineChannel, _online, _history, _constEvent_RangeYtextChanged)
                    handleHistorySync(onlineChannel, _online, _history, _constEvent_SteppedChanged)
                Next
            End If
            ' These settings belong to the whole control rather than to single channels, so they
            ' are passed with no channel. They run whether or not a live source was found.
            handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled)
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged)
            handleHistorySync(Nothing, _online, _history, _constEvent_x)
            handleHistorySync(Nothing, _online, _history, _constEvent_y) '<--906
            handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged) '<--905
        End If
    End Sub

    ''' <summary>
    ''' Closing the live view ends the sync; clearing the fields also unhooks this handler.
    ''' </summary>
    Private Sub _online__Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._Closed
        disposeHistorySync()
    End Sub

    ''' <summary>
    ''' Every handler uses the same scheme: the sender is the source and the other view is the
    ''' target, so changes flow both ways. The event key tells handleHistorySync which state to
    ''' copy.
    ''' </summary>
    Private Sub _Online__PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PenChanged, _history._PenChanged
        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PenChanged) '<--1749
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PenChanged)
        End If
    End Sub

    Private Sub _Online__PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PenColorChanged, _history._PenColorChanged

        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PenColorChanged) '<--1749
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PenColorChanged)
        End If

    End Sub

    ''' <summary>
    ''' Passes the event's control rather than a channel, under the Y range-text key.
    ''' </summary>
    Private Sub _Online__RangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Handles _online._RangeTextChanged, _history._RangeTextChanged
        If sender Is _online Then
            handleHistorySync(e.Control, _online, _history, _constEvent_RangeYtextChanged)
        Else
            handleHistorySync(e.Control, _history, _online, _constEvent_RangeYtextChanged)
        End If
    End Sub

    ''' <summary>
    ''' Stepped changes on the X range are passed with the event's control under the stepped key.
    ''' </summary>
    Private Sub _online__RangeXsteppedChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _online._RangeXsteppedChanged, _history._RangeXsteppedChanged

        If sender Is _online Then
            handleHistorySync(e.Control, _online, _history, _constEvent_SteppedChanged) '<--1748
        Else
            handleHistorySync(e.Control, _history, _online, _constEvent_SteppedChanged)
        End If

    End Sub

    Private Sub _online__PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _online._PointMarkedChanged, _history._PointMarkedChanged
        If sender Is _online Then
            handleHistorySync(e.Channel, _online, _history, _constEvent_PointMarkedChanged) '<--1750
        Else
            handleHistorySync(e.Channel, _history, _online, _constEvent_PointMarkedChanged)
        End If
    End Sub

    Private Sub _online__SameScalingForAllChannelsEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._SameScalingForAllChannelsEnabledChanged, _history._SameScalingForAllChannelsEnabledChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SameScalingForAllChannelsEnabled) '<--907 ReadWrite??
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SameScalingForAllChannelsEnabled)
        End If
    End Sub

    ''' <summary>
    ''' Selection is passed with no channel; only the direction and the key vary.
    ''' </summary>
    Private Sub _online__SelectedChannelChanged(ByVal sender As Object, ByVal e As SelectedChannelChangedEventArgs) Handles _online._SelectedChannelChanged, _history._SelectedChannelChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelChanged)
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelChanged)
        End If
    End Sub

    Private Sub _history__SelectedChannelFocusedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._SelectedChannelFocusedChanged, _history._SelectedChannelFocusedChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_SelectedChannelFocusedChanged) '<--905
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_SelectedChannelFocusedChanged)
        End If
    End Sub

    ''' <summary>
    ''' Zoom-enabled changes are keyed per axis, not by one fixed key.
    ''' </summary>
    Private Sub _history__ZoomEnabledChanged(ByVal sender As Object, ByVal e As AxisEventArgs) Handles _online._ZoomEnabledChanged, _history._ZoomEnabledChanged
        'HACK Zoom May Be Changed BY ICSHARPOSICONTROL

        If sender Is _online Then
            ' The key is the zoom prefix followed by the axis direction's name, so each axis gets
            ' its own key.
            handleHistorySync(Nothing, _online, _history, _constEvent_zoom_ & e.Direction.ToString) '<--940
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_zoom_ & e.Direction.ToString) '<--940
        End If

    End Sub

    ''' <summary>
    ''' Unit changes pick their key by axis: Axis.X maps to the X-unit key, and any other direction
    ''' maps to the Y-unit key.
    ''' </summary>
    Private Sub _online__RangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs) Handles _online._RangeUnitChanged, _history._RangeUnitChanged
        If sender Is _online Then
            ' IIf evaluates both constants and returns an Object, which is then passed as the
            ' event key.
            handleHistorySync(e.Control, _online, _history, IIf(e.Direction = Axis.X, _constEvent_xUnitChanged, _constEvent_yUnitChanged))
        Else
            handleHistorySync(e.Control, _history, _online, IIf(e.Direction = Axis.X, _constEvent_xUnitChanged, _constEvent_yUnitChanged))
        End If
    End Sub


    ''' <summary>
    ''' The cursor-visibility state is copied as a whole-control setting, with no channel, in
    ''' whichever direction the sender dictates.
    ''' </summary>
    Private Sub _history__ShowCursorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _online._ShowCursorsChanged, _history._ShowCursorsChanged
        If sender Is _online Then
            handleHistorySync(Nothing, _online, _history, _constEvent_ShowCursorsChanged) '<--941
        Else
            handleHistorySync(Nothing, _history, _online, _constEvent_ShowCursorsChanged)
        End If
    End Sub

#End Region 'OsiControlHistorySync

End Class 'ImpacosiControl
End Namespace
