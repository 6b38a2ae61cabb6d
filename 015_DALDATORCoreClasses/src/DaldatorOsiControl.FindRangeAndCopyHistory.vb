' Connects the control's channels to callers in four ways. It forwards channel events as control
' events, with the control as sender. It searches the channel list for extreme X and Y ranges and
' shifts, and applies flag visibility to all channels at once. It copies online history into a
' viewer control. Every CopyHistory overload funnels into the three-argument version. That version
' blocks the source's point arrays, snapshots them into an OsiHistoryData, and then either
' refreshes a viewer already bound to the same source or reopens the viewer with the snapshot. It
' swaps in the copied point arrays and raises _HistoryCopied on both controls once the arrays are
' unblocked.
Option Explicit On
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core
Imports System.ComponentModel

Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl
    Implements ICsharpOsiControl
    Implements IFotGraphControl

#Region " Sample Events "
    ''' <summary>
    ''' Wird ausgelöst wenn ein Kanal aktualisiert wurde.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelSampled(ByVal sender As Object, ByVal e As OsiChannelSampleEventArgs)
        ' The incoming sender is dropped and the control itself is reported as sender, so
        ' subscribers see the control rather than the individual channel.
        RaiseEvent _Sampled(Me, e)
    End Sub
    Public Event _Sampled(ByVal Sender As Object, ByVal e As OsiChannelSampleEventArgs) Implements IOsiControl._Sampled

    ''' <summary>
    ''' Wird ausgelöst wenn sich die Verschiebung eines Kanals geändert hat 
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelShiftChanged(ByVal sender As Object, ByVal e As OsiChannelShiftChangedEventArgs)
        ' As with sampling, the control replaces the channel as sender; the channel's identity
        ' travels only inside e, if at all.
        RaiseEvent _ShiftChanged(Me, e)
    End Sub
    Public Event _ShiftChanged(ByVal Sender As Object, ByVal e As OsiChannelShiftChangedEventArgs) Implements IOsiControl._ShiftChanged

    ''' <summary>
    ''' Wird ausgelöst wenn der Bereichstext eines Kanals geändert wurde (nur positive Änderungen)
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelRangeTextChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)
        ' Only the event args are forwarded; the channel sender is not passed on to
        ' OnRangeTextChanged.
        OnRangeTextChanged(e)
    End Sub

    ''' <summary>
    ''' Wird ausgelöst wenn die Einheit eines Kanals geändert wurde (nur positive Änderungen)
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnChannelRangeUnitChanged(ByVal sender As Object, ByVal e As CarSystemEventArgs)
        OnRangeUnitChanged(e)
    End Sub
#End Region ' Sample Events

#Region " Range "
    ''' <summary>
    ''' Sucht den größten X-Bereich und liefert dessen Kanal zurück.
    ''' </summary>
    Public Function FindRangeXwidestChannel() As IOsiChannel Implements IOsiControl.FindRangeXwidestChannel
        ' The search starts from the default range, so a channel is chosen only if its absolute X
        ' span is strictly larger than that default's; on equal spans the earlier channel wins.
        Dim ch As IOsiChannel = Nothing
        Dim r As RangeF = Nothing
        If OsiChannels Is Nothing Then Return ch
        For Each chI As IOsiChannel In OsiChannels
            ' Math.Abs lets descending ranges (negative Diff) compete by size, so spans of -300
            ' and 200 choose the -300 channel.
            If (Math.Abs(chI.RangeX.Diff) > Math.Abs(r.Diff)) Then
                ch = chI
                r = chI.RangeX
            End If
        Next
        Return ch
    End Function

    ''' <summary>
    ''' Sucht den vordersten X-Bereich und liefert dessen Kanal zurück.
    ''' </summary>
    Public Function FindRangeXforeChannel() As IOsiChannel Implements IOsiControl.FindRangeXforeChannel
        ' An empty channel list also yields Nothing, because the loop never assigns ch.
        If OsiChannels Is Nothing Then Return Nothing
        Dim ch As IOsiChannel = Nothing
        Dim end_ As Double = Double.MinValue
        For Each chI As IOsiChannel In OsiChannels
            ' The strict comparison keeps the first channel on ties. A channel whose xCur is
            ' exactly Double.MinValue is never chosen.
            If (chI.xCur > end_) Then
                ch = chI
                end_ = chI.xCur
            End If
        Next
        Return ch
    End Function

    ''' <summary>
    ''' Sucht den hintersten X-Bereich und liefert dessen Kanal zurück.
    ''' </summary>
    Public Function FindRangeXbackChannel() As IOsiChannel Implements IOsiControl.FindRangeXbackChannel
        If OsiChannels Is Nothing Then Return Nothing
        Dim ch As IOsiChannel = Nothing
        Dim end_ As Double = Double.MaxValue
        For Each chI As IOsiChannel In OsiChannels
            ' Mirror of FindRangeXforeChannel: the smallest xCur wins, and the first channel wins
            ' on ties.
            If (chI.xCur < end_) Then
                ch = chI
                end_ = chI.xCur
            End If
        Next
        Return ch
    End Function

    ''' <summary>
    ''' Sucht das vorderste Ende und das hinterste Ende aller Bereiche und liefert somit einen gemischten Bereich aus beiden Werten.
    ''' </summary>
    Public Function FindRangeXsync() As Structures.RangeF Implements IOsiControl.FindRangeXsync
        If OsiChannels Is Nothing Then Return Nothing
        Dim end_ As Double = Double.MinValue
        Dim start_ As Double = Double.MaxValue

        ' Builds the union of all X ranges. For example, ranges 0..100 and 50..200 give 0..200,
        ' even though no single channel spans it.
        For Each channel As IOsiChannel In OsiChannels
            Dim xRangeI As RangeF = channel.RangeX
            ' Descending ranges are reversed before use, so that their Min/Max feed start_ and
            ' end_ the same way as ascending ones.
            If channel.RangeX.Diff < 0 Then
                Dim rev As RangeF = channel.RangeX
                rev.Reverse()
                xRangeI = rev
            End If
            If xRangeI.Min < start_ Then start_ = xRangeI.Min
            If xRangeI.Max > end_ Then end_ = xRangeI.Max
        Next

        ' The sentinels survive only when the loop ran zero times, so an empty channel list
        ' returns Nothing instead of a MaxValue..MinValue range.
        If end_ = Double.MinValue Then Return Nothing
        If start_ = Double.MaxValue Then Return Nothing

        Return New RangeF(start_, end_)
    End Function

    ''' <summary>
    ''' Sucht nach den Kanal mit dem grössten Shift nach rechts  und liefert dessen Kanal zurück.
    ''' </summary>
    Public Function FindRangeXrightShiftedChannel() As IOsiChannel Implements IOsiControl.FindRangeXrightShiftedChannel
        If OsiChannels Is Nothing Then Return Nothing
        Dim ch As IOsiChannel = Nothing
        Dim end_ As Double = Double.MinValue
        For Each chI As IOsiChannel In OsiChannels
            ' The largest RangeXshift wins, and the first channel wins on ties. Negative shifts
            ' compete normally against the MinValue start.
            If (chI.RangeXshift > end_) Then
                ch = chI
                end_ = chI.RangeXshift
            End If
        Next
        Return ch
    End Function

    ''' <summary>
    ''' Sucht den Kanal der am weitesten nach links verschoben ist und liefert dessen Kanal zurück
    ''' </summary>
    Public Function FindRangeXleftShiftedChannel() As IOsiChannel Implements IOsiControl.FindRangeXleftShiftedChannel
        If OsiChannels Is Nothing Then Return Nothing
        Dim ch As IOsiChannel = Nothing
        Dim end_ As Double = Double.MaxValue
        For Each chI As IOsiChannel In OsiChannels
            ' The smallest (most negative) RangeXshift wins, and the first channel wins on ties.
            If (chI.RangeXshift < end_) Then
                ch = chI
                end_ = chI.RangeXshift
            End If
        Next
        Return ch
    End Function

    ''' <summary>
    ''' Sucht den größten Y-Bereich und liefert dessen Kanal zurück.
    ''' </summary>
    Public Function FindRangeYwidestChannel() As IOsiChannel Implements IOsiControl.FindRangeYwidestChannel
        Dim ch As IOsiChannel = Nothing
        Dim r As RangeF = Nothing
        If OsiChannels Is Nothing Then Return ch
        For Each chI As IOsiChannel In OsiChannels
            ' Same selection rule as FindRangeXwidestChannel, applied to the Y ranges.
            If (Math.Abs(chI.RangeY.Diff) > Math.Abs(r.Diff)) Then
                ch = chI
                r = chI.RangeY
            End If
        Next
        Return ch
    End Function

#End Region ' Range

#Region " Property "

#Region " Flag "
    ''Keine Aufrufe in Public Sub FlagVisible setzen!
    ''Funktion über Public Sub SetFlagVisible aufrufen!
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overridable Property FlagVisible() As OsiFlagParam Implements IOsiControl.FlagVisible
        Get
            ' Returns the first channel flag that is not MultiSelect. MultiSelect is reported only
            ' when every channel has it or there are no channels.
            For Each ch As IOsiChannel In OsiChannels
                Dim fv As OsiFlagParam = ch.FlagVisible
                If fv <> OsiFlagParam.MultiSelect Then Return fv
            Next
            Return OsiFlagParam.MultiSelect
        End Get
        Set(ByVal Value As OsiFlagParam)
            ' The setter discards SetFlagVisible's change indicator; callers that need it must
            ' call SetFlagVisible directly.
            SetFlagVisible(Value)
        End Set
    End Property

    Public Overridable Function SetFlagVisible(ByVal value As OsiFlagParam) As Boolean Implements IOsiControl.SetFlagVisible
        Dim result As Boolean = False
        For Each ch As IOsiChannel In OsiChannels
            ' result turns True as soon as one channel's old flag differs from value. After that,
            ' the Not result short-circuits further comparisons, but every channel is still
            ' assigned. An empty list returns False.
            result = result OrElse (Not result AndAlso ch.FlagVisible <> value)
            ch.FlagVisible = value
        Next
        Return result
    End Function

#End Region ' Flag

#End Region ' Property

#Region " Same Scaling "
    Private Sub deselectSameScaling(ByVal unique As UniqueState)
        ' Acts only when same-scaling selection is active for this unique state and that state has
        ' at least one channel. Selecting its first channel replaces the group selection.
        If SameScalingSelected(unique) AndAlso OsiChannelCount(unique) > 0 Then
            SelectChannel(OsiChannel(unique, 0))
        End If
    End Sub
#End Region ' Same Scaling

#Region " SelectedControl "
    Private _selectedChannelFocused As Boolean
    Public Overridable Function SetSelectedChannelFocused(ByVal value As Boolean) As Boolean Implements INTERFACEs.IOsiControl.SetSelectedChannelFocused
        ' Returning False with no side effects lets callers tell a real change from a no-op, and
        ' avoids raising the event redundantly.
        If _selectedChannelFocused = value Then Return False
        ' The zoom freeze is lifted before the new focus state is stored and announced, so
        ' handlers of the event never see a frozen zoom.
        SetZoomFreezed(False)
        _selectedChannelFocused = value
        OnSelectedChannelFocusedChanged(System.EventArgs.Empty)
        Return True
    End Function


    Public ReadOnly Property SelectedChannelFocused() As Boolean Implements INTERFACEs.IOsiControl.SelectedChannelFocused
        <DebuggerNonUserCode()> _
        Get
            Return _selectedChannelFocused
        End Get
    End Property

    Protected Overridable Sub OnSelectedChannelFocusedChanged(ByVal e As System.EventArgs)
        RaiseEvent _SelectedChannelFocusedChanged(Me, e)
    End Sub
    Public Event _SelectedChannelFocusedChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._SelectedChannelFocusedChanged
#End Region ' SelectedControl

#Region " CopyHistory "
    ''' <summary>
    ''' Kopiert mögliche History Daten vom Online Chart in einen neuen 
    ''' History Viewer.
    ''' </summary>
    Public Overridable Function CopyHistory() As IOsiControl Implements INTERFACEs.IOsiControl.CopyHistory
        ' The parameterless overloads use this control as the source and its own
        ' OnlineHistoryAutoSource. A Nothing target makes the core create a new viewer.
        Return CopyHistory(Me, Nothing, OnlineHistoryAutoSource)
    End Function

    Public Overridable Function CopyHistory(ByVal toHistoryControl As IOsiControl) As IOsiControl Implements INTERFACEs.IOsiControl.CopyHistory
        Return CopyHistory(Me, toHistoryControl, OnlineHistoryAutoSource)
    End Function

    Protected Overridable Function CopyHistory(ByVal sourceControl As IOsiControl, ByVal targetHistoryControl As IOsiControl) As IOsiControl Implements IOsiControl.CopyHistory
        ' Takes the history source from sourceControl, not from this control. RefreshHistory
        ' relies on this when it copies from a different online control.
        Return CopyHistory(sourceControl, targetHistoryControl, sourceControl.OnlineHistoryAutoSource)
    End Function

    Public Overridable Function CopyHistory(ByVal historySource As OsiHistorySource) As IOsiControl Implements INTERFACEs.IOsiControl.CopyHistory
        Return CopyHistory(Me, Nothing, historySource)
    End Function

    Public Overridable Function CopyHistory(ByVal toHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl Implements INTERFACEs.IOsiControl.CopyHistory
        Return CopyHistory(Me, toHistoryControl, historySource)
    End Function

    Protected Overridable Function CopyHistory(ByVal sourceControl As IOsiControl, ByVal targetHistoryControl As IOsiControl, ByVal historySource As OsiHistorySource) As IOsiControl Implements IOsiControl.CopyHistory

        ' Only RamTable passes this check; any other source throws ArgumentException naming
        ' historySource before any state is touched.
        Select Case (historySource)
            Case OsiHistorySource.RamTable
            Case Else : Throw New ArgumentException(New ArgumentException().Message, "historySource")
        End Select

        ' Throws if the source is closed or has no online data. This happens before a viewer is
        ' created, so a failed call leaves nothing behind.
        sourceControl.CheckHistorySupport()

        ' When no target is given, the new viewer comes from the source's CreateHistoryViewer, so
        ' a subclassed source can supply its own viewer type.
        If targetHistoryControl Is Nothing Then targetHistoryControl = sourceControl.CreateHistoryViewer()
        Try
            Dim startDate As Date = Date.Now
            Dim informDate As Date = startDate.AddSeconds(5)
            For Each chO As IOsiChannel In sourceControl.OsiChannels
                ' If any source channel is removing points, the target is returned as is, with no
                ' copy and no _HistoryCopied event. A viewer created just above comes back
                ' unopened.
                If chO.Points.Removing Then Return targetHistoryControl
            Next
            ' Blocks the point arrays so the snapshot below sees a consistent set; the Finally
            ' block releases them even if opening or refreshing throws.
            sourceControl.BlockPointArrays()
            'Copy History Data 
            Dim copiedHistoryData As New OsiHistoryData(sourceControl)
            ' A viewer that is open and already holds history from this same source is refreshed
            ' in place. Any other viewer is closed and reopened with the snapshot.
            If targetHistoryControl.IsOpen AndAlso targetHistoryControl.HistoryData IsNot Nothing _
                AndAlso targetHistoryControl.HistoryData.SourceOnlineControl Is sourceControl Then
                ' The cast requires the target to be a DaldatorOsiControl; any other
                ' IOsiControl throws InvalidCastException here.
                CType(targetHistoryControl, DaldatorOsiControl).RefreshHistory(copiedHistoryData)
            Else
                targetHistoryControl.Close()
                targetHistoryControl.Open(copiedHistoryData)
            End If

            'Delete the points after opening history control, to avoid slow initialization
            If copiedHistoryData.HistoryRamSampleCount > 0 Then
                ' The loop runs over the source's channel count and indexes the target's channels
                ' with it. The target must therefore have at least as many channels, matched by
                ' position.
                For i As Integer = 0 To sourceControl.OsiChannelCount - 1
                    ' Each target channel's old point array is disposed before the matching copied
                    ' array is attached.
                    targetHistoryControl.OsiChannel(i).Points.Dispose()
                    targetHistoryControl.OsiChannel(i).SetPoints(copiedHistoryData.HistoryRamPointArrays(i))
                Next
            End If

            With targetHistoryControl
                ' Re-applies the counted X range under the forced flag, so the total clip covers
                ' the newly attached points. Without the force, the setter may treat the value as
                ' unchanged.
                If .RangeXcounted Then
                    'Enforce total clip
                    Try
                        .ForceNextSetXXX()
                        .SetRangeXcounted(True)
                    Finally
                        ' DeForceNextSetXXX sits in a Finally block so the force flag cannot leak
                        ' into a later unrelated set if SetRangeXcounted throws.
                        .DeForceNextSetXXX()
                    End Try
                End If
            End With

            copiedHistoryData = Nothing
        Finally
            sourceControl.UnBlockPointArrays()
        End Try
        ' Raised only after the arrays are unblocked and the copy succeeded; the early return and
        ' any exception skip it.
        RaisHistoryCopied(sourceControl, targetHistoryControl)
        Return targetHistoryControl
    End Function

    Public Sub SetHistoryData(ByVal historyData As OsiHistoryData)
        Dim startDate As Date = historyData.HistoryRamStartDate
        ' The X span is the history duration in whole milliseconds. For example, an end 2.5 s
        ' after the start gives count 2500, and each channel gets the range 0..2500. CInt throws
        ' OverflowException for durations beyond Int32 milliseconds (about 24.8 days).
        Dim count As Integer = CInt((historyData.HistoryRamEndDate - historyData.HistoryRamStartDate).TotalMilliseconds)
        ' The start date is set before the total clip, so the clip is computed against the new
        ' time origin.
        Me.SetRangeXstartDate(startDate)
        Me.SetRangeXtotalClip()
        For Each chi As IOsiChannel In Me.OsiChannels
            chi.SetRangeX(New RangeF(0, count))
        Next
    End Sub

    Protected Overridable Sub CheckHistorySupport() Implements IOsiControl.CheckHistorySupport
        ' A closed control is reported as closed even if it also lacks online data, because this
        ' check runs first.
        If Not IsOpen Then Throw New ExOsiClosedException()
        If OnlineData Is Nothing Then Throw New ExOsiHistoryNotSupportedException()
    End Sub

    Protected Overridable Function CreateHistoryViewer() As IOsiControl Implements IOsiControl.CreateHistoryViewer
        ' Returns an unopened control; CopyHistory opens it with the snapshot.
        Return New DaldatorOsiControl
    End Function

    Public Overridable ReadOnly Property HistoryData() As OsiHistoryData Implements INTERFACEs.IOsiControl.HistoryData
        <DebuggerNonUserCode()> _
        Get
            Dim offline As OsiOfflineData = Me.OfflineData
            ' Only offline data of the OsiHistoryData type counts as history. A control opened
            ' with other offline data reports Nothing, which sends CopyHistory down the
            ' close-and-reopen path.
            If TypeOf offline Is OsiHistoryData Then
                Return CType(offline, OsiHistoryData)
            End If
            offline = Nothing
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Liefert den OsiHistoryDataSource, aus dem automatisch 
    ''' Datensätze kopiert werden können
    ''' </summary>
    Protected Overridable ReadOnly Property OnlineHistoryAutoSource() As OsiHistorySource Implements INTERFACEs.IOsiControl.OnlineHistoryAutoSource
        Get
            ' RamTable is the one source CopyHistory accepts, so the default overloads always pass
            ' its source check.
            Return OsiHistorySource.RamTable
        End Get
    End Property

    Protected Sub RaisHistoryCopied(ByVal onlineControl As IOsiControl, ByVal historyControl As IOsiControl)
        ' One args object is shared. Each control raises its own _HistoryCopied with itself as
        ' sender, so subscribers on either side see both controls.
        Dim ea As New OsiHistoryCopiedEventArgs(onlineControl, historyControl)

        ' Both casts require DaldatorOsiControl; any other IOsiControl implementation throws
        ' InvalidCastException here.
        If onlineControl IsNot Nothing Then CType(onlineControl, DaldatorOsiControl).OnHistoryCopied(ea)
        If historyControl IsNot Nothing Then CType(historyControl, DaldatorOsiControl).OnHistoryCopied(ea)

        ea = Nothing
    End Sub

    Protected Overridable Sub OnHistoryCopied(ByVal e As OsiHistoryCopiedEventArgs)
        RaiseEvent _HistoryCopied(Me, e)
    End Sub

    Public Event _HistoryCopied(ByVal Sender As Object, ByVal e As OsiHistoryCopiedEventArgs) Implements IOsiControl._HistoryCopied


    ''' <summary>
    ''' Wird für interne Zwecke aufgerufen
    ''' </summary>
    Friend Function RefreshHistory(ByVal newHistoryData As OsiHistoryData) As IOsiControl
        ' A missing snapshot and a closed or non-history control both surface as
        ' ExOsiClosedException.
        If newHistoryData Is Nothing Then Throw New ExOsiClosedException()
        If Not IsOpen OrElse HistoryData Is Nothing Then Throw New ExOsiClosedException()

        Dim startDate As Date = newHistoryData.HistoryRamStartDate
        ' Same range reset as SetHistoryData: the X range of each channel spans the new data's
        ' duration in milliseconds, with the same Int32 limit.
        Dim count As Integer = CInt((newHistoryData.HistoryRamEndDate - newHistoryData.HistoryRamStartDate).TotalMilliseconds)
        Me.SetRangeXstartDate(startDate)
        Me.SetRangeXtotalClip()
        For Each chi As IOsiChannel In Me.OsiChannels
            chi.SetRangeX(New RangeF(0, count))
        Next

        ' The data object is swapped only when it is a different object. The new data is installed
        ' before the previous offline data is deleted, so HistoryData never refers to deleted
        ' data.
        If HistoryData IsNot newHistoryData Then
            Dim deletedOsiOpenData As OsiOfflineData = _offlineData
            SetOfflineData(newHistoryData)
            deleteOpenData(deletedOsiOpenData)
        End If
        Return Me
    End Function

    ''' <summary>
    ''' Kopiert HistoryData von seinesgleichen.
    ''' </summary>
    Public Overridable Function RefreshHistory() As IOsiControl Implements INTERFACEs.IOsiControl.RefreshHistory
        ' Only a control that already holds history, with a known source control, can refresh
        ' itself.
        If HistoryData Is Nothing Then
            Throw New ExNullParamException("HistoryData")
        End If
        If HistoryData.SourceOnlineControl Is Nothing Then
            Throw New ExNullParamException("HistoryData.SourceOnlineViewer")
        End If
        ' Passes this control as the target, so CopyHistory takes its in-place refresh branch as
        ' long as this control is still open and bound to that source.
        Return CopyHistory(HistoryData.SourceOnlineControl, Me)
    End Function
#End Region ' CopyHistory

    Private WithEvents _osiControl As IOsiControl
End Class
