' Connects an oscilloscope-style zoom control to its collection of channels. Pixel and zoom ranges
' are held on the control scaled by 10000 and are converted to and from channel coordinates
' through the widest or main channel's renderer. Most X-range setters pass the value on to every
' loaded channel, and some also pass it to the settings channel. Closing runs in a fixed order:
' optional marshalling to the UI thread, the cancelable _Closing event, releasing open data,
' disposing each channel and clearing the list, then _Closed once no channels remain. _isClosing
' is true only while that sequence runs.
Imports System.Threading
Imports DALDATOR.Framework.Core
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.EventArgs
Imports s = DALDATOR.Framework.Core.ServiceBase
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel


Namespace DALDATOR.Framework.Core.Classes
  Partial Public Class ImpacosiControl
    Inherits DaldatorZoomControl
    Implements ICsharpOsiControl, IFotGraphControl, IOsiControl


#Region "Functions/Methods to override for the user"

#Region "Range"

#Region "RangeY"

#Region "Functions for Range Y draw"
#End Region

#End Region

#Region "RangeX"

#Region "Functions for Range X draw"
#End Region

#End Region

#Region "Range Common"

    ''' <summary>
    ''' Returns False without changing anything when there are no channels or the client bounds are
    ''' 10 pixels or less on either side; otherwise returns True, except when the control is zoomed
    ''' on this axis but no widest channel is found.
    ''' </summary>
    Private Function sync__osiControl_RangePixel(axis As DALDATOR.Core.Enums.Axis) As Boolean
      Dim range_zoomed As Boolean
      Dim range_original As RangeF
      If OsiChannels Is Nothing Then Return False
      With CarSysBounds
        If .Width <= 10 Then Return False
        If .Height <= 10 Then Return False

        ' The widest channel on the axis is the reference whose zoom range, in channel units, is
        ' turned back into control pixels.
        Dim wideRangeChannel As IOsiChannel = Nothing
        '*******************************************************************
        '* ermitteln des wirksamen Kanals und den Rangezoom 
        '* des Hauptkanals auf Kanaleben umsetzen 
        '*******************************************************************
        If OsiChannels.Count > 0 Then
          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              range_zoomed = Me.RangeXzoomed
              wideRangeChannel = FindRangeXwidestChannel()
              If (wideRangeChannel Is Nothing) = False Then
                ' Left at its default when no widest channel exists; the zoomed branch below
                ' returns before using it in that case.
                range_original = wideRangeChannel.RangeXzoom
              End If
            Case DALDATOR.Core.Enums.Axis.Y
              range_zoomed = Me.RangeYzoomed
              wideRangeChannel = FindRangeYwidestChannel()
              If (wideRangeChannel Is Nothing) = False Then
                range_original = wideRangeChannel.RangeYzoom
              End If
          End Select
        End If
        '*****************************************
        '*  Range Pixel des DB-Viewer übernehmen
        '*****************************************
        Select Case axis
          Case DALDATOR.Core.Enums.Axis.X
            ' The pixel range always spans the full client width, scaled by 10000; for example, a
            ' width of 500 gives 0..5,000,000.
            Me.SetRangeXpixel(New RangeF(0, CDbl(.Width)) * 10000)
          Case DALDATOR.Core.Enums.Axis.Y
            Me.SetRangeYpixel(New RangeF(0, CDbl(.Height)) * 10000)
        End Select
        ' Only a zoomed axis needs its zoom range rebuilt; when unzoomed, only the pixel range is
        ' refreshed.
        If range_zoomed Then
          If wideRangeChannel Is Nothing Then Return False
          '**************************************************************************************************
          '* Zoomrange in XpixelRange übertragen,  rangezoom in bildpunktkoordinaten des hauptkanals umwandeln
          '**************************************************************************************************
          Dim renderer As CarSystemRenderer = wideRangeChannel.Renderer
          Dim zoomRangePixel As New RangeF
          Dim zoomBounds = Me.CarSysBounds

          '********************************************
          '* Rangezoom for mainChannel in pixel umrechnen
          '********************************************

          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              ' GetPositionX maps a channel value to a pixel within the bounds, using the
              ' channel's full RangeX as the scale.
              zoomRangePixel.Min = renderer.GetPositionX(zoomBounds, wideRangeChannel.RangeX, range_original.Min)
              zoomRangePixel.Max = renderer.GetPositionX(zoomBounds, wideRangeChannel.RangeX, range_original.Max)
            Case DALDATOR.Core.Enums.Axis.Y
              zoomRangePixel.Min = renderer.GetPositionY(zoomBounds, wideRangeChannel.RangeY, range_original.Min)
              zoomRangePixel.Max = renderer.GetPositionY(zoomBounds, wideRangeChannel.RangeY, range_original.Max)
          End Select
          ' Uses the same 10000 scale as the pixel range, so zoom and pixel ranges stay
          ' comparable.
          zoomRangePixel *= 10000

          Select Case axis
            Case DALDATOR.Core.Enums.Axis.X
              ' Goes through the overridden SetRangeXzoom, so that method's validation and channel
              ' sync also run here.
              Me.SetRangeXzoom(zoomRangePixel)
            Case DALDATOR.Core.Enums.Axis.Y
              Me.SetRangeYzoom(zoomRangePixel)
          End Select

        End If


        wideRangeChannel = Nothing

      End With

      Return True
    End Function
#End Region

#End Region


    ''' <summary>
    ''' The control is refreshed only when every channel was released; if releaseChannels throws,
    ''' success stays False and the exception propagates.
    ''' </summary>
    Public Overridable Function Close() As Boolean Implements IOsiControl.Close
      Dim success As Boolean
      Try
        success = releaseChannels()
      Finally
        If success Then Me.Refresh()
      End Try
      Return success
    End Function

#End Region

#Region "Functions/Methods to override for the developer/programmer"
    ''' <summary>
    ''' Called once for each loaded channel during closing; an override can replace or extend the
    ''' disposal.
    ''' </summary>
    Protected Overridable Sub releaseOsiChannel(ByVal osiChannel As IOsiChannel)
      If osiChannel Is Nothing Then Return
      osiChannel.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when no channels remain afterwards. An empty list returns True at once, without
    ''' raising _Closing or _Closed.
    ''' </summary>
    Private Function releaseChannels() As Boolean

      '-------------------------------------------------------
      '-   Close all OSI_Channels currently loaded
      '-------------------------------------------------------
      If OsiChannels.Count = 0 Then Return True
      ' Calls from another thread are run again on the UI thread, but only once the control has a
      ' top-level parent. Any exception there is passed to HandleException, and the result is read
      ' from the channel count.
      If Me.TopLevelControl Is Nothing = False AndAlso Me.InvokeRequired Then
        Try
          Me.Invoke(New MethodInvoker(Sub() releaseChannels()))
        Catch ex As Exception
          HandleException(Me, ex)
        End Try
        Return OsiChannelCount = 0
      End If

      Try
        ' Set before _Closing is raised, so handlers and channel disposal see IsClosing as True;
        ' the Finally block clears it on every path.
        Me._isClosing = True
        Dim args As New OsiControlCancelEventArgs(Me)
        Me.OnClosing(args)
        ' A cancelled close leaves the channels loaded. The Finally block still refreshes, but
        ' _Closed is not raised while channels remain.
        If args.Cancel Then Return OsiChannelCount = 0

        Me.Paused = False
        '##### Release Opened Datat

        Me.ReleaseOpenData()
wh:
        ' Disposing a channel can change the collection while it is being enumerated. When the
        ' count changes, enumeration restarts from the beginning instead of going on with a stale
        ' enumerator.
        While True
          Dim count = Me.OsiChannels.Count
          For Each osiChn As OsiChannel In OsiChannels
            releaseOsiChannel(osiChn)
            If Me.OsiChannels.Count <> count Then GoTo wh
          Next
          Exit While
        End While

        ' Clears whatever is left after disposal, so the count check below can reach zero.
        OsiChannels.ClearItems()
        Return OsiChannelCount = 0
      Finally
        Me._isClosing = False
        Me.Refresh()

        If Me.OsiChannelCount = 0 Then
          ' Raised only after a complete release, including when the work ran inside the
          ' marshalled call.
          Me.OnClosed(System.EventArgs.Empty)
        End If

      End Try
    End Function

    Public Event _Closing As DALDATOR.Core.INTERFACEs.IOsiControl._ClosingEventHandler Implements DALDATOR.Core.INTERFACEs.IOsiControl._Closing
    Public Event _Closed As DALDATOR.Core.INTERFACEs.IOsiControl._ClosedEventHandler Implements DALDATOR.Core.INTERFACEs.IOsiControl._Closed

    <DebuggerNonUserCode>
    Protected Overridable Function OnClosing(ByVal e As OsiControlCancelEventArgs) As Boolean
      RaiseEvent _Closing(Me, e)
      Return e.Cancel
    End Function 'OnClosing
    <DebuggerNonUserCode>
    Protected Overridable Sub OnClosed(ByVal e As System.EventArgs)
      RaiseEvent _Closed(Me, e)
    End Sub
#Region "Channels"

    Public ReadOnly Property IsClosing As Boolean Implements DALDATOR.Core.INTERFACEs.IOsiControl.IsClosing
      Get
        ' True only between the start and end of releaseChannels' main body.
        Return Me._isClosing
      End Get
    End Property


#Region "Userchannel"


#End Region


#Region "UniqueChannel"
    Public Event _UniqueChanged As IOsiControl._UniqueChangedEventHandler Implements IOsiControl._UniqueChanged

    ''' <summary>
    ''' Forwards a channel's change with the control as the sender, so subscribers need only listen
    ''' to the control.
    ''' </summary>
    Protected Overridable Sub OnChannelUniqueChanged(sender As Object, e As OsiChannelEventArgs)
      RaiseEvent _UniqueChanged(Me, e)
    End Sub
#End Region

#End Region

#Region "Same Scaling for All Channels Enabled"

    Public Event _SameScalingForAllChannelsEnabledChanged As IOsiControl._SameScalingForAllChannelsEnabledChangedEventHandler Implements IOsiControl._SameScalingForAllChannelsEnabledChanged

    ''' <summary>
    ''' The setting lives in the Selected flag of the main channel's same-scaling channel. Setting
    ''' the current value again does nothing. Otherwise the zoom freeze is lifted, the total clip is
    ''' shown, and then the change event is raised.
    ''' </summary>
    Public Overridable Sub SetSameScalingForAllChannelsEnabled(value As Boolean) Implements IOsiControl.SetSameScalingForAllChannelsEnabled
      If value = SameScalingChannel(UniqueState.MainChannel).Selected Then Exit Sub
      Me.SetZoomFreezed(False)
      SameScalingChannel(UniqueState.MainChannel).SetSelected(value)
      Me.ShowTotalClip()
      OnSameScalingForAllChannelsEnabledChanged(System.EventArgs.Empty)
    End Sub

    <DebuggerNonUserCode>
    Protected Overridable Sub OnSameScalingForAllChannelsEnabledChanged(e As System.EventArgs)
      RaiseEvent _SameScalingForAllChannelsEnabledChanged(Me, e)
    End Sub

    Public ReadOnly Property SameScalingForAllChannelsEnabled As Boolean Implements IOsiControl.SameScalingForAllChannelsEnabled
      Get
        Dim osiChn As IOsiChannel = Me.SameScalingChannel(UniqueState.MainChannel)
        ' A missing same-scaling channel is reported as False.
        If osiChn Is Nothing Then Return False
        Return osiChn.Selected
      End Get
    End Property

#End Region

#Region "ScaleY"

#Region "ScaleY / Implamanteation Range-Setter"


#End Region

#End Region

#Region "ScaleX"

    Private Sub ctrEmptyChannel()
      ' One instance is created and reused for every EmptyChannel request.
      _EmptyChannel = New OsiEmptyChannel
    End Sub
    ''' <summary>
    ''' Implementiert von <see cref="IOsiControl"/>, <see cref="IOsiChannel"/>, <see cref="IChannelScaling"/>
    ''' </summary>
    ''' <value>Liefert einen leeren OSI-Kanal</value>
    ''' <returns>Der von <see cref="IOsiControl"/> geliefert Kanal wird zuvor gelöscht.</returns>
    Public ReadOnly Property EmptyChannel(ByVal unique As DALDATOR.Core.Enums.UniqueState) As IOsiChannel Implements IOsiControl.EmptyChannel
      Get
        ' Every read sets the unique state on the same shared object, so the most recent caller's
        ' state overwrites any earlier one.
        _EmptyChannel.SetUnique(unique)
        Return _EmptyChannel
      End Get
    End Property






#End Region

#Region "Implements Range-Setter"


#Region "Implements RangeY"

#Region "Implements Upper RangeY"

#End Region

#Region "implements Lower RangeY BoundsControl"

    <System.ComponentModel.Browsable(False)> _
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Accessing this property is invalid")> _
    Public Overrides Function SetRangeYzoom(value As DALDATOR.Core.Structures.RangeF) As Boolean Implements IZoomControl.SetRangeYzoom
      ' Rejects an unchanged, zero-width or negative zoom range and returns False.
      If value = CType(Me, IZoomControl).RangeYzoom Then Return False
      If value.Diff = 0 Then Return False
      If value.Min < 0 OrElse value.Max < 0 Then Return False
      Dim range_original As RangeF = Me.RangeYzoom
      ' The base class may adjust the value, so it is read back. If the adjusted range has a
      ' negative end, the previous zoom is restored and the channels are not synced.
      MyBase.SetRangeYzoom(value)
      value = Me.RangeYzoom
      If value.Min < 0 OrElse value.Max < 0 Then
        Return MyBase.SetRangeYzoom(range_original)
      End If
      Return sync_channels_RangeZoom_Y()
    End Function

    Public Overrides ReadOnly Property RangeYzoomEnabled() As Boolean Implements IOsiControl.RangeYzoomEnabled
      Get
        ' Y zoom is offered only when channels are loaded and the base class allows it.
        Return OsiChannels IsNot Nothing AndAlso Me.OsiChannels.Count > 0 AndAlso MyBase.RangeYzoomEnabled
      End Get
    End Property

    Public Overrides ReadOnly Property RangeYzoomed() As Boolean Implements IOsiControl.RangeYzoomed
      <DebuggerNonUserCode>
      Get
        Return MyBase.RangeYzoomed
      End Get
    End Property

#End Region

#End Region

#Region "Implements RangeX"

#Region "Implements RangeX"

    <System.ComponentModel.Browsable(False)> _
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Accessing this property is invalid")> _
Public Overrides Function SetRangeXzoom(value As DALDATOR.Core.Structures.RangeF) As Boolean
      ' Follows the same rules as SetRangeYzoom, but first lets ccSetRangeXzoom_value widen a span
      ' that is too narrow. If that widening is refused, the zoom is not changed.
      If value = CType(Me, IZoomControl).RangeXzoom Then Return False
      If value.Diff = 0 Then Return False
      If value.Min < 0 OrElse value.Max < 0 Then Return False
      If ccSetRangeXzoom_value(value) = False Then Return False
      Dim range_original As RangeF = Me.RangeXzoom
      MyBase.SetRangeXzoom(value)
      value = Me.RangeXzoom
      If value.Min < 0 OrElse value.Max < 0 Then
        Return MyBase.SetRangeXzoom(range_original)
      End If
      Return sync_channels_RangeZoom_X()
    End Function

    ''' <summary>
    ''' Widens value in place, keeping its direction, when its span in main-channel units is below
    ''' the channel's RangeXzoomMinDif. Returns False when the channel's whole range is narrower
    ''' than the minimum or the widened span cannot be fitted. A control that is not open accepts
    ''' the value as is.
    ''' </summary>
    Private Function ccSetRangeXzoom_value(ByRef value As RangeF) As Boolean
      If Not Me.IsOpen Then Return True

      Try
        Dim zoomRange = value
        ' Works on an ascending copy; the original direction is restored at the end from
        ' value.Diff.
        If zoomRange.Diff < 0 Then zoomRange.Reverse()

        Dim zoomBounds = Me.RangeBounds
        Dim osiChn = Me.OsiChannels(UniqueState.MainChannel)(0)
        Dim renderer As CarSystemRenderer = osiChn.Renderer
        '#### rangex in bildpunktkoordinaten des hauptkanals umwandeln
        Dim rangeX = osiChn.RangeX
        Dim rangeMinDif = osiChn.RangeXzoomMinDif

        ' Converts the pixel zoom ends into channel coordinates so the span can be compared with
        ' the channel's minimum difference.
        Dim zoomRangeCar As New RangeF(renderer.GetCarSysX(zoomBounds, rangeX, zoomRange.Min, False),
                                       renderer.GetCarSysX(zoomBounds, rangeX, zoomRange.Max, False))


        If rangeX.Diff < rangeMinDif Then Return False
        If Math.Abs(zoomRangeCar.Diff) < rangeMinDif Then
          ' The pixel position of rangeX.Min + rangeMinDif is used as the extra width to add
          ' around the requested zoom.
          Dim minWidth As Integer = renderer.GetPositionX(zoomBounds, rangeX, rangeX.Min + rangeMinDif) 'Lesebreiche in Bildpunkte übertragen. 
          Dim difWidth = minWidth + 0
          ' An odd width is split unevenly, with the extra pixel going to the right side. For
          ' example, minWidth 51 gives intern 25 and extern 1, so 200..210 becomes 175..236.
          Dim extern As Integer = difWidth Mod 2
          Dim intern As Integer = CInt((minWidth - extern) / 2)
          Dim minDif = zoomRange.Min - intern
          Dim maxDif = zoomRange.Max + intern + extern
          Dim r As New RangeF(minDif, maxDif)
          Dim totalRange As New RangeF(zoomBounds.Left, zoomBounds.Right)

          ' A widened range that leaves the bounds is shifted back inside without changing its
          ' width. For example, with bounds 0..1000, the range 990..1020 is moved by 20 to
          ' 970..1000.
          If totalRange.Contains(r) = False Then
            If totalRange.MaxExceeded(r.Max) Then
              Dim diff = CInt(r.Max - totalRange.Max)
              r.Min -= diff
              r.Max = totalRange.Max
            ElseIf totalRange.MinExceeded(r.Min) Then
              Dim diff As Integer = totalRange.Min - r.Min
              r.Min = totalRange.Min
              r.Max += diff
            Else
              ' If neither side is reported as exceeded, the range cannot be placed and the zoom
              ' request is refused.
              Return False
            End If
          End If
          zoomRange = r
          If value.Diff < 0 Then zoomRange.Reverse()
          ' Writes back through ByRef, so SetRangeXzoom applies the widened range.
          value = zoomRange
        End If
        Return True
      Finally
      End Try

    End Function

    Public Overrides ReadOnly Property RangeXzoomEnabled() As Boolean Implements IOsiControl.RangeXzoomEnabled
      Get
        ' X zoom is offered only when channels are loaded and the base class allows it.
        Return Me.OsiChannels IsNot Nothing AndAlso Me.OsiChannels.Count > 0 AndAlso MyBase.RangeXzoomEnabled
      End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomed() As Boolean Implements IOsiControl.RangeXzoomed
      <DebuggerNonUserCode>
      Get
        Return MyBase.RangeXzoomed
      End Get
    End Property

#End Region

#Region "Implements RangeX Text"
    Public Overrides Sub SetRangeXtext(ByVal value As String)
      MyBase.SetRangeXtext(value)
    End Sub
#End Region

#Region "Implements RangeX TextAlign"
    Public Overrides Sub SetRangeXtextAlign(ByVal value As System.Drawing.ContentAlignment)
      MyBase.SetRangeXtextAlign(value)
    End Sub
#End Region
#Region "Implements RangeX TicksOption"
    Public Overrides Sub SetRangeXticksOption(ByVal value As DALDATOR.Core.Enums.ScalingTickOption)
      MyBase.SetRangeXticksOption(value)
    End Sub
#End Region

#Region "Implements RangeX ZoomEnabled"
    Public Overrides Function SetRangeXzoomEnabled(ByVal value As Boolean) As Boolean Implements IOsiControl.SetRangeXzoomEnabled
      Return MyBase.SetRangeXzoomEnabled(value)
    End Function
#End Region

#Region "Implements RangeX Gridcount"

    Public Overrides Sub SetRangeXgridCount(ByVal value As Integer) Implements IOsiControl.SetRangeXgridCount
      ' Stored on the control as well as on each channel; the channel loop is skipped when no
      ' channel list exists.
      MyBase.SetRangeXgridCount(value)
      If Me.OsiChannels Is Nothing Then Exit Sub
      For Each osiChn As IOsiChannel In Me.OsiChannels
        osiChn.SetRangeXgridCount(value)
      Next
    End Sub
#End Region

#Region "Implements RangeX TimeSpan"
    Public Overrides Sub SetRangeXtimeSpan(ByVal value As TimeSpan) Implements IOsiControl.SetRangeXtimeSpan
      '' weitergabe an Kanäle
      For Each osiChn As IOsiChannel In Me.OsiChannels
        osiChn.SetRangeXtimeSpan(value)
      Next

    End Sub

    Public Overrides Sub SetRangeXtimeSpan(value As Double) Implements IOsiControl.SetRangeXtimeSpan
      '' weitergabe an Kanäle
      For Each osiChn As IOsiChannel In Me.OsiChannels
        osiChn.SetRangeXtimeSpan(value)
      Next
    End Sub

#End Region

#Region "Implements RangeX Unit"
    Public Overrides Function SetRangeXunit(ByVal value As String) As Boolean Implements IOsiControl.SetRangeXunit
      Dim resultSuccess As Boolean = False
      For Each osiChn As IOsiChannel In Me.OsiChannels
        ' Or, not OrElse, so every channel is updated. The result is True if any channel accepted
        ' the unit and False when there are no channels.
        resultSuccess = resultSuccess Or osiChn.SetRangeXunit(value)
      Next
      Return resultSuccess
    End Function
#End Region

#Region "Implements RangeX ZoomMinDif"

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Sub SetRangeXzoomMinDif(ByVal value As Integer) Implements IOsiControl.SetRangeXzoomMinDif
      MyBase.SetRangeXzoomMinDif(value)
    End Sub
#End Region

#Region "Implements RangeX Reversed"
    Public Overrides Sub SetRangeXreversed(ByVal value As Boolean) Implements IOsiControl.SetRangeXreversed
      ' Only the channels are updated; the control's own base setting is left unchanged.
      For Each osiChn As IOsiChannel In OsiChannels
        osiChn.SetRangeXreversed(value)
      Next
    End Sub

#End Region

#Region "Implements RangeX StartDate"
    Public Overrides Sub SetRangeXstartDate(value As DateTime) Implements IOsiControl.SetRangeXstartDate
      For Each osiChn As IOsiChannel In OsiChannels
        osiChn.SetRangeXstartDate(value)
      Next
    End Sub

#End Region

#Region "Implements RangeX GridUserstep"

    Public Overrides Sub SetRangeXgridUserStep(ByVal value As Double) Implements IOsiControl.SetRangeXgridUserStep
      For Each osiChn As IOsiChannel In OsiChannels
        osiChn.SetRangeXgridUserStep(value)
      Next
      ' The settings channel is updated as well when it exists, presumably so the step survives
      ' while no channels are loaded.
      If Me._settingsChannel Is Nothing Then Return
      Me._settingsChannel.SetRangeXgridUserStep(value)
    End Sub

#End Region

#Region "Implements RangeX Stepped"

    Public Overridable Sub SetRangeXstepped(value As Boolean) Implements IOsiControl.SetRangeXstepped
      '' weitergabe an Kanäle
      For Each osiChn As IOsiChannel In Me.OsiChannels
        osiChn.SetRangeXstepped(value)
      Next
      If Me._settingsChannel Is Nothing Then Return
      ' The settings channel is kept in step with the loaded channels when it exists.
      Me._settingsChannel.SetRangeXstepped(value)
    End Sub

    Public ReadOnly Property RangeXstepped As Boolean Implements IOsiControl.RangeXstepped
      Get
        For Each osiChn As IOsiChannel In OsiChannels
          ' The first channel's value stands for all channels. With no channels, the settings
          ' channel is used, then False.
          Return osiChn.RangeXstepped
        Next
        If Me._settingsChannel Is Nothing = False Then Return Me._settingsChannel.RangeXstepped
        Return False
      End Get
    End Property

#End Region

#End Region


#End Region
#Region "Channel Events forward"

    Private Sub OnChannelRangeTotalChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
      ' Re-raises channel range notifications as control events, so listeners need not subscribe
      ' to each channel.
      OnRangeTotalChanged(e)
    End Sub

    Private Sub OnChannelRangeYoverridedChanged(ByVal sender As Object, ByVal e As AxisEventArgs)
      OnRangeYoverridedChanged(e)
    End Sub

#End Region

#Region "Implements RangeY Text"
    Public Overrides Sub SetRangeYtext(ByVal value As String)
      MyBase.SetRangeYtext(value)
    End Sub
#End Region

#Region "Implements RangeY TextAlign"
    Public Overrides Sub SetRangeYtextAlign(ByVal value As System.Drawing.ContentAlignment)
      MyBase.SetRangeYtextAlign(value)
    End Sub
#End Region
#Region "Implements RangeY TicksOption"
    Public Overrides Sub SetRangeYticksOption(ByVal value As DALDATOR.Core.Enums.ScalingTickOption)
      MyBase.SetRangeYticksOption(value)
    End Sub
#End Region

#Region "Implements RangeY ZoomEnabled"
    Public Overrides Function SetRangeYzoomEnabled(ByVal value As Boolean) As Boolean Implements IOsiControl.SetRangeYzoomEnabled
      ' Passed straight to the base class; RangeYzoomEnabled also requires loaded channels.
      Return MyBase.SetRangeYzoomEnabled(value)
    End Function
#End Region

  End Class
End Namespace

#Region "Chart"

#End Region

Namespace DALDATOR.Framework.Core.Classes
#Region "OsiControls Scaling"


#End Region
End Namespace
