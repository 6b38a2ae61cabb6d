' Part of a zoomable multi-channel chart control that fans settings out to its channel collection
' and mirrors channel state back to callers. Most setters loop over OsiChannels (some over the
' UniqueState.Unique subset) and forward the value to each channel, and some also update the
' separate _settingsChannel. Most getters return the first channel's value and fall back to
' _settingsChannel or a default when there are no channels. Pause state is read from the _pause
' object, and channel events are re-raised with the control as sender. When X synchronization is
' on, each sample can trigger SyncRangeXchannels, which copies the X range, zoom and start date of
' the fore channel onto every channel.
#Region " Imports "

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures

#End Region ' Imports

Namespace DALDATOR.Framework.Core.Classes

  <TypeConverter(GetType(ExpandableObjectConverter))> _
  <ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")> _
  <DebuggerDisplay("{ToString}")>
  Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region " IPause Members"

    <Browsable(False)>
    Public Event _PauseEnd() Implements IPause._PauseEnd

    <Browsable(False)>
    Public Overridable ReadOnly Property PauseRequired() As Boolean Implements IPause.PauseRequired
      Get
        ' With no pause object there is nothing to wait for, so no pause is reported as required.
        If _pause Is Nothing Then Return False
        Return _pause.PauseRequired
      End Get
    End Property

    <Browsable(False)>
    Public Overridable Property Paused() As Boolean Implements IPause.Paused
      Get
        If _pause Is Nothing Then Return False
        Return _pause.Paused
      End Get
      Set(ByVal value As Boolean)
        ' With no pause object the assigned value is ignored, so reading Paused afterwards still
        ' gives False.
        If _pause Is Nothing Then Return
        SetPaused(value)
      End Set
    End Property

#End Region

#Region " IOsiControl "

#Region " Channel events "

    ''' <summary>
    ''' Re-raises the channel's event with Me as sender, so the original sender argument is dropped
    ''' and only e reaches listeners.
    ''' </summary>
    Protected Overridable Sub OnChannelPenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

      RaiseEvent _PenChanged(Me, e)

    End Sub

    Public Event _PenChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Implements IOsiControl._PenChanged
    Protected Overridable Sub OnChannelPenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

      RaiseEvent _PenColorChanged(Me, e)

    End Sub

    Public Event _PenColorChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Implements IOsiControl._PenColorChanged

#End Region

#Region " DrawPoints_MouseMovement "

    ''' <summary>
    ''' The getter reads only the first unique channel's renderer flag and assumes every channel
    ''' implements ICarSystem with a CarSystemRenderer, or the cast throws. With no channels the
    ''' loop never returns, so the property yields the Boolean default, False.
    ''' </summary>
    Protected Friend Overridable Property DrawPoints_MouseMovement() As Boolean Implements IOsiControl.DrawPoints_MouseMovement
      Get
        For Each Channel As IOsiChannel In OsiChannels(UniqueState.Unique)
          Return CType(CType(Channel, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement
        Next Channel
      End Get
      Set(ByVal Value As Boolean)

        SetDrawPoints_MouseMovement(Value)

      End Set
    End Property
    ''' <summary>
    ''' Writes the flag to every unique channel and returns True if at least one had a different
    ''' value. Example: flags {True, False} set to True gives True because the second channel
    ''' changed.
    ''' </summary>
    Protected Friend Overridable Function SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean
      Dim ret As Boolean

      For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
        ' OrElse only skips the comparison once a change has been found; the assignment below
        ' still runs for each channel.
        ret = ret OrElse _
              CType(CType(Channel, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement <> Value
        CType(CType(Channel, ICarSystem).Renderer, CarSystemRenderer)._drawPoints_mouseMovement = Value
      Next Channel

      Return ret

    End Function

    Private Function IOsiControl_SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean Implements IOsiControl.SetDrawPoints_MouseMovement
      Return Me.SetDrawPoints_MouseMovement(Value)
    End Function
#End Region

#Region " PointMarked "

    ''' <summary>
    ''' Uses Or rather than OrElse so SetPointMarked runs on every channel and on the settings
    ''' channel even after one has already reported a change.
    ''' </summary>
    Public Overridable Function SetPointMarked(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointMarked
      Dim ret As Boolean = False

      For Each Channel As IOsiChannel In Me.OsiChannels
        ret = ret Or _
              Channel.SetPointMarked(value)
      Next Channel

      If Not _settingsChannel Is Nothing Then _
        ret = ret Or _
              _settingsChannel.SetPointMarked(value)

      Return ret

    End Function


    <Browsable(False)>
    Public Overridable Property PointMarked() As Boolean Implements IOsiControl.PointMarked
      Get
        ' Only the first channel is read; the settings channel is consulted only when the channel
        ' list is empty.
        For Each Channel As IOsiChannel In Me.OsiChannels
          Return Channel.PointMarked
        Next Channel
        If Not _settingsChannel Is Nothing Then Return _settingsChannel.PointMarked
        Return False
      End Get
      Set(ByVal value As Boolean)

        SetPointMarked(value)

      End Set
    End Property

    Protected Overridable Sub OnChannelPointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)

      RaiseEvent _PointMarkedChanged(Me, e)

    End Sub

    Public Event _PointMarkedChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Implements IOsiControl._PointMarkedChanged

#End Region

#Region " PointTotalClipVisible "

    Public Function SetPointTotalClipVisible(ByVal value As Boolean) As Boolean Implements IOsiControl.SetPointTotalClipVisible

      ' The early return means the change event is raised only on a real change, and the result
      ' tells the caller whether anything changed.
      If _pointTotalClipVisible = value Then Return False
      _pointTotalClipVisible = value
      OnPointTotalClipVisibleChanged(System.EventArgs.Empty)

      Return True

    End Function

    Public Property PointTotalClipVisible() As Boolean Implements IOsiControl.PointTotalClipVisible
      <DebuggerNonUserCode()> Get
        Return _pointTotalClipVisible
      End Get
      Set(ByVal value As Boolean)
        SetPointTotalClipVisible(value)
      End Set
    End Property
    <DebuggerNonUserCode()>
    Protected Overridable Sub OnPointTotalClipVisibleChanged(ByVal e As System.EventArgs)

      RaiseEvent _PointTotalClipVisibleChanged(Me, e)

    End Sub

    Public Event _PointTotalClipVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOsiControl._PointTotalClipVisibleChanged

#End Region

#Region " ProgressData "

    ''' <summary>
    ''' WithEvents lets handlers declared elsewhere in the class receive ProgressData events; it is
    ''' created by ctrProgressData and released by disposeProgressData.
    ''' </summary>
    Protected WithEvents _progressData As ProgressData

    Private Sub ctrProgressData()

      Me._progressData = New ProgressData()

    End Sub
    Private Sub disposeProgressData()
      ' Setting the field to Nothing after Dispose makes a second call do nothing.
      If Not Me._progressData Is Nothing Then Me._progressData.Dispose()
      Me._progressData = Nothing
    End Sub

    Public ReadOnly Property ProgressData() As ProgressData Implements IOsiControl.ProgressData
      <DebuggerNonUserCode()> Get
        Return Me._progressData
      End Get
    End Property

#End Region

#Region " RangeX "

    ''' <summary>
    ''' Returns False when the channel collection is Nothing. Otherwise SetRangeXtotalClip runs
    ''' first and the range goes to each unique channel rather than to the base control; the
    ''' control's own range is set through SetRangeXpixel.
    ''' </summary>
    Public Overrides Function SetRangeX(ByVal value As RangeF) As Boolean

      If OsiChannels Is Nothing Then Return False

      SetRangeXtotalClip()

      Dim ret As Boolean

      For Each Channel As IOsiChannel In OsiChannels(UniqueState.Unique)
        ' Or keeps every channel updated, and the result is True when any channel reported a
        ' change.
        ret = ret _
              Or CType(Channel, ICarSystem).SetRangeX(value)
      Next Channel

      Return ret

    End Function

    Public Overridable Function SetRangeXpixel(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeXpixel
      ' A range with a negative Diff is flipped with Reverse, so the base control always receives
      ' a range with a non-negative Diff.
      If value.Diff < 0 Then value = value.Reverse

      Return MyBase.SetRangeX(value)
    End Function
    Public Overridable Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean Implements IZoomControl.SetRangeXzoomPixel
      If value.Diff < 0 Then value = value.Reverse

      ' Calls through the IZoomControl interface so the zoom goes to whatever implements
      ' SetRangeXzoom for this control.
      Return CType(Me, IZoomControl).SetRangeXzoom(value)
    End Function
    Public Overloads Overridable Property RangeXpixel() As RangeF Implements IZoomControl.RangeXpixel
      Get
        Return MyBase.RangeX
      End Get
      Set(ByVal value As RangeF)
        SetRangeXpixel(value)
      End Set
    End Property
    Public Overloads Overridable Property RangeXzoomPixel() As RangeF Implements IZoomControl.RangeXzoomPixel
      Get
        Return MyBase.RangeXzoom
      End Get
      Set(ByVal value As RangeF)
        SetRangeXzoomPixel(value)
      End Set
    End Property


#End Region

#Region " RangeXcounted "

    ''' <summary>
    ''' Without _forceNextSetXXX the call ends when the value matches RangeXcounted, which reflects
    ''' only the first channel. When forced, each channel is forced too, and the Finally block makes
    ''' sure DeForceNextSetXXX runs even if the channel's setter throws.
    ''' </summary>
    Public Overridable Sub SetRangeXcounted(ByVal value As Boolean) Implements IOsiControl.SetRangeXcounted

      Dim Force As Boolean = _forceNextSetXXX
      If Force Then
      ElseIf RangeXcounted = value Then
        Exit Sub
      End If

      ' ShowTotalClip runs only when a change is applied or forced, before any channel is updated.
      ShowTotalClip()

      For Each Channel As IOsiChannel In OsiChannels
        If Force Then
          Try
            CType(Channel, ICarSystemControl).ForceNextSetXXX()
            Channel.SetRangeXcounted(value)
          Finally
            CType(Channel, ICarSystemControl).DeForceNextSetXXX()
          End Try
        Else
          Channel.SetRangeXcounted(value)
        End If
      Next Channel

      ' The settings channel receives the value without the force wrapping used for the channels.
      If Not _settingsChannel Is Nothing Then _
        _settingsChannel.SetRangeXcounted(value)

    End Sub
    <Browsable(False)>
    Public Overridable Property RangeXcounted() As Boolean Implements IOsiControl.RangeXcounted
      Get
        For Each Channel As IOsiChannel In OsiChannels
          Return Channel.RangeXcounted
        Next Channel

        If Not _settingsChannel Is Nothing Then _
          Return _settingsChannel.RangeXcounted

        Return False
      End Get
      Set(ByVal value As Boolean)

        SetRangeXcounted(value)

      End Set
    End Property

#End Region

#Region " RangeXshiftShadow "

    <Browsable(False)>
    Public Property RangeXshiftShadow() As Double Implements IOsiControl.RangeXshiftShadow
      Get
        ' Returns the first unique channel's shift. With no channels the getter falls through and
        ' yields 0.
        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Return Channel.RangeXshiftShadow
        Next Channel
      End Get
      Set(ByVal value As Double)

        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Channel.RangeXshiftShadow = value
        Next Channel

      End Set
    End Property
    ''' <summary>
    ''' Unlike the property setter, this calls each channel's Set method instead of assigning its
    ''' property.
    ''' </summary>
    Public Sub SetRangeXshiftShadow(ByVal value As Double) Implements IOsiControl.SetRangeXshiftShadow

      For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
        Channel.SetRangeXshiftShadow(value)
      Next Channel

    End Sub
    <Browsable(False)>
    Public ReadOnly Property RangeXshiftShadowingRunning() As Boolean Implements IOsiControl.RangeXshiftShadowingRunning
      Get
        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Return Channel.RangeXshiftShadowingRunning
        Next Channel
        Return False
      End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property RangeXshiftShadowingVisible() As Boolean Implements IOsiControl.RangeXshiftShadowingVisible
      Get
        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Return Channel.RangeXshiftShadowingVisible
        Next Channel
        Return False
      End Get
    End Property

#End Region

#Region " PointHistoryInterval "

    <Browsable(False)>
    Public Property PointHistoryInterval() As Double Implements IOsiControl.PointHistoryInterval
      Get
        ' Returns the first unique channel's interval, or 0 when there are no channels.
        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Return Channel.PointHistoryInterval
        Next Channel
      End Get
      Set(ByVal value As Double)

        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Channel.PointHistoryInterval = value
        Next Channel

      End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property PointHistoryVisible() As Boolean Implements IOsiControl.PointHistoryVisible
      Get
        For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
          Return Channel.PointHistoryVisible
        Next Channel
        Return False
      End Get
    End Property
    Public Sub SetPointHistoryInterval(ByVal value As Double) Implements IOsiControl.SetPointHistoryInterval

      For Each Channel As IOsiChannel In Me.OsiChannels(UniqueState.Unique)
        Channel.SetPointHistoryInterval(value)
      Next Channel

    End Sub

#End Region

#Region " RangeXsynchronized "

    ''' <summary>
    ''' Called per sample; nothing happens unless synchronization has been switched on with
    ''' SetRangeXsynchronized.
    ''' </summary>
    Protected Overridable Sub OnSampled_RangeXsynchronized(ByVal e As OsiChannelSampleEventArgs)

      If Not RangeXsynchronized Then Exit Sub
      SyncRangeXchannels()

    End Sub

    ''' <summary>
    ''' Returns True as soon as two consecutive channels have different RangeX values. The
    ''' (MinValue, MinValue) range marks that no channel has been read yet, so the first channel is
    ''' only recorded. Example: ranges A, A, B return True at the third channel; zero or one channel
    ''' returns False.
    ''' </summary>
    Private Function syncRangeXRequired()

      Dim firstRangeX As RangeF = New RangeF(Integer.MinValue, Integer.MinValue)
      Dim actualRangeX As RangeF = firstRangeX

      For Each channel As IOsiChannel In OsiChannels

        If actualRangeX <> firstRangeX AndAlso _
            CType(channel, ICarSystem).RangeX <> actualRangeX Then

          Return True

        End If

        actualRangeX = CType(channel, ICarSystem).RangeX
      Next channel

      Return False
    End Function
    Protected Overridable Sub SyncRangeXchannels()

      ' syncRange if not changes
      If syncRangeXRequired() = False Then

        Exit Sub

      End If
      ' In Play mode a zoomed view is left alone, so synchronization does not undo the user's
      ' zoom.
      If OpenMode = OsiOpenMode.Play AndAlso _
         RangeXzoomed Then
        Exit Sub
      End If

      Dim xFore As IOsiChannel = FindRangeXforeChannel()
      Dim xBack As IOsiChannel = FindRangeXbackChannel()

      ' Both a fore and a back channel are needed, because the shift below uses both of their
      ' cursors.
      If xFore Is Nothing Then Exit Sub
      If xBack Is Nothing Then Exit Sub

      Dim foreData As New OsiRangeXsyncData(xFore)
      Dim backData As New OsiRangeXsyncData(xBack)

      ' The fore channel's RangeX, zoom and start date are copied to every channel, including the
      ' fore channel itself, where they match and cause no calls.
      For Each xChil As IOsiChannel In OsiChannels

        Dim chilData As New OsiRangeXsyncData(xChil)
        Dim chilCalcRangeX As New RangeF(0, chilData.RangeX.Diff)
        Dim chilCalcRangeXzoom As RangeF = chilData.RangeXzoom
        ' Exit Sub rather than skipping the channel, so one channel whose zoom lies outside [0,
        ' Diff] stops the whole pass and leaves later channels unchanged.
        If chilCalcRangeX.Contains(chilCalcRangeXzoom) = False Then Exit Sub

        Dim newChilData As New OsiRangeXsyncData()
        newChilData.RangeX = foreData.RangeX
        newChilData.RangeXzoom = foreData.RangeXzoom
        newChilData.RangeXstartDate = foreData.RangeXstartDate

        ' Channels that keep a history board take the fore shift as is. Other channels are offset
        ' by the cursor gap between the fore and back channels plus 2.
        If xChil.MaintainHistoryBoard Then
          newChilData.RangeXshift = foreData.RangeXshift
        Else
          ' Example: fore shift 10 with cursors 15 and 5 gives 10 - 10 + 2 = 2. With cursors 25
          ' and 5 the result is -8, so the fore shift of 10 is used instead.
          Dim nuShift As Double = foreData.RangeXshift - (xFore.xCur - xBack.xCur) + 2
          If nuShift < 0 Then nuShift = foreData.RangeXshift
          newChilData.RangeXshift = nuShift
        End If

        ' reversed TL
        If chilData.RangeX.Diff < 0 AndAlso _
           newChilData.RangeX.Diff > 0 Then
          ' Keeps a channel's reversed timeline reversed when the copied range runs forward; the
          ' zoom gets the same treatment next.
          newChilData.RangeX = newChilData.RangeX.Reverse
        End If
        If chilData.RangeXzoom.Diff < 0 AndAlso _
           newChilData.RangeXzoom.Diff > 0 Then
          newChilData.RangeXzoom = newChilData.RangeXzoom.Reverse
        End If

        Dim newChilCalcRangeX As New RangeF(0, newChilData.RangeX.Diff)
        Dim newChilCalcRangeXzoom As RangeF = newChilData.RangeXzoom
        ' The containment check is repeated on the adjusted values, and a failure again ends the
        ' whole pass.
        If newChilCalcRangeX.Contains(newChilCalcRangeXzoom) = False Then Exit Sub

        ' Each value is applied only when it differs. The range is set before the zoom, matching
        ' the check above that the zoom fits the new range.
        If chilData.RangeXstartDate <> newChilData.RangeXstartDate Then
          CType(xChil, IScaling).SetRangeXstartDate(newChilData.RangeXstartDate)
        End If

        If chilData.RangeX <> newChilData.RangeX Then
          CType(xChil, ICarSystem).SetRangeX(newChilData.RangeX)
        End If
        If chilData.RangeXzoom <> newChilData.RangeXzoom Then
          CType(xChil, IZoomControl).SetRangeXzoom(newChilData.RangeXzoom)
        End If
        If chilData.RangeXshift <> newChilData.RangeXshift Then
          xChil.SetRangeXshift(newChilData.RangeXshift)
        End If

      Next xChil

    End Sub

    Private Sub IOsiControl_SyncRangeXchannels() Implements IOsiControl.SyncRangeXchannels
      Me.SyncRangeXchannels()
    End Sub

    Public Overridable Sub SetRangeXsynchronized(ByVal value As Boolean) Implements IOsiControl.SetRangeXsynchronized
      ' Only stores the flag. Turning it on does not sync at once; that happens on the next sample
      ' or an explicit SyncRangeXchannels call.
      If Me._RangeXsynchronized = value Then Exit Sub
      Me._RangeXsynchronized = value
    End Sub
    Public Overridable ReadOnly Property RangeXsynchronized() As Boolean Implements IOsiControl.RangeXsynchronized
      Get
        Return Me._RangeXsynchronized
      End Get
    End Property

#End Region

#Region " ScalingX "

    Public Overrides Sub SetRangeXtext(ByVal value As String)
      MyBase.SetRangeXtext(value)
    End Sub
    Public Overrides Sub SetRangeXtextAlign(ByVal value As System.Drawing.ContentAlignment)
      MyBase.SetRangeXtextAlign(value)
    End Sub
    Public Overrides Sub SetRangeXticksOption(ByVal value As ScalingTickOption)
      MyBase.SetRangeXticksOption(value)
    End Sub

    Public Overrides Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean
      Return MyBase.SetRangeXzoomEnabled(value)
    End Function
    ''' <summary>
    ''' The base control is updated first. The Nothing check guards only the channel loop, not the
    ''' base call.
    ''' </summary>
    Public Overrides Sub SetRangeXgridCount(ByVal value As Integer)
      MyBase.SetRangeXgridCount(value)
      If OsiChannels Is Nothing Then Exit Sub

      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, ICarSystem).SetRangeXgridCount(value)
      Next osiChannel
    End Sub
    ''' <summary>
    ''' Only the channels receive the time span; the base control's SetRangeXtimeSpan is not called.
    ''' The Double overload below behaves the same way.
    ''' </summary>
    Public Overrides Sub SetRangeXtimeSpan(ByVal value As TimeSpan)
      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, IZoomControl).SetRangeXtimeSpan(value)
      Next osiChannel
    End Sub
    Public Overrides Sub SetRangeXtimeSpan(ByVal value As Double)
      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, IZoomControl).SetRangeXtimeSpan(value)
      Next osiChannel
    End Sub
    Public Overrides Function SetRangeXunit(ByVal value As String) As Boolean
      Dim ret As Boolean

      For Each osiChannel As IOsiChannel In OsiChannels
        ' Or keeps every channel updated, and the result is True if any channel accepted the new
        ' unit.
        ret = ret Or
              CType(osiChannel, ICarSystem).SetRangeXunit(value)
      Next osiChannel

      Return ret
    End Function
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetRangeXzoomMinDif(ByVal value As Integer)
      MyBase.SetRangeXzoomMinDif(value)
    End Sub

    ' propagate to channels
    Public Overrides Sub SetRangeXreversed(ByVal value As Boolean)
      ' The base control's reversed setting is not touched here; only the channels change.
      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, ICarSystem).SetRangeXreversed(value)
      Next osiChannel
    End Sub
    ''' <summary>
    ''' Each channel is reached through IScaling; the base control's start date is not set.
    ''' </summary>
    Public Overrides Sub SetRangeXstartDate(ByVal value As Date)
      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, IScaling).SetRangeXstartDate(value)
      Next osiChannel
    End Sub
    Public Overrides Sub SetRangeXgridUserStep(ByVal value As Double)
      For Each osiChannel As IOsiChannel In OsiChannels
        CType(osiChannel, ICarSystem).SetRangeXgridUserStep(value)
      Next osiChannel

      ' The settings channel also gets the user grid step so it stays consistent with the charted
      ' channels.
      If Not _settingsChannel Is Nothing Then _
        CType(_settingsChannel, ICarSystem).SetRangeXgridUserStep(value)

    End Sub

#End Region

#End Region

  End Class

End Namespace
