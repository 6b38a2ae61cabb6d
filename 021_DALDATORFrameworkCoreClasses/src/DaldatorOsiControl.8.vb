' Keeps a zoomable control and all of its channels in step, both for event wiring and for zoom
' ranges. A zoom request reaches SetRangeXzoom or SetRangeYzoom, where it is validated (X is also
' widened to a minimum width), applied through the base class and rolled back if it ends negative.
' It is then converted through each channel's renderer into that channel's own coordinates, after
' which the zoom events are raised. On resize the pixel ranges are rebuilt from CarSysBounds and,
' when zoomed, the zoom is taken again from the widest channel, which re-enters the same setters.
' _zoomDiffBeforeX and _zoomDiffBeforeY are shared by the setters and the channel sync to classify
' each change.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.MenuItems
Imports DALDATOR.Framework.Core.Enums

Namespace DALDATOR.Framework.Core.Classes

<System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png")> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl

    Implements IOsiControl, ICsharpOsiControl, IFotGraphControl

#Region "Private"


    ''' <summary>
    ''' Removes every handler first and then adds it, so calling this twice for one channel still
    ''' leaves a single subscription per event. The channel must also be a Control, an
    ''' ICarSystemControl and an IZoomControl, because each DirectCast throws for any other type.
    ''' Sampling and shift events are not wired here; they have their own pair of methods below.
    ''' </summary>
    Public Sub AddChannelHandlers(ByVal channel As IOsiChannel) Implements IOsiControl.AddChannelHandlers
        Me.RemoveChannelHandlers(channel)

        AddHandler DirectCast(channel, ICarSystemControl)._EWindowsMessageCreated, AddressOf Me.Me__EWindowsMessageCreated

        AddHandler DirectCast(channel, Control).MouseDoubleClick, AddressOf Me.OsiChannel__MouseDoubleClick

        AddHandler channel._DrawChannelBegin, AddressOf Me.OnChannelDrawChannelBegin
        AddHandler channel._DrawChannelEnd, AddressOf Me.OnChannelDrawChannelEnd
        AddHandler channel._RangeXcountedChanged, AddressOf Me.OnChannelRangeXcountedChanged
        AddHandler channel._RangeXsteppedChanged, AddressOf Me.OnChannelRangeXsteppedChanged
        AddHandler DirectCast(channel, IZoomControl)._RangeTotalChanged, AddressOf Me.OnChannelRangeTotalChanged
        AddHandler DirectCast(channel, IZoomControl)._RangeYoverridedChanged, AddressOf Me.OnChannelRangeYoverridedChanged
        AddHandler channel._UniqueChanged, AddressOf Me.OnChannelUniqueChanged
        AddHandler DirectCast(channel, ICarSystemControl)._RangeTextChanged, AddressOf Me.OnChannelRangeTextChanged
        AddHandler DirectCast(channel, Control).VisibleChanged, AddressOf Me.OnChannelVisibleChanged
        AddHandler channel._PenChanged, AddressOf Me.OnChannelPenChanged
        AddHandler channel._PenColorChanged, AddressOf Me.OnChannelPenColorChanged
        AddHandler channel._PointMarkedChanged, AddressOf Me.OnChannelPointMarkedChanged
        AddHandler DirectCast(channel, ICarSystemControl)._RangeUnitChanged, AddressOf Me.OnChannelRangeUnitChanged

    End Sub

    ''' <summary>
    ''' Subscribes to only the sampling and shift events, ignoring Nothing. Removing first keeps
    ''' repeated calls from stacking duplicate handlers.
    ''' </summary>
    Private Sub addChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel Is Nothing Then Return

        removeChannelHandlers_sampled_shift(channel)
        AddHandler channel._Sampled, AddressOf OnChannelSampled
        AddHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
    End Sub

    ''' <summary>
    ''' Counterpart of addChannelHandlers_sampled_shift. RemoveHandler for a delegate that was never
    ''' added does nothing, so this is harmless on a channel that was never wired.
    ''' </summary>
    Private Sub removeChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel Is Nothing Then Return

        RemoveHandler channel._Sampled, AddressOf OnChannelSampled
        RemoveHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
    End Sub

    ''' <summary>
    ''' Must list exactly the same events and handlers as AddChannelHandlers. Any subscription added
    ''' there without a matching line here stays attached after the channel is removed.
    ''' </summary>
    Public Sub RemoveChannelHandlers(ByVal channel As IOsiChannel) Implements IOsiControl.RemoveChannelHandlers
        RemoveHandler DirectCast(channel, ICarSystemControl)._EWindowsMessageCreated, AddressOf Me.Me__EWindowsMessageCreated

        RemoveHandler DirectCast(channel, Control).MouseDoubleClick, AddressOf Me.OsiChannel__MouseDoubleClick

        RemoveHandler channel._DrawChannelBegin, AddressOf Me.OnChannelDrawChannelBegin
        RemoveHandler channel._DrawChannelEnd, AddressOf Me.OnChannelDrawChannelEnd
        RemoveHandler channel._RangeXcountedChanged, AddressOf Me.OnChannelRangeXcountedChanged
        RemoveHandler channel._RangeXsteppedChanged, AddressOf Me.OnChannelRangeXsteppedChanged
        RemoveHandler DirectCast(channel, IZoomControl)._RangeTotalChanged, AddressOf Me.OnChannelRangeTotalChanged
        RemoveHandler DirectCast(channel, IZoomControl)._RangeYoverridedChanged, AddressOf Me.OnChannelRangeYoverridedChanged
        RemoveHandler channel._UniqueChanged, AddressOf Me.OnChannelUniqueChanged
        RemoveHandler DirectCast(channel, ICarSystemControl)._RangeTextChanged, AddressOf Me.OnChannelRangeTextChanged
        RemoveHandler DirectCast(channel, Control).VisibleChanged, AddressOf Me.OnChannelVisibleChanged
        RemoveHandler channel._PenChanged, AddressOf Me.OnChannelPenChanged
        RemoveHandler channel._PenColorChanged, AddressOf Me.OnChannelPenColorChanged
        RemoveHandler channel._PointMarkedChanged, AddressOf Me.OnChannelPointMarkedChanged
        RemoveHandler DirectCast(channel, ICarSystemControl)._RangeUnitChanged, AddressOf Me.OnChannelRangeUnitChanged
    End Sub


    ''' <summary>
    ''' Re-raises a channel's double click as this control's own MouseDoubleClick. The cast succeeds
    ''' because Control.MouseDoubleClick supplies MouseEventArgs. The location in e is passed
    ''' unchanged, so it is still in the channel's client coordinates.
    ''' </summary>
    Protected Overridable Sub OsiChannel__MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnMouseDoubleClick(DirectCast(e, MouseEventArgs))
    End Sub

#End Region

#Region "Public"

#Region "Zoom"

#Region "X"

    ' Zoom width per axis before the latest change, used to tell zoom in, zoom out and moved apart.
    Private _zoomDiffBeforeX As Integer
    Private _zoomDiffBeforeY As Integer

    <System.Obsolete("Accessing this property is invalid", True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Function SetRangeXzoom(ByVal value As Structures.RangeF) As Boolean
        ' Requests equal to the current zoom (unless forced), of zero width, or with a negative end are refused
        ' before anything changes. ccSetRangeXzoom_value may then widen value in place.
        If value = DirectCast(Me, IZoomControl).RangeXzoom AndAlso Not Me._forceNextSetXXX Then Return False
        If value.Diff = 0 Then Return False
        If value.Min < 0 OrElse value.Max < 0 Then Return False
        If Not ccSetRangeXzoom_value(value) Then Return False

        ' The width before the change is stored here so that sync_channels_RangeZoom can compare
        ' the new width against it. Example: a current zoom of 1000..5000 stores 4000.
        Dim actualRange As RangeF = Me.RangeXzoom
        _zoomDiffBeforeX = CInt(Math.Abs(actualRange.Diff))
        ' The base result is ignored and the range is read back instead, because the base class
        ' may have adjusted the value it stored.
        MyBase.SetRangeXzoom(value)
        value = Me.RangeXzoom
        ' When the stored range has a negative end, the previous range is restored and the
        ' channels are not synchronised; the caller gets the result of the restore.
        If value.Min < 0 OrElse value.Max < 0 Then
            Return MyBase.SetRangeXzoom(actualRange)
        End If

        ' Pushes the accepted zoom to every channel. This returns False only when OsiChannels is
        ' Nothing.
        Return Me.sync_channels_RangeZoom_X
    End Function

    ''' <summary>
    ''' Returns True with value untouched while the control is not open. Otherwise the first channel
    ''' of the Both collection serves as the reference. Its renderer converts the requested range
    ''' into channel values, and a range narrower than that channel's RangeXzoomMinDif is widened.
    ''' ByRef lets the widened range replace the caller's value. False means the request must be
    ''' refused.
    ''' </summary>
    Private Function ccSetRangeXzoom_value(ByRef value As RangeF) As Boolean
        If Not Me.IsOpen Then Return True

        Dim rangePixel As RangeF
        Dim rangeTotal As RangeF

        Dim renderer As CarSystemRenderer
        Dim rangeXotal As Integer

        Dim rangeSrc As RangeF = value
        ' Works on an ascending copy; the original direction is restored at the end from value's
        ' sign.
        If rangeSrc.Diff < 0.0 Then rangeSrc.Reverse()

        Dim bounds As Rectangle = Me.RangeBounds
        Dim channel As IOsiChannel = Me.OsiChannels(UniqueState.Both)(0)
        Try
            renderer = DirectCast(DirectCast(channel, ICarSystem).Renderer, CarSystemRenderer)

            rangeTotal = DirectCast(channel, ICarSystem).RangeX
            rangeXotal = DirectCast(channel, IZoomControl).RangeXzoomMinDif

            rangePixel = New RangeF(renderer.GetCarSysX(bounds, rangeTotal, rangeSrc.Min, False), _
                                    renderer.GetCarSysX(bounds, rangeTotal, rangeSrc.Max, False))
            ' A channel whose whole X range is narrower than the minimum zoom width can never
            ' satisfy it, so the request is refused.
            If rangeTotal.Diff < rangeXotal Then Return False

            If Math.Abs(rangePixel.Diff) < rangeXotal Then
                ' xot is the minimum width as a position. It is split in half, and an odd
                ' remainder goes to the Max side. Example: xot 7 gives rext 1 and xotHalf 3, so
                ' 100..110 becomes 97..114.
                Dim xot As Integer = renderer.GetPositionX(bounds, rangeTotal, rangeTotal.Min + rangeXotal)
                Dim rext As Integer = xot Mod 2
                Dim xotHalf As Integer = (xot - rext) / 2
                Dim min As Double = rangeSrc.Min - xotHalf
                Dim max As Double = rangeSrc.Max + xotHalf + rext
                Dim r As New RangeF(min, max)

                ' The widened range is kept inside RangeBounds by shifting it, not shrinking it.
                ' Example with bounds 0..1000: 995..1010 exceeds Max by 10 and becomes 985..1000.
                ' One below 0 is shifted right by the overshoot instead.
                Dim rBounds As New RangeF(bounds.Left, bounds.Right)
                If rBounds.Contains(r) Then
                ElseIf rBounds.MaxExceeded(r.Max) Then
                    Dim rext2 As Integer = r.Max - rBounds.Max
                    r.Min -= rext2
                    r.Max = rBounds.Max
                ElseIf rBounds.MinExceeded(r.Min) Then
                    Dim rext2 As Integer = rBounds.Min - r.Min
                    r.Min = rBounds.Min
                    r.Max += rext2
                Else
                    ' Any case not covered by the shifts above refuses the request, leaving value
                    ' unchanged.
                    Return False
                End If

                rangeSrc = r
                If value.Diff < 0 Then rangeSrc.Reverse()
                value = rangeSrc
            End If
        Finally
            ' Runs on every exit, including the Return False paths inside the Try.
            channel = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Zooming on X is only offered when at least one channel exists and the base class also allows
    ''' it.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXzoomEnabled As Boolean
        Get
            If Me.OsiChannels Is Nothing OrElse Me.OsiChannels.Count <= 0 Then Return False
            If Not MyBase.RangeXzoomEnabled Then Return False

            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXzoomed
        End Get
    End Property

#End Region

#Region "Y"

    <System.Obsolete("Accessing this property is invalid", True)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function SetRangeYzoom(ByVal value As Structures.RangeF) As Boolean
        If value = DirectCast(Me, IZoomControl).RangeYzoom AndAlso Not Me._forceNextSetXXX Then Return False
        If value.Diff = 0 Then Return False
        If value.Min < 0 OrElse value.Max < 0 Then Return False

        Dim actualRange As RangeF = Me.RangeYzoom
        _zoomDiffBeforeY = CInt(Math.Abs(actualRange.Diff))
        MyBase.SetRangeYzoom(value)
        value = Me.RangeYzoom
        If value.Min < 0 OrElse value.Max < 0 Then
            Return MyBase.SetRangeYzoom(actualRange)
        End If

        Return Me.sync_channels_RangeZoom_Y
    End Function

    Public Overrides ReadOnly Property RangeYzoomEnabled As Boolean
        Get
            If Me.OsiChannels Is Nothing OrElse Me.OsiChannels.Count <= 0 Then Return False
            If Not MyBase.RangeYzoomEnabled Then Return False

            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYzoomed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYzoomed
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds the pixel ranges for both axes whenever the control's size changes.
    ''' </summary>
    Private Sub DaldatorOsiControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.sync__osiControl_RangePixel()
    End Sub

    ''' <summary>
    ''' Applies the padding to this control first, then to every channel, so all of them share one
    ''' padding. Without a channel collection only this control is updated.
    ''' </summary>
    Public Overrides Sub SetCarSysPadding(ByVal value As System.Windows.Forms.Padding)
        MyBase.SetCarSysPadding(value)
        If Me.OsiChannels Is Nothing Then Return

        For Each oChannel As IOsiChannel In Me.OsiChannels
            DirectCast(oChannel, ICarSystem).SetCarSysPadding(value)
        Next
    End Sub

    Public Overrides Function SetZoomEnabled(ByVal value As Boolean) As Boolean
        Return MyBase.SetZoomEnabled(value)
    End Function

    ''' <summary>
    ''' Both axes are always evaluated, because the two calls are separate statements. A single
    ''' ZoomRangeChanged with Axis.xy follows when either axis returns True, which happens whenever
    ''' it passed its size checks, not only when something changed.
    ''' </summary>
    Private Sub sync__osiControl_RangePixel()
        Dim bolX As Boolean = Me.sync__osiControl_RangePixel(Axis.x)
        Dim boolY As Boolean = Me.sync__osiControl_RangePixel(Axis.y)
        If Not bolX AndAlso Not boolY Then Return

        Me.OnZoomRangeChanged(New AxisEventArgs(Me, Axis.xy))
    End Sub

    Public Overrides ReadOnly Property Zoomed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.Zoomed
        End Get
    End Property

    Public Overrides ReadOnly Property ZoomEnabled As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.ZoomEnabled
        End Get
    End Property

    ''' <summary>
    ''' Pushes the current X zoom and then the Y zoom to all channels. Each push raises its own zoom
    ''' events, so two sets of events result.
    ''' </summary>
    Private Sub setState_channels_RangeZoom_XY(ByVal e As ControlEventArgs)
        Me.sync_channels_RangeZoom_X()
        Me.sync_channels_RangeZoom_Y()
    End Sub

    Private Function sync_channels_RangeZoom_X() As Boolean
        Return Me.sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeXzoom, Axis.x)
    End Function

    Private Function sync_channels_RangeZoom_Y() As Boolean
        Return Me.sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeYzoom, Axis.y)
    End Function

    ''' <summary>
    ''' Converts this control's zoom range, expressed in RangeBounds, into each channel's own X or Y
    ''' values, using that channel's renderer and range. The result is stored on the channel only
    ''' when it differs. Exceptions from the loop or from event handlers go to
    ''' Basics.HandleException, and the function still returns True. Only a missing OsiChannels
    ''' yields False.
    ''' </summary>
    Private Function sync_channels_RangeZoom(ByVal rangeZoom As RangeF, _
                                             ByVal axis As Enums.Axis) As Boolean

        If Me.OsiChannels Is Nothing Then Return False

        Dim renderer As CarSystemRenderer
        Dim e As AxisEventArgs
        Dim rangeResult As RangeF
        Try
            ' Iterates AllOsiChannels, although the Nothing check above tests OsiChannels.
            For Each ocha As IOsiChannel In Me.AllOsiChannels
                renderer = DirectCast(DirectCast(ocha, ICarSystem).Renderer, CarSystemRenderer)
                Dim bounds As Rectangle = Me.RangeBounds

                ' Koordinaten umrechnen
                Select Case axis
                    Case Axis.x

                        rangeResult.Min = renderer.GetCarSysX(bounds, DirectCast(ocha, ICarSystem).RangeX, _
                                                              rangeZoom.Min, False)
                        rangeResult.Max = renderer.GetCarSysX(bounds, DirectCast(ocha, ICarSystem).RangeX, _
                                                              rangeZoom.Max, False)
                    Case Axis.y

                        rangeResult.Min = renderer.GetCarSysY(bounds, DirectCast(ocha, ICarSystem).RangeY, _
                                                              rangeZoom.Min, False)
                        rangeResult.Max = renderer.GetCarSysY(bounds, DirectCast(ocha, ICarSystem).RangeY, _
                                                              rangeZoom.Max, False)
                End Select


                ' Wenn die Achse umgekehrt ist
                Select Case axis
                    Case Axis.x
                        ' X is reversed when Diff is negative and Y when it is positive, so the
                        ' two axes always end up in opposite orientation whatever the renderer
                        ' returns.
                        If rangeResult.Diff < 0 Then rangeResult.Reverse()
                    Case Axis.y
                        If rangeResult.Diff > 0 Then rangeResult.Reverse()
                End Select


                ' RangeZoom setzen
                Select Case axis
                    Case Axis.x
                        ' Skipping equal ranges avoids setting a channel again to the value it
                        ' already holds.
                        If Not rangeResult = DirectCast(ocha, IZoomControl).RangeXzoom Then
                            DirectCast(ocha, IZoomControl).SetRangeXzoom(rangeResult)
                        End If
                    Case Axis.y
                        If Not rangeResult = DirectCast(ocha, IZoomControl).RangeYzoom Then
                            DirectCast(ocha, IZoomControl).SetRangeYzoom(rangeResult)
                        End If
                End Select
            Next


            renderer = Nothing
            rangeResult = Nothing


            ' Widths are rounded to Integer before comparing with the width before the change on the
            ' same axis, so changes under one unit count as a move. Exactly one of ZoomIn, ZoomOut or ZoomMoved
            ' fires, followed by ZoomRangeChanged.
            Dim rangeZoomX As Integer
            Dim rangeZoomY As Integer
            ' rangeZoomX holds the new width and rangeZoomY the stored previous width of whichever
            ' axis is being synced. The stored value is then replaced, so the next change compares
            ' against this one. Example: a previous width of 4000 and a new width of 2500 raise
            ' ZoomIn.
            rangeZoomX = Math.Abs(rangeZoom.Diff)
            rangeZoomY = If(axis = Axis.x, _zoomDiffBeforeX, _zoomDiffBeforeY)
            If axis = Axis.x Then _zoomDiffBeforeX = rangeZoomX Else _zoomDiffBeforeY = rangeZoomX

            Dim zoomIn As Boolean = (rangeZoomX < rangeZoomY)
            Dim zoomOut As Boolean = (rangeZoomX > rangeZoomY)
            Dim zoomMove As Boolean = (rangeZoomX = rangeZoomY)

            ' Alle Controls die einen Zoom - Bereich haben muessen neu
            ' gezeichnet werden. Bsp: OSI-Channels
            e = New AxisEventArgs(Me, axis)
            If zoomIn Then
                Me.OnZoomIn(e)
            End If
            If zoomOut Then
                Me.OnZoomOut(e)
            End If
            If zoomMove Then
                Me.OnZoomMoved(e)
            End If

            Me.OnZoomRangeChanged(e)
            e = Nothing
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The coordinate box in which this control's zoom ranges are expressed. Its width is this
    ''' control's RangeX.Max and its height is RangeY.Min. The values are read through ICarSystem
    ''' because the RangeX and RangeY overrides below are hidden.
    ''' </summary>
    Protected Overridable ReadOnly Property RangeBounds() As Rectangle
        Get
            Return New Rectangle(0, _
                                 0, _
                                 DirectCast(Me, ICarSystem).RangeX.Max, _
                                 DirectCast(Me, ICarSystem).RangeY.Min)
        End Get
    End Property

    ''' <summary>
    ''' Refuses when the CarSysBounds are 10 pixels or smaller in either dimension. Otherwise it
    ''' sets the pixel range of the axis from the bounds size scaled by 10000. When the axis is
    ''' zoomed, it re-derives the zoom from the channel with the widest range and applies it through
    ''' SetRangeXzoom or SetRangeYzoom, which also syncs every channel.
    ''' </summary>
    Private Function sync__osiControl_RangePixel(ByVal axis As Axis) As Boolean
        If Me.OsiChannels Is Nothing Then Return False

        Dim dimension As Rectangle = Me.CarSysBounds
        If dimension.Width <= 10 Then Return False
        If dimension.Height <= 10 Then Return False

        Dim isZomed As Boolean
        Dim refChannel As IOsiChannel = Nothing
        Dim rangeZoom As RangeF
        ' With no channels isZomed stays False, so only the pixel range is set and the result is
        ' True.
        If Me.OsiChannels.Count > 0 Then
            Select Case axis
                Case Axis.x
                    isZomed = Me.RangeXzoomed

                    refChannel = Me.FindRangeXwidestChannel
                    ' A missing widest channel jumps past the zoom lookup, but the pixel range is
                    ' still set. If the axis is zoomed, the Nothing check further down then
                    ' returns False.
                    If refChannel Is Nothing Then GoTo Tag_sync__osiControl_RangePixel_addHandler
                    rangeZoom = DirectCast(refChannel, IZoomControl).RangeXzoom
                Case Axis.y
                    isZomed = Me.RangeYzoomed

                    refChannel = Me.FindRangeYwidestChannel
                    If refChannel IsNot Nothing Then
                        rangeZoom = DirectCast(refChannel, IZoomControl).RangeYzoom
                    End If
            End Select
        End If

Tag_sync__osiControl_RangePixel_addHandler:
        Select Case axis
            Case Axis.x
                ' der Rangebereich des OsiControl in Pixel
                ' Da die die RangeWerte in Form/LayoutConfigs zugriff haben muessen
                ' werden die Ranges nicht in CarSysBounds sondern hier gespeichert
                Me.SetRangeXpixel(New RangeF(0, dimension.Width) * 10000)
            Case Axis.y
                Me.SetRangeYpixel(New RangeF(0, dimension.Height) * 10000)
        End Select


        If isZomed Then
            If refChannel Is Nothing Then Return False

            Dim renderer As CarSystemRenderer = DirectCast(DirectCast(refChannel, ICarSystem).Renderer, CarSystemRenderer)

            Dim bounds As Rectangle = Me.CarSysBounds
            Dim rangePixel As RangeF

            ' Koordinaten umrechnen
            Select Case axis
                Case Axis.x
                    ' Converts the reference channel's zoom values to positions inside
                    ' CarSysBounds, the reverse of the GetCarSysX and GetCarSysY conversion used
                    ' when syncing channels.
                    rangePixel.Min = renderer.GetPositionX(bounds, DirectCast(refChannel, ICarSystem).RangeX, rangeZoom.Min)
                    rangePixel.Max = renderer.GetPositionX(bounds, DirectCast(refChannel, ICarSystem).RangeX, rangeZoom.Max)
                Case Axis.y
                    rangePixel.Min = renderer.GetPositionY(bounds, DirectCast(refChannel, ICarSystem).RangeY, rangeZoom.Min)
                    rangePixel.Max = renderer.GetPositionY(bounds, DirectCast(refChannel, ICarSystem).RangeY, rangeZoom.Max)
            End Select
            rangePixel *= 10000

            ' den neuen zoomRange Bereich setzen
            Select Case axis
                Case Axis.x
                    Me.SetRangeXzoom(rangePixel)
                Case Axis.y
                    Me.SetRangeYzoom(rangePixel)
            End Select
        End If

        refChannel = Nothing
        Return True
    End Function

#End Region

    ''' <summary>
    ''' DirectCast throws if the Left collection is not an OsiChannelPointCollection. The Right
    ''' property below behaves the same way.
    ''' </summary>
    <Browsable(True)> _
    Public ReadOnly Property OsiChannels_Left() As OsiChannelPointCollection

        Get
            Return DirectCast(Me.OsiChannels(UniqueState.Left), OsiChannelPointCollection)
        End Get
    End Property

    <Browsable(True)> _
    Public ReadOnly Property OsiChannels_Right() As OsiChannelPointCollection

        Get
            Return DirectCast(Me.OsiChannels(UniqueState.Right), OsiChannelPointCollection)
        End Get
    End Property


    ''' <summary>
    ''' Hidden from the property grid. The value is cast to IOsiSameScaling, and the cast throws for
    ''' any other type. The Right property below works the same way.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property SameScalingChannel_Left() As IOsiSameScaling
        Get
            Return DirectCast(Me.SameScalingChannel(UniqueState.Left), IOsiSameScaling)
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property SameScalingChannel_Right() As IOsiSameScaling
        Get
            Return DirectCast(Me.SameScalingChannel(UniqueState.Right), IOsiSameScaling)
        End Get
    End Property

    ''' <summary>
    ''' When called off the UI thread, this re-runs itself through Invoke and returns. Exceptions
    ''' raised during the Invoke are passed to Basics.HandleException and not rethrown. On the UI
    ''' thread it applies the tab page settings of OpenData, and does nothing when OpenData is
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub SetStateTabpage()
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New Threading.ThreadStart(AddressOf Me.SetStateTabpage))
                Return
            Catch ex As Exception
                Basics.HandleException(Me, ex)
                Return
            End Try
        End If

        Dim osiData As OsiOpenData = Me.OpenData
        If osiData Is Nothing Then Return

        Me.SetStateTabpage(osiData.TabpageSettings, False)
        osiData = Nothing
    End Sub

    ''' <summary>
    ''' Does nothing without a TabPage. _set_tabPageSetting_isTempo is True only while this call
    ''' runs; the Finally resets it on the early return and on exceptions. Nothing settings reset
    ''' the tab: the close button is shown and the text, tooltip and image are cleared.
    ''' </summary>
    Public Overrides Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, Optional ByVal isTempo As Boolean = False)
        If Me.TabPage Is Nothing Then Return

        Try
            Me._set_tabPageSetting_isTempo = isTempo

            If tabpageSettings Is Nothing Then
                DirectCast(Me.TabPage, ITabpageData).CloseBtnVisible = True
                DirectCast(Me.TabPage, ITabpageData).Text = String.Empty
                DirectCast(Me.TabPage, ITabpageData).ToolTipText = String.Empty
                DirectCast(Me.TabPage, ITabpageData).Image = Nothing

                Return
            End If

            With tabpageSettings
                ' An empty TextEndColor keeps whatever end color the tab already has, while every
                ' other value is always copied.
                If .TextEndColor <> Color.Empty Then
                    DirectCast(Me.TabPage, ITabpageData).TextEndColor = .TextEndColor
                End If
                DirectCast(Me.TabPage, ITabpageData).CloseBtnVisible = .CloseBtnVisible
                DirectCast(Me.TabPage, ITabpageData).Text = .Text
                DirectCast(Me.TabPage, ITabpageData).ToolTipText = .ToolTipText
                DirectCast(Me.TabPage, ITabpageData).Image = .Image
            End With
        Finally
            Me._set_tabPageSetting_isTempo = False
        End Try
    End Sub

    ''' <summary>
    ''' These overrides only forward to the base class. DebuggerNonUserCode makes the debugger step
    ''' over their getters; the same holds for the overrides that follow.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXtext As String
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXtext
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXtextAlign As System.Drawing.ContentAlignment
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXtextAlign
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXticksOption As ScalingTickOption
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXticksOption
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXgridCount As Integer
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXgridCount
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXreversed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXreversed
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXunit As String
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXunit
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXzoomMinDif As Integer
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXzoomMinDif
        End Get
    End Property
    Public Overrides ReadOnly Property RangeXgridUserStep As Double
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the designer, property grid and IntelliSense, and marked obsolete as an error,
    ''' yet the getter still returns the base value. RangeX and the Y counterparts below carry the
    ''' same attributes.
    ''' </summary>
    <Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeXstartDate As Date
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXstartDate
        End Get
    End Property
    ''' <summary>
    ''' This class reads its own X range through ICarSystem, as RangeBounds does, rather than
    ''' through this hidden override.
    ''' </summary>
    <Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeX As RangeF
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeX
        End Get
    End Property

    ''' <summary>
    ''' The current X zoom, compared in SetRangeXzoom and converted for each channel in
    ''' sync_channels_RangeZoom_X.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXzoom As RangeF
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeXzoom
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYtext As String
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYtext
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYtextAlign As System.Drawing.ContentAlignment
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYtextAlign
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYticksOption As Enums.ScalingTickOption
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYticksOption
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYgridCount As Integer
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYgridCount
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYreversed As Boolean
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYreversed
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYunit As String
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYunit
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYzoomMinDif As Integer
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYzoomMinDif
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYgridUserStep As Double
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYgridUserStep
        End Get
    End Property
    <Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeYstartDate As Date
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYstartDate
        End Get
    End Property
    <Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Obsolete("Accessing this property is invalid", True)> _
    Public Overrides ReadOnly Property RangeY As RangeF
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeY
        End Get
    End Property

    ''' <summary>
    ''' The current Y zoom, used the same way by SetRangeYzoom and sync_channels_RangeZoom_Y.
    ''' </summary>
    Public Overrides ReadOnly Property RangeYzoom As RangeF
        <DebuggerNonUserCode()> _
        Get
            Return MyBase.RangeYzoom
        End Get
    End Property

#End Region

End Class

End Namespace
