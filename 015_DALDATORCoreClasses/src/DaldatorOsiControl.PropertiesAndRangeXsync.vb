Imports System.ComponentModel
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures

''' <summary>
''' Darstellung von OSI-Daten
''' </summary>
''' <remarks>
''' Die Achsen:
'''     Eine Achse definiert einen Wertebereich (minimaler und maximaler Wert)
'''     De Stuktur einer Achse wird durch eine 'RangeF' definiert
'''     'MinimumX/MaximumX', ' MinimumY/MaximumY' ... ?Achse einer Grafik
''' </remarks>
Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl

    Implements IFotGraphControl

#Region "EVENTs"

#Region "Pause"

    ''' <summary>
    ''' Tritt ein, wenn ein ICarSystem eine ICarSystemPauseAction benötigt um Daten darzustellen
    ''' </summary>
    Public Event _paused(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._paused
    ''' <summary>
    ''' Erzeugt das Ereignis '_paused'
    ''' </summary>
    Protected Overridable Sub OnPaused(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The control is always the sender; the sender argument is not passed on.
        RaiseEvent _paused(Me, e)
    End Sub
    Public Event _PauseEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._PauseEnd
    ''' <summary>
    ''' Erzeugt das Ereignis '_PauseEnd'
    ''' </summary>
    Protected Overridable Sub OnPauseEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent _PauseEnd(Me, e)
    End Sub
    Public Event _PauseChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPause._PauseChanged
    ''' <summary>
    ''' Erzeugt das Ereignis '_PauseChanged'
    ''' </summary>
    Protected Overridable Sub OnPauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Refresh repaints the control before handlers are told of the change.
        Refresh()
        RaiseEvent _PauseChanged(Me, e)
    End Sub

    Public Overridable ReadOnly Property PauseRequired() As Boolean Implements IPause.PauseRequired
        Get
            ' Without a pause object no pause is ever required.
            If _pause Is Nothing Then Return False
            Return _pause.PauseRequired
        End Get
    End Property

    Public Overridable Property Paused() As Boolean Implements IPause.Paused
        Get
            If _pause Is Nothing Then Return False
            Return _pause.Paused
        End Get
        Set(ByVal value As Boolean)
            ' Without a pause object the new value is ignored and Paused stays False.
            If _pause Is Nothing Then Exit Property
            SetPaused(value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Tritt ein, wenn sich der Status der Kanäle ändert
    ''' </summary>
    Public Event _PenChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Implements IOsiControl._PenChanged
    ''' <summary>
    ''' Wird ausgelöst, wenn sich der Status eines Channels ändert
    ''' </summary>
    Protected Overridable Sub OnChannelPenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
        ' Channel events are raised again with the control as sender, and the channel stays in
        ' e.
        RaiseEvent _PenChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Tritt ein, wenn in den Kanälen sich die Farbe ändert
    ''' </summary>
    Public Event _PenColorChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Implements IOsiControl._PenColorChanged
    ''' <summary>
    ''' Wird ausgelöst wenn sich die Farbe in einem Kanal ändert
    ''' </summary>
    Protected Overridable Sub OnChannelPenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
        RaiseEvent _PenColorChanged(Me, e)
    End Sub

#End Region

#Region "PROPERTIEs"

    ''' <summary>
    ''' Zeichnet eine schwarze Linie, wenn der MousePtr bewegt wird
    ''' </summary>
    Protected Friend Overridable Property DrawPoints_MouseMovement() As Boolean Implements INTERFACEs.IOsiControl.DrawPoints_MouseMovement
        Get
            ' Returns the first channel's renderer flag, or False when there is no channel.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return DirectCast(Channel.Renderer, CarSystemRenderer)._drawPoints_mouseMovement
            Next Channel
        End Get
        Set(ByVal value As Boolean)
            SetDrawPoints_MouseMovement(value)
        End Set
    End Property
    ''' <summary>
    ''' Seitet die Point/Channel-Darstellung von Maus-Bewegungen
    ''' </summary>
    ''' <returns>Wahr wenn eine Wertänderung erfolgt ist, falsch wenn kein neuer Zustand gesetzt worden ist</returns>
    ''' <remarks>False und True definieren die Anzeige der Point/Channel-Daten</remarks>
    Protected Friend Overridable Function SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean Implements IOsiControl.SetDrawPoints_MouseMovement

        For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
            ' Once a change has been found, the result stays True. Every renderer is still set
            ' to the new value.
            If Not SetDrawPoints_MouseMovement Then
                SetDrawPoints_MouseMovement = (DirectCast(Channel.Renderer, CarSystemRenderer)._drawPoints_mouseMovement <> Value)
            Else : SetDrawPoints_MouseMovement = True
            End If

            ' Each channel renderer must be a CarSystemRenderer, or DirectCast throws
            ' InvalidCastException.
            DirectCast(Channel.Renderer, CarSystemRenderer)._drawPoints_mouseMovement = Value
        Next Channel

    End Function
    ''' <summary>
    ''' Setzt die Channel in den Zustand 'PointMarked'
    ''' </summary>
    Public Overridable Function SetPointMarked(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointMarked
        ' Zustand für jeden Channel setzen
        For Each Channel As IOsiChannel In OsiChannels()
            ' Every channel is set, then the settings channel. The result is True if any of
            ' them changed.
            SetPointMarked = SetPointMarked Or Channel.SetPointMarked(value)
        Next Channel
        If Not _settingsChannel Is Nothing Then
            SetPointMarked = SetPointMarked Or _settingsChannel.SetPointMarked(value)
        End If
    End Function
    ''' <summary>
    ''' Setzt die Channel in den Zustand 'PointMarked'
    ''' </summary>
    Public Overridable Property PointMarked() As Boolean Implements IOsiControl.PointMarked
        Get
            ' ersten 'PointMarked'-State zurückliefern
            For Each Channel As IOsiChannel In OsiChannels()
                ' Returns the first channel's state. The settings channel is consulted only
                ' when there is no channel, and the result is False when neither exists.
                Return Channel.PointMarked()
            Next Channel
            If Not _settingsChannel Is Nothing Then
                Return _settingsChannel.PointMarked
            End If
        End Get
        Set(ByVal value As Boolean)
            SetPointMarked(value)
        End Set
    End Property
    ''' <summary>
    ''' Tritt ein, wenn sich die Marked-State von einem Channel geändert hat
    ''' </summary>
    Public Event _PointMarkedChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.OsiChannelEventArgs) Implements IOsiControl._PointMarkedChanged
    ''' <summary>
    ''' Wird ausgelöst, wenn sich die Marked-State ändert
    ''' </summary>
    Protected Overridable Sub OnChannelPointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
        RaiseEvent _PointMarkedChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Tritt ein, wenn sich 'PointTotalClipVisible' ändert
    ''' </summary>
    Public Event _PointTotalClipVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._PointTotalClipVisibleChanged
    Private _pointTotalClipVisible As Boolean

    Public Function SetPointTotalClipVisible(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointTotalClipVisible

        ' An unchanged value raises no event and returns False.
        If _pointTotalClipVisible = value Then Return False

        _pointTotalClipVisible = value

        OnPointTotalClipVisibleChanged(System.EventArgs.Empty)

        Return True

    End Function
    Public Property PointTotalClipVisible() As Boolean Implements IOsiControl.PointTotalClipVisible
        <DebuggerNonUserCode()> _
        Get
            Return _pointTotalClipVisible
        End Get
        Set(ByVal value As Boolean)
            SetPointTotalClipVisible(value)
        End Set
    End Property
    <DebuggerNonUserCode()> _
    Protected Overridable Sub OnPointTotalClipVisibleChanged(ByVal e As System.EventArgs)
        RaiseEvent _PointTotalClipVisibleChanged(Me, e)
    End Sub

#Region "ProgressData"

    Protected WithEvents _progressData As ProgressData

    Private Sub ctrProgressData()
        _progressData = New ProgressData()
    End Sub

    Private Sub disposeProgressData()

        ' After disposal the field is Nothing, so a second call does nothing.
        If _progressData IsNot Nothing Then
            _progressData.Dispose()
        End If

        _progressData = Nothing

    End Sub
    ''' <summary>
    ''' Gibt einen verweis auf 'ProgressData' zurück
    ''' </summary>
    Public ReadOnly Property ProgressData() As ProgressData Implements INTERFACEs.IOsiControl.ProgressData
        <DebuggerNonUserCode()> _
        Get
            Return _progressData
        End Get
    End Property

#End Region


#End Region

#Region "STATE properties"

#Region "open states"
#Region "Pixel based calculation of scaling methods"
    ''' <summary>
    ''' Setzt den Darstellungsbereich der Grafik
    ''' </summary>
    ''' <returns>Wahr wenn eine Wertänderung erfolgt ist, falsch wenn kein neuer Zustand gesetzt worden ist</returns>
    ''' <param name="value">Darstellungsbereich als 'RangeF(Singel, Single)'-Structure</param>
    ''' <remarks>Die Grafik, welche durch eine 'DaldatorControl' verwaltet ist
    ''' 			nicht mehr darstellen als vorhanden ist.</remarks>
    Public Overrides Function SetRangeX(ByVal value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeX
        ' Without a channel collection nothing is stored and False is returned.
        If OsiChannels Is Nothing Then Return False

        ' Übergeben Zeit speichern '
        ' muß vor dem Statement "For Each " stehen (THREAD !) '
        SetRangeXtotalClip()

        ' set range for each channel '
        For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
            ' Or rather than OrElse, so every channel is set even after one has reported a
            ' change. The result is True if any channel changed.
            SetRangeX = SetRangeX Or Channel.SetRangeX(value)
        Next Channel
    End Function
    ''' <summary>
    ''' Setzt den Darstellungsbereich der Grafik
    ''' </summary>
    ''' <returns>Wahr wenn eine Wertänderung erfolgt ist, falsch wenn kein neuer Zustand gesetzt worden ist</returns>
    ''' <param name="value">Darstellungsbereich als 'RangeF(Singel, Single)'-Structure</param>
    ''' <remarks>Die Grafik, welche durch eine 'DaldatorControl' verwaltet ist
    ''' 			nicht mehr darstellen als vorhanden ist.</remarks>
    Public Overridable Function SetRangeXpixel(ByVal value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeXpixel
        ' A descending range is turned ascending before it goes to the base class. This sets
        ' only the control's own range, not the channels as SetRangeX does.
        If value.Diff < 0 Then value = value.Reverse
        Return MyBase.SetRangeX(value)
    End Function
    ''' <summary>
    ''' Setzt den Darstellungsbereich der Grafik
    ''' </summary>
    ''' <returns>Wahr wenn eine Wertänderung erfolgt ist, falsch wenn kein neuer Zustand gesetzt worden ist</returns>
    ''' <param name="value">Darstellungsbereich als 'RangeF(Singel, Single)'-Structure</param>
    ''' <remarks>          		Die Grafik, welche durch eine 'DaldatorControl' verwaltet ist
    ''' 				nicht mehr darstellen als vorhanden ist.</remarks>
    Public Overridable Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean Implements INTERFACEs.IOsiControl.SetRangeXzoomPixel
        ' Descending ranges are turned ascending before being handed to the zoom interface.
        If value.Diff < 0 Then value = value.Reverse
        Return DirectCast(Me, IZoomControl).SetRangeXzoom(value)
    End Function
    ''' <summary>
    ''' Setzt den Darstellungsbereich der Grafik
    ''' </summary>
    ''' <returns>Darstellungsbereich als 'RangeF(Singel, Single)'-Structure</returns>
    ''' <remarks>   Die Grafik, welche durch eine 'DaldatorControl' verwaltet ist
    ''' 				niemals mehr darstellen als vorhanden ist.</remarks>
    Public Overridable Property RangeXpixel() As RangeF Implements INTERFACEs.IOsiControl.RangeXpixel
        Get
            Return MyBase.RangeX
        End Get
        Set(ByVal value As RangeF)
            SetRangeXpixel(value)
        End Set
    End Property
    Public Overridable Property RangeXzoomPixel() As RangeF Implements INTERFACEs.IOsiControl.RangeXzoomPixel
        Get
            Return MyBase.RangeXzoom
        End Get
        Set(ByVal value As RangeF)
            SetRangeXzoomPixel(value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Gibt den X-Wertebereich der Grafik als Datum aus
    ''' </summary>
    Public Overridable Sub SetRangeXcounted(ByVal value As Boolean) Implements INTERFACEs.IOsiControl.SetRangeXcounted
        ' The force flag is read once, so all channels are handled the same way even if it
        ' changes during the loop.
        Dim forceNextSetXXX As Boolean = _forceNextSetXXX

        ' When forced, the value is passed on even if it already matches.
        If forceNextSetXXX Then
        ElseIf RangeXcounted = value Then : Exit Sub
        End If

        ' ShowTotalClip runs before any channel gets the new counting mode.
        ShowTotalClip()

        ' set range for each channel '
        For Each Channel As IOsiChannel In OsiChannels()
            If forceNextSetXXX Then
                ' Finally makes sure each channel leaves the forced state even if setting the
                ' value throws.
                Try
                    DirectCast(Channel, ICarSystemControl).ForceNextSetXXX()
                    Channel.SetRangeXcounted(value)
                Finally
                    DirectCast(Channel, ICarSystemControl).DeForceNextSetXXX()
                End Try
            Else
                Channel.SetRangeXcounted(value)
            End If
        Next Channel
        If Not _settingsChannel Is Nothing Then
            ' The settings channel gets the value without forcing.
            _settingsChannel.SetRangeXcounted(value)
        End If
    End Sub

    ''' <summary>
    ''' Gibt die X-Achse der Grafik gezählt aus
    ''' </summary>
    Public Overridable Property RangeXcounted() As Boolean Implements INTERFACEs.IOsiControl.RangeXcounted
        Get
            ' Returns the first channel's mode. The settings channel is consulted only without
            ' channels, else the result is False.
            For Each Channel As IOsiChannel In OsiChannels()
                Return Channel.RangeXcounted
            Next Channel
            If Not _settingsChannel Is Nothing Then
                Return _settingsChannel.RangeXcounted
            End If
        End Get
        Set(ByVal value As Boolean)
            SetRangeXcounted(value)
        End Set
    End Property
#End Region
#End Region

#Region "graph data property"

    ''' <summary>
    ''' Gibt die Zeitverschiebung des unsichtbaren Bereiches beim SequentialMode aus
    ''' </summary>
    Public Property RangeXshiftShadow() As Double Implements INTERFACEs.IOsiControl.RangeXshiftShadow
        Get
            ' Without channels the shift reads as 0.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return Channel.RangeXshiftShadow
            Next Channel
            Return 0
        End Get
        Set(ByVal Value As Double)
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Channel.RangeXshiftShadow = Value
            Next Channel
        End Set
    End Property
    ''' <summary>
    ''' Setzt die Zeitverschiebung des unsichtbaren Bereiches beim SequentialMode
    ''' </summary>
    Public Sub SetRangeXshiftShadow(ByVal value As Double) Implements IOsiControl.SetRangeXshiftShadow
        For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
            Channel.SetRangeXshiftShadow(value)
        Next Channel
    End Sub
    ''' <summary>
    ''' Gibt den Zeitstatus des unsichtbaren Bereichsverschiebers aus
    ''' </summary>
    Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean Implements INTERFACEs.IOsiControl.RangeXshiftShadowingRunning
        Get
            ' Without channels this reads as False.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return Channel.RangeXshiftShadowingRunning
            Next Channel
        End Get
    End Property
    ''' <summary>
    ''' Gibt den Sichtbarkeitsstand aus
    ''' </summary>
    Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean Implements INTERFACEs.IOsiControl.RangeXshiftShadowingVisible
        Get
            ' Without channels this reads as False.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return Channel.RangeXshiftShadowingVisible
            Next Channel
        End Get
    End Property
#End Region


#Region "History properties"

    Public Property PointHistoryInterval() As Double Implements INTERFACEs.IOsiControl.PointHistoryInterval
        Get
            ' Without channels the interval reads as 0.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return Channel.PointHistoryInterval
            Next Channel
        End Get
        Set(ByVal Value As Double)
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Channel.PointHistoryInterval = Value
            Next Channel
        End Set
    End Property
    Public ReadOnly Property PointHistoryVisible() As Boolean Implements INTERFACEs.IOsiControl.PointHistoryVisible
        Get
            ' Without channels this reads as False.
            For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
                Return Channel.PointHistoryVisible
            Next Channel
        End Get
    End Property
    Public Sub SetPointHistoryInterval(ByVal value As Double) Implements IOsiControl.SetPointHistoryInterval
        For Each Channel As IOsiChannel In OsiChannels(Enums.UniqueState.Unique)
            Channel.SetPointHistoryInterval(value)
        Next Channel
    End Sub

#End Region

#Region "sync methods"

    Protected Overridable Sub OnSampled_RangeXsynchronized(ByVal e As OsiChannelSampleEventArgs)
        If Not RangeXsynchronized() Then Exit Sub
        ' Sync runs only while RangeXsynchronized is set, so each sample can realign the
        ' channels.
        SyncRangeXchannels()
    End Sub
    Private Function syncRangeXRequired()
        ' The sentinel marks "no channel seen yet". The first channel is never compared, and
        ' each later channel is compared only with the one before it.
        Dim firstRangeX As New RangeF(Integer.MinValue, Integer.MinValue)
        Dim testRangeX As RangeF = firstRangeX
        Dim channel As IOsiChannel
        For Each channel In OsiChannels()
            If testRangeX = firstRangeX Then
            ElseIf channel.RangeX <> testRangeX Then
                Return True
            End If
            testRangeX = channel.RangeX

        Next channel
        Return False
    End Function
    ''' <summary>
    ''' Synchronisiert das Scaling der Channel's nach einem Vorgabemuster
    ''' </summary>
    Protected Overridable Sub SyncRangeXchannels()
        ' Nothing happens when every channel already has the same RangeX, including with zero
        ' or one channel.
        If syncRangeXRequired() = False Then Exit Sub

        ' While zoomed in Sequential_toPutBack mode no sync takes place, because the curve
        ' would otherwise include empty entries.
        If OpenMode = Enums.OsiOpenMode.Sequential_toPutBack AndAlso RangeXzoomed Then Exit Sub ' sonst ink. Leereinträge im Kurvenzug !

        Dim syncChannelFore As IOsiChannel = FindRangeXforeChannel()
        Dim syncChannelBack As IOsiChannel = FindRangeXbackChannel()

        ' Both a leading and a trailing channel are needed; without either one all channels
        ' keep their scaling.
        If syncChannelFore Is Nothing OrElse syncChannelBack Is Nothing Then
            Exit Sub
        End If

        Dim syncScaling As New Structures.OsiRangeXsyncData(syncChannelFore)
        Dim forceScaling As New Structures.OsiRangeXsyncData(syncChannelBack)

        For Each channel As IOsiChannel In OsiChannels()
            Dim channelScaling As New Structures.OsiRangeXsyncData(channel)
            ' If any channel's zoom range does not fit inside 0 to its RangeX width, the whole
            ' sync stops. Channels handled earlier in this loop keep their new values, and the
            ' rest stay unchanged.
            Dim forceScalingTestLimits As New RangeF(0, channelScaling.RangeX.Diff())
            Dim forceScalingTestValue1 As RangeF = channelScaling.RangeXzoom
            If Not forceScalingTestLimits.Contains(forceScalingTestValue1) Then
                Exit Sub
            End If

            Dim newScalingRange As New Structures.OsiRangeXsyncData
            newScalingRange.RangeX = syncScaling.RangeX
            newScalingRange.RangeXzoom = syncScaling.RangeXzoom
            newScalingRange.RangeXstartDate = syncScaling.RangeXstartDate
            ' Channels that keep a history board take the leading channel's shift as it is,
            ' without the xCur correction.
            If channel.MaintainHistoryBoard Then
                newScalingRange.RangeXshift = syncScaling.RangeXshift
            Else
                ' The shift keeps the leading channel's shift minus the xCur gap between the
                ' leading and trailing channel, plus 2. Example: shift 100, fore xCur 50 and
                ' back xCur 30 give 100 - 20 + 2 = 82. A negative result falls back to the
                ' leading channel's shift, so shift 10 with a gap of 20 stays 10.
                Dim shift As Double = (syncScaling.RangeXshift - (syncChannelFore.xCur - syncChannelBack.xCur) + 2)
                If shift < 0 Then shift = syncScaling.RangeXshift

                newScalingRange.RangeXshift = shift
            End If
            If channelScaling.RangeX.Diff < 0 AndAlso newScalingRange.RangeX.Diff > 0 Then newScalingRange.RangeX = newScalingRange.RangeX.Reverse()
            If channelScaling.RangeXzoom.Diff < 0 AndAlso newScalingRange.RangeXzoom.Diff > 0 Then newScalingRange.RangeXzoom = newScalingRange.RangeXzoom.Reverse()

            ' The same fit test is applied to the copied leading range. A failure also stops
            ' the sync for all remaining channels.
            Dim testLimits As New RangeF(0, newScalingRange.RangeX.Diff())
            Dim testValue1 As RangeF = newScalingRange.RangeXzoom
            If Not testLimits.Contains(testValue1) Then
                Exit Sub
            End If

            ' Only values that differ are passed on, so a channel already in sync receives no
            ' set call. Start date and RangeX are set before zoom and shift, which were tested
            ' against the new RangeX.
            If Not channelScaling.RangeXstartDate = newScalingRange.RangeXstartDate Then channel.SetRangeXstartDate(newScalingRange.RangeXstartDate)
            If Not channelScaling.RangeX = newScalingRange.RangeX Then channel.SetRangeX(newScalingRange.RangeX)
            If Not channelScaling.RangeXzoom = newScalingRange.RangeXzoom Then channel.SetRangeXzoom(newScalingRange.RangeXzoom)
            If Not channelScaling.RangeXshift = newScalingRange.RangeXshift Then channel.SetRangeXshift(newScalingRange.RangeXshift)
        Next channel

    End Sub
    Private Sub _SyncRangeXchannels() Implements IOsiControl.SyncRangeXchannels
        SyncRangeXchannels()
    End Sub


#End Region

#Region "ACCESSORs"

#Region "settings"

#Region "open state"

    ''' <summary>
    ''' This only stores the flag. Alignment happens on the next sample or on an explicit
    ''' SyncRangeXchannels call.
    ''' </summary>
    Public Overridable Sub SetRangeXsynchronized(ByVal value As Boolean) Implements IOsiControl.SetRangeXsynchronized

        If _RangeXsynchronized = value Then Exit Sub
        _RangeXsynchronized = value
    End Sub
    Protected _RangeXsynchronized As Boolean

#End Region

#End Region

#Region "open states"


    Public Overridable ReadOnly Property RangeXsynchronized() As Boolean Implements IOsiControl.RangeXsynchronized
        Get
            Return _RangeXsynchronized
        End Get
    End Property
#End Region

#End Region

#Region "OVERRIDEs"

    Public Overrides Sub SetRangeXtext(ByVal value As System.String)
        MyBase.SetRangeXtext(value)
    End Sub

    Public Overrides Sub SetRangeXtextAlign(ByVal value As System.Drawing.ContentAlignment)
        MyBase.SetRangeXtextAlign(value)
    End Sub

    Public Overrides Sub SetRangeXticksOption(ByVal value As Enums.ScalingTickOption)
        MyBase.SetRangeXticksOption(value)
    End Sub

    Public Overrides Sub SetRangeXgridCount(ByVal value As Integer) Implements INTERFACEs.IOsiControl.SetRangeXgridCount
        MyBase.SetRangeXgridCount(value)
        ' The control's own grid count is always set; channels are updated only when the
        ' collection exists.
        If OsiChannels Is Nothing Then Exit Sub
        For Each Channel As IOsiChannel In OsiChannels()
            Channel.SetRangeXgridCount(value)
        Next Channel
    End Sub

    Public Overrides Sub SetRangeXtimeSpan(ByVal value As System.TimeSpan) Implements INTERFACEs.IOsiControl.SetRangeXtimeSpan
        ' The time span is passed only to the channels, not to the base control.
        For Each Channel As IOsiChannel In OsiChannels()
            Channel.SetRangeXtimeSpan(value)
        Next Channel
    End Sub

    Public Overrides Sub SetRangeXtimeSpan(ByVal value As Double) Implements INTERFACEs.IOsiControl.SetRangeXtimeSpan
        For Each Channel As IOsiChannel In OsiChannels()
            Channel.SetRangeXtimeSpan(value)
        Next Channel
    End Sub

    Public Overrides Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean Implements INTERFACEs.IOsiControl.SetRangeXzoomEnabled
        Return MyBase.SetRangeXzoomEnabled(value)
    End Function

#End Region
End Class
