' Subscribes this control to events from each of its channel controls and keeps every channel's X
' and Y zoom in step with the control's own zoom. SetRangeXzoom and SetRangeYzoom check a
' requested zoom and store it through the base class. sync_channels_RangeZoom then converts it
' through each channel's CarSystemRenderer into that channel's coordinates and raises zoom in,
' zoom out or moved, followed by ZoomRangeChanged. On resize, sync__osiControl_RangePixel resets
' the pixel ranges to the drawing bounds times 10000 and re-applies a zoomed axis at the new
' scale. The remaining members pass through to the base class or copy tab page settings, switching
' to the UI thread when needed.
Option Strict On
Option Explicit On

Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.MODELs
Imports System.ComponentModel
Imports System.Threading

Partial Public Class DaldatorOsiControl
    Inherits DaldatorZoomControl
    Implements IOsiControl
    Implements ICsharpOsiControl
    Implements IFotGraphControl
    ''' <summary>
    ''' True only while SetStateTabpage(settings, isTempo) runs; the Finally there resets it to
    ''' False, even on an early Return or an exception.
    ''' </summary>
    Private _set_tabPageSetting_isTempo As Boolean

#Region "ChannelHandler"
    ''' <summary>
    ''' Subscribes every channel in OsiChannels. AddChannelHandlers removes before it adds, so
    ''' calling this again does not double-subscribe.
    ''' </summary>
    Public Sub AddChannelsHandlers() Implements INTERFACEs.IOsiControl.AddChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels
            AddChannelHandlers(channel)
        Next
    End Sub

    ''' <summary>
    ''' Detaches only the channels in the OsiChannels(unique) subset. The _Sampled and _ShiftChanged
    ''' pair is left alone here, because removeChannelHandlers_sampled_shift manages it separately.
    ''' </summary>
    Public Sub RemoveChannelsHandlers(ByVal unique As UniqueState) Implements INTERFACEs.IOsiControl.RemoveChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels(unique)
            RemoveChannelHandlers(channel)
        Next
    End Sub

    ''' <summary>
    ''' Same as the parameterless overload, limited to the channels in the OsiChannels(unique)
    ''' subset.
    ''' </summary>
    Public Sub AddChannelsHandlers(ByVal unique As UniqueState) Implements INTERFACEs.IOsiControl.AddChannelsHandlers
        For Each channel As IOsiChannel In OsiChannels(unique)
            AddChannelHandlers(channel)
        Next
    End Sub

    ''' <summary>
    ''' The initial RemoveChannelHandlers call keeps each handler attached at most once, because
    ''' RemoveHandler for a delegate that is not attached does nothing. The DirectCast calls require
    ''' the channel to also be an ICarSystemControl and a Control; any other channel throws
    ''' InvalidCastException here.
    ''' </summary>
    Public Sub AddChannelHandlers(ByVal channel As IOsiChannel) Implements IOsiControl.AddChannelHandlers
        RemoveChannelHandlers(channel)
        AddHandler DirectCast(channel, ICarSystemControl)._EWindowsMessageCreated, AddressOf Me__EWindowsMessageCreated
        AddHandler DirectCast(channel, Control).MouseDoubleClick, AddressOf Me.OsiChannel__MouseDoubleClick
        AddHandler channel._DrawChannelBegin, AddressOf OnChannelDrawChannelBegin
        AddHandler channel._DrawChannelEnd, AddressOf OnChannelDrawChannelEnd

        ' Range, unique, visibility, pen and marker changes are all routed to this control so it
        ' can react to any channel changing.
        AddHandler channel._RangeXcountedChanged, AddressOf OnChannelRangeXcountedChanged
        AddHandler channel._RangeXsteppedChanged, AddressOf OnChannelRangeXsteppedChanged
        AddHandler channel._RangeTotalChanged, AddressOf OnChannelRangeTotalChanged
        AddHandler channel._RangeYoverridedChanged, AddressOf OnChannelRangeYoverridedChanged
        AddHandler channel._UniqueChanged, AddressOf Me.OnChannelUniqueChanged
        AddHandler DirectCast(channel, ICarSystemControl)._RangeTextChanged, AddressOf OnChannelRangeTextChanged
        AddHandler DirectCast(channel, Control).VisibleChanged, AddressOf OnChannelVisibleChanged
        AddHandler channel._PenChanged, AddressOf OnChannelPenChanged
        AddHandler channel._PenColorChanged, AddressOf OnChannelPenColorChanged
        AddHandler channel._PointMarkedChanged, AddressOf OnChannelPointMarkedChanged
        AddHandler DirectCast(channel, ICarSystemControl)._RangeUnitChanged, AddressOf OnChannelRangeUnitChanged
    End Sub

    ''' <summary>
    ''' Uses the same remove-then-add pattern for the sample and shift events. This pair is kept
    ''' apart from AddChannelHandlers so it can be switched on and off on its own. A Nothing channel
    ''' is ignored.
    ''' </summary>
    Private Sub addChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel Is Nothing Then
            Return
        End If
        removeChannelHandlers_sampled_shift(channel)
        AddHandler channel._Sampled, AddressOf OnChannelSampled
        AddHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
    End Sub

    Private Sub removeChannelHandlers_sampled_shift(ByVal channel As IOsiChannel)
        If channel Is Nothing Then
            Return
        End If
        RemoveHandler channel._Sampled, AddressOf OnChannelSampled
        RemoveHandler channel._ShiftChanged, AddressOf OnChannelShiftChanged
    End Sub

    ''' <summary>
    ''' Must match AddChannelHandlers event for event. Any subscription left out here stays live
    ''' after removal, and the channel keeps calling into this control.
    ''' </summary>
    Public Sub RemoveChannelHandlers(ByVal channel As IOsiChannel) Implements IOsiControl.RemoveChannelHandlers
        RemoveHandler DirectCast(channel, ICarSystemControl)._EWindowsMessageCreated, AddressOf Me__EWindowsMessageCreated
        RemoveHandler DirectCast(channel, Control).MouseDoubleClick, AddressOf Me.OsiChannel__MouseDoubleClick
        RemoveHandler channel._DrawChannelBegin, AddressOf OnChannelDrawChannelBegin
        RemoveHandler channel._DrawChannelEnd, AddressOf OnChannelDrawChannelEnd

        RemoveHandler channel._RangeXcountedChanged, AddressOf OnChannelRangeXcountedChanged
        RemoveHandler channel._RangeXsteppedChanged, AddressOf OnChannelRangeXsteppedChanged
        RemoveHandler channel._RangeTotalChanged, AddressOf OnChannelRangeTotalChanged
        RemoveHandler channel._RangeYoverridedChanged, AddressOf OnChannelRangeYoverridedChanged
        RemoveHandler channel._UniqueChanged, AddressOf Me.OnChannelUniqueChanged
        RemoveHandler DirectCast(channel, ICarSystemControl)._RangeTextChanged, AddressOf OnChannelRangeTextChanged
        RemoveHandler DirectCast(channel, Control).VisibleChanged, AddressOf OnChannelVisibleChanged
        RemoveHandler channel._PenChanged, AddressOf OnChannelPenChanged
        RemoveHandler channel._PenColorChanged, AddressOf OnChannelPenColorChanged
        RemoveHandler channel._PointMarkedChanged, AddressOf OnChannelPointMarkedChanged
        RemoveHandler DirectCast(channel, ICarSystemControl)._RangeUnitChanged, AddressOf OnChannelRangeUnitChanged

    End Sub

    ''' <summary>
    ''' Re-raises a channel's double-click as this control's own. The CType holds because the
    ''' handler is attached to Control.MouseDoubleClick, whose arguments are MouseEventArgs.
    ''' </summary>
    Protected Overridable Sub OsiChannel__MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        OnMouseDoubleClick(CType(e, MouseEventArgs))
    End Sub


#Region "Zoom Range"

    ' Zoom width per axis before the latest change, used to tell zoom in, zoom out and moved apart.
    Private _zoomDiffBeforeX As Integer
    Private _zoomDiffBeforeY As Integer

    ''' <summary>
    ''' Rejects a request that equals the current zoom (unless _forceNextSetXXX is set), has zero
    ''' width, or has a negative end. ccSetRangeXzoom_value may then widen it to the first unique
    ''' channel's minimum zoom width. The old width goes into _zoomDiffBeforeX so the sync step can
    ''' classify the change.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Function SetRangeXzoom(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean
        If value = DirectCast(Me, IZoomControl).RangeXzoom AndAlso Me._forceNextSetXXX = False Then
            Return False
        End If
        If value.Diff = 0 Then
            Return False
        End If
        If (value.Min < 0) OrElse (value.Max < 0) Then
            Return False
        End If
        If Not ccSetRangeXzoom_value(value) Then
            Return False
        End If
        Dim previous As RangeF = RangeXzoom
        ' CInt rounds the width to a whole number, and the sync step compares it as one.
        _zoomDiffBeforeX = CInt(Math.Abs(previous.Diff))
        MyBase.SetRangeXzoom(value)

        ' The value is read back because the base class may have stored something other than what
        ' was passed. If the stored result has a negative end, the previous zoom is restored and
        ' the channels are not synced.
        value = RangeXzoom
        If (value.Min < 0) OrElse (value.Max < 0) Then
            Return MyBase.SetRangeXzoom(previous)
        End If
        Return sync_channels_RangeZoom_X()
    End Function

    ''' <summary>
    ''' Returns True and leaves value unchanged while the control is not open. Otherwise it maps the
    ''' request into the first unique channel's X coordinates. If the mapped width is below that
    ''' channel's RangeXzoomMinDif, it grows the request in pixel space and shifts it back inside
    ''' RangeBounds. The (0) index needs at least one unique channel. The result goes back through
    ''' ByRef value.
    ''' </summary>
    Private Function ccSetRangeXzoom_value(ByRef value As RangeF) As Boolean
        If Not IsOpen Then
            Return True
        End If
        Dim ch1st As IOsiChannel
        Try
            Dim newValue As RangeF = value
            ' Works on an ascending copy so the growth arithmetic can assume Min below Max. The
            ' caller's orientation is restored before value is written back.
            If newValue.Diff < 0 Then newValue.Reverse()

            Dim binds As Rectangle = RangeBounds
            ch1st = OsiChannels(UniqueState.Unique)(0)
            Dim csys1st As CarSystemRenderer = DirectCast(ch1st.Renderer, CarSystemRenderer)
            Dim c1stRangeX As RangeF = ch1st.RangeX
            Dim c1stDeltaMin As Integer = ch1st.RangeXzoomMinDif
            Dim st As New RangeF(csys1st.GetCarSysX(binds, c1stRangeX, CInt(newValue.Min), False), csys1st.GetCarSysX(binds, c1stRangeX, CInt(newValue.Max), False))

            ' If the channel's whole X range is narrower than the minimum zoom width, no zoom can
            ' satisfy it, so the request is refused.
            If c1stRangeX.Diff < c1stDeltaMin Then
                Return False
            End If
            If Math.Abs(st.Diff) < c1stDeltaMin Then
                Dim newMax As Double
                Dim newMin As Double

                ' The pixel position of a point c1stDeltaMin past the range start gives the number
                ' of pixels to add. For example, positionEnd 7 gives addMax 1 and addMin 3, so
                ' newMin = Min - 3 and newMax = Max + 4. The width grows by 7, with the odd pixel
                ' on the Max side.
                Dim positionEnd As Integer = CInt(csys1st.GetPositionX(binds, c1stRangeX, c1stRangeX.Min + c1stDeltaMin))
                Dim addMax As Integer = positionEnd Mod 2
                Dim addMin As Integer = (positionEnd - addMax) \ 2
                newMin = newValue.Min - addMin
                newMax = newValue.Max + addMin + addMax
                Dim boundsStep As New RangeF(newMin, newMax)
                Dim bindWidth As New RangeF(CDbl(binds.Left), CDbl(binds.Right))
                If bindWidth.Contains(boundsStep) Then
                    'nothing exceeded
                ElseIf bindWidth.MaxExceeded(boundsStep.Max) Then
                    Dim exceed As Integer = CInt(boundsStep.Max - bindWidth.Max)
                    boundsStep.Min -= exceed
                    boundsStep.Max = bindWidth.Max
                ElseIf bindWidth.MinExceeded(boundsStep.Min) Then
                    Dim exceed As Integer = CInt(bindWidth.Min - boundsStep.Min)
                    boundsStep.Min = bindWidth.Min
                    boundsStep.Max += exceed
                Else
                    ' Any other outcome from Contains, MaxExceeded and MinExceeded makes the whole
                    ' request fail.
                    Return False
                End If
                newValue = boundsStep
                ' A descending request from the caller is handed back descending.
                If value.Diff < 0 Then newValue.Reverse()
                value = newValue

            End If
            Return True
        Finally
            ch1st = Nothing
        End Try
    End Function

    ''' <summary>
    ''' X zoom is offered only when there is at least one channel and the base class also allows it.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXzoomEnabled() As Boolean Implements INTERFACEs.IOsiControl.RangeXzoomEnabled
        Get
            If (OsiChannels Is Nothing) OrElse (OsiChannels.Count <= 0) OrElse (Not MyBase.RangeXzoomEnabled) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomed() As Boolean Implements INTERFACEs.IOsiControl.RangeXzoomed
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXzoomed
        End Get
    End Property

    ''' <summary>
    ''' Same checks and rollback as SetRangeXzoom, but there is no minimum-width widening for Y. The
    ''' old width goes into _zoomDiffBeforeY.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Function SetRangeYzoom(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean
        If value = DirectCast(Me, IZoomControl).RangeYzoom AndAlso Me._forceNextSetXXX = False Then
            Return False
        End If
        If value.Diff = 0 Then
            Return False
        End If

        If (value.Min < 0) OrElse (value.Max < 0) Then
            Return False
        End If
        Dim previous As RangeF = RangeYzoom
        _zoomDiffBeforeY = CInt(Math.Abs(previous.Diff))
        MyBase.SetRangeYzoom(value)

        value = RangeYzoom
        If (value.Min < 0) OrElse (value.Max < 0) Then
            Return MyBase.SetRangeYzoom(previous)
        End If
        Return sync_channels_RangeZoom_Y()
    End Function

    Public Overrides ReadOnly Property RangeYzoomEnabled() As Boolean Implements INTERFACEs.IOsiControl.RangeYzoomEnabled
        Get
            If (OsiChannels Is Nothing) OrElse (OsiChannels.Count <= 0) OrElse (Not MyBase.RangeYzoomEnabled) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYzoomed() As Boolean Implements INTERFACEs.IOsiControl.RangeYzoomed
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYzoomed
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Any size change rescales the pixel ranges and, when zoomed, re-applies the zoom at the new
    ''' size.
    ''' </summary>
    Private Sub DaldatorOsiControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        sync__osiControl_RangePixel()
    End Sub
    ''' <summary>
    ''' Gives every channel the same padding as the control, after the base class applies it, so the
    ''' channels' plot areas line up with the control's. Returns early if the channel collection
    ''' does not exist yet.
    ''' </summary>
    Public Overrides Sub SetCarSysPadding(ByVal value As Padding)
        MyBase.SetCarSysPadding(value)
        If OsiChannels Is Nothing Then
            Return
        End If
        For Each channel As IOsiChannel In OsiChannels
            channel.SetCarSysPadding(value)
        Next
    End Sub

    ''' <summary>
    ''' Exposes the base implementation through IOsiControl without changing it.
    ''' </summary>
    Public Overrides Function SetZoomEnabled(ByVal value As Boolean) As Boolean Implements INTERFACEs.IOsiControl.SetZoomEnabled
        Return MyBase.SetZoomEnabled(value)
    End Function

    ''' <summary>
    ''' Both axes are evaluated before the test, so Y is processed even when X already reports a
    ''' change. Each axis returns True whenever it passes its size checks, so the combined Both
    ''' event follows any such pass.
    ''' </summary>
    Private Sub sync__osiControl_RangePixel()
        Dim xChanged As Boolean = sync__osiControl_RangePixel(Axis.X)
        Dim yChanged As Boolean = sync__osiControl_RangePixel(Axis.Y)
        If xChanged OrElse yChanged Then
            OnZoomRangeChanged(New AxisEventArgs(Me, Axis.Both))
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Pass-through of the base value, hidden from the designer and from IntelliSense.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Overrides ReadOnly Property Zoomed() As Boolean Implements INTERFACEs.IOsiControl.Zoomed
        <DebuggerNonUserCode()> Get
            Return MyBase.Zoomed
        End Get
    End Property
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Overrides ReadOnly Property ZoomEnabled() As Boolean Implements INTERFACEs.IOsiControl.ZoomEnabled
        <DebuggerNonUserCode()> Get
            Return MyBase.ZoomEnabled
        End Get
    End Property

    ''' <summary>
    ''' Pushes the current X zoom and then the Y zoom to the channels. Each call raises its own zoom
    ''' events.
    ''' </summary>
    Private Sub setState_channels_RangeZoom_XY(ByVal e As ControlEventArgs)
        sync_channels_RangeZoom_X()
        sync_channels_RangeZoom_Y()
    End Sub

    Private Function sync_channels_RangeZoom_X() As Boolean
        Return sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeXzoom, Axis.X)
    End Function

    Private Function sync_channels_RangeZoom_Y() As Boolean
        Return sync_channels_RangeZoom(DirectCast(Me, IZoomControl).RangeYzoom, Axis.Y)
    End Function

    ''' <summary>
    ''' Runs over AllOsiChannels. For each channel it converts the zoom ends from this control's
    ''' RangeBounds space into that channel's coordinates with the channel's own renderer, and sets
    ''' the channel zoom only if the value differs. Exceptions are reported through
    ''' Basics.HandleException, and True is still returned. False comes only when no channel
    ''' collection exists.
    ''' </summary>
    Private Function sync_channels_RangeZoom(ByVal rangeZoom As RangeF, ByVal axis As Axis) As Boolean
        If OsiChannels Is Nothing Then
            Return False
        End If
        Try

            For Each channel As IOsiChannel In AllOsiChannels
                Dim csys As CarSystemRenderer = DirectCast(channel.Renderer, CarSystemRenderer)
                ' RangeBounds is the same for every channel; it is only read inside the loop.
                Dim binds As Rectangle = RangeBounds
                Dim newRangeZoom As RangeF
                Select Case axis
                    Case Core.Enums.Axis.X
                        newRangeZoom.Min = csys.GetCarSysX(binds, channel.RangeX, CInt(rangeZoom.Min), False)
                        newRangeZoom.Max = csys.GetCarSysX(binds, channel.RangeX, CInt(rangeZoom.Max), False)

                    Case Core.Enums.Axis.Y
                        newRangeZoom.Min = csys.GetCarSysY(binds, channel.RangeY, CInt(rangeZoom.Min), False)
                        newRangeZoom.Max = csys.GetCarSysY(binds, channel.RangeY, CInt(rangeZoom.Max), False)
                End Select
                ' X ends are swapped when Diff is negative and Y ends when Diff is positive, so
                ' the two axes are stored with opposite orientation.
                Select Case axis
                    Case Core.Enums.Axis.X
                        If newRangeZoom.Diff < 0 Then newRangeZoom.Reverse()
                    Case Core.Enums.Axis.Y
                        If newRangeZoom.Diff > 0 Then newRangeZoom.Reverse()
                End Select
                Select Case axis
                    Case Core.Enums.Axis.X
                        If newRangeZoom <> channel.RangeXzoom Then
                            channel.SetRangeXzoom(newRangeZoom)
                        End If
                    Case Core.Enums.Axis.Y
                        If newRangeZoom <> channel.RangeYzoom Then
                            channel.SetRangeYzoom(newRangeZoom)
                        End If
                End Select
            Next
            ' Widths are compared as whole numbers after CInt against the width before the change on the same axis.
            ' Exactly one of zoom in, zoom out or moved is raised, and ZoomRangeChanged always
            ' follows.
            Dim newDiff As Integer = CInt(Math.Abs(rangeZoom.Diff))
            ' Example: a width of 500 before and 250 now raises zoom in; 250 to 500 raises zoom
            ' out; panning 100..600 to 200..700 keeps 500 and raises moved.
            Dim currDiff As Integer = If(axis = Core.Enums.Axis.X, _zoomDiffBeforeX, _zoomDiffBeforeY)
            ' The baseline is updated before any event is raised, so a handler that sets the zoom
            ' again compares against the new width.
            If axis = Core.Enums.Axis.X Then _zoomDiffBeforeX = newDiff Else _zoomDiffBeforeY = newDiff
            Dim isZoomIn As Boolean = newDiff < currDiff
            Dim isZoomOut As Boolean = newDiff > currDiff
            Dim isZoomMoved As Boolean = newDiff = currDiff
            Dim e As New AxisEventArgs(Me, axis)
            If isZoomIn Then
                OnZoomIn(e)
            End If
            If isZoomOut Then
                OnZoomOut(e)
            End If
            If isZoomMoved Then
                OnZoomMoved(e)
            End If
            OnZoomRangeChanged(e)
            e = Nothing
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The coordinate space that zoom values live in: it starts at the origin, with this control's
    ''' RangeX.Max as width and RangeY.Min as height.
    ''' </summary>
    Protected Overridable Overloads ReadOnly Property RangeBounds() As Rectangle Implements INTERFACEs.IOsiControl.RangeBounds
        Get
            Return New Rectangle(0, 0, CInt(DirectCast(Me, ICarSystem).RangeX.Max), CInt(DirectCast(Me, ICarSystem).RangeY.Min))
        End Get
    End Property

    ''' <summary>
    ''' Skips bounds of 10 pixels or less on either side. Before the pixel range is reset, it reads
    ''' the widest channel's current zoom in channel coordinates. Afterwards it converts that zoom
    ''' back to positions in the new CarSysBounds, scales by 10000 and re-applies it, so the visible
    ''' data window survives the resize.
    ''' </summary>
    Private Function sync__osiControl_RangePixel(ByVal axis As Axis) As Boolean
        If OsiChannels Is Nothing Then
            Return False
        End If
        Dim cSysBounds As Rectangle = CarSysBounds
        If cSysBounds.Width <= 10 Then
            Return False
        End If
        If cSysBounds.Height <= 10 Then
            Return False
        End If
        Dim yChannel As IOsiChannel = Nothing
        Dim currPixel As RangeF
        Dim isZoomed As Boolean
        If OsiChannels.Count > 0 Then
            Select Case axis
                Case Core.Enums.Axis.X
                    isZoomed = Me.RangeXzoomed
                    ' Captured before SetRangeXpixel changes the scale; reading it afterwards
                    ' would mix old and new pixel sizes.
                    yChannel = Me.FindRangeXwidestChannel
                    If yChannel Is Nothing Then
                        Exit Select
                    End If
                    currPixel = yChannel.RangeXzoom
                Case Core.Enums.Axis.Y
                    isZoomed = Me.RangeYzoomed
                    yChannel = Me.FindRangeYwidestChannel
                    If yChannel IsNot Nothing Then
                        currPixel = yChannel.RangeYzoom
                    End If
                Case Else
            End Select
        End If
        Select Case axis
            Case Core.Enums.Axis.X
                ' The pixel range is the bounds times 10000. For example, a width of 800 becomes
                ' 0..8,000,000.
                Me.SetRangeXpixel(New RangeF(0, CDbl(cSysBounds.Width)) * 10000.0)
            Case Core.Enums.Axis.Y
                Me.SetRangeYpixel(New RangeF(0, CDbl(cSysBounds.Height)) * 10000.0)
        End Select
        ' When the axis is not zoomed, only the pixel range is reset and True is returned. When it
        ' is zoomed but no widest channel is found, False is returned after the pixel range has
        ' already changed.
        If isZoomed Then
            If yChannel Is Nothing Then
                Return False
            End If
            Dim csys As CarSystemRenderer = DirectCast(yChannel.Renderer, CarSystemRenderer)
            Dim binds As Rectangle = CarSysBounds
            Dim newRangeZoom As RangeF
            Select Case axis
                Case Core.Enums.Axis.X
                    newRangeZoom.Min = csys.GetPositionX(binds, yChannel.RangeX, currPixel.Min)
                    newRangeZoom.Max = csys.GetPositionX(binds, yChannel.RangeX, currPixel.Max)
                Case Core.Enums.Axis.Y
                    newRangeZoom.Min = csys.GetPositionY(binds, yChannel.RangeY, currPixel.Min)
                    newRangeZoom.Max = csys.GetPositionY(binds, yChannel.RangeY, currPixel.Max)
            End Select
            ' Applies the same factor of 10000 as the pixel range, so the zoom stays in the same
            ' units.
            newRangeZoom *= 10000.0
            Select Case axis
                Case Core.Enums.Axis.X
                    Me.SetRangeXzoom(newRangeZoom)
                Case Core.Enums.Axis.Y
                    Me.SetRangeYzoom(newRangeZoom)
            End Select
        End If
        yChannel = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The Left collection is the NotUnique subset, and the Right collection below is the Both
    ''' subset. DirectCast throws if the collection is not an OsiChannelPointCollection.
    ''' </summary>
    Public ReadOnly Property OsiChannels_Left() As OsiChannelPointCollection Implements ICsharpOsiControl.OsiChannels_Left
        Get
            Return DirectCast(OsiChannels(UniqueState.NotUnique), OsiChannelPointCollection)
        End Get
    End Property
    Public ReadOnly Property OsiChannels_Right() As OsiChannelPointCollection Implements ICsharpOsiControl.OsiChannels_Right
        Get
            Return DirectCast(OsiChannels(UniqueState.Both), OsiChannelPointCollection)
        End Get
    End Property

    ''' <summary>
    ''' The Left scaling comes from the NotUnique state, and the Right scaling below from the Right
    ''' state.
    ''' </summary>
    ReadOnly Property SameScalingChannel_Left() As IOsiSameScaling Implements ICsharpOsiControl.SameScalingChannel_Left
        Get
            Return DirectCast(SameScalingChannel(UniqueState.NotUnique), IOsiSameScaling)

        End Get
    End Property

    ReadOnly Property SameScalingChannel_Right() As IOsiSameScaling Implements ICsharpOsiControl.SameScalingChannel_Right
        Get
            Return DirectCast(SameScalingChannel(UniqueState.Right), IOsiSameScaling)
        End Get
    End Property

    ''' <summary>
    ''' When called off the UI thread, it runs itself again synchronously through Invoke and
    ''' returns. Errors from that call are reported, not rethrown. Without open data nothing
    ''' changes.
    ''' </summary>
    Public Overrides Sub SetStateTabpage()
        If InvokeRequired Then
            Try
                Invoke(New ThreadStart(AddressOf SetStateTabpage))
            Catch ex As Exception
                Basics.HandleException(Me, ex)
            End Try
            Return
        End If
        Dim currentOpenData As OsiOpenData = Me.OpenData
        If currentOpenData Is Nothing Then
            Return
        End If
        Me.SetStateTabpage(currentOpenData.TabpageSettings, False)
    End Sub

    ''' <summary>
    ''' A Nothing settings object resets the tab: close button visible, empty text and tooltip, no
    ''' image. Otherwise TextEndColor is copied only when it is not Color.Empty, so an empty color
    ''' keeps the tab's current one; the other fields are always copied.
    ''' </summary>
    Public Overrides Sub SetStateTabpage(ByVal tabpageSettings As OsiTabpageSettings, ByVal Optional isTempo As Boolean = False)
        If TabPage Is Nothing Then
            Return
        End If
        Try
            _set_tabPageSetting_isTempo = isTempo
            If tabpageSettings Is Nothing Then
                TabPage.CloseBtnVisible = True
                TabPage.Text = String.Empty
                TabPage.ToolTipText = String.Empty
                TabPage.Image = Nothing
                Return
            End If
            With tabpageSettings
                If .TextEndColor <> Color.Empty Then
                    TabPage.TextEndColor = .TextEndColor
                End If
                TabPage.CloseBtnVisible = .CloseBtnVisible
                TabPage.Text = .Text
                TabPage.ToolTipText = .ToolTipText
                TabPage.Image = .Image
            End With
        Finally
            _set_tabPageSetting_isTempo = False
        End Try
    End Sub

#Region "ImportChartSettings"

    ''' <summary>
    ''' The overrides in this region return the base value unchanged. DebuggerNonUserCode lets the
    ''' debugger step over them.
    ''' </summary>
    Public Overrides ReadOnly Property RangeXtext() As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXtext
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXtextAlign() As ContentAlignment
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXtextAlign
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXticksOption() As DALDATOR.Core.Enums.ScalingTickOption
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXticksOption
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXgridCount() As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXgridCount
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXreversed() As Boolean
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXreversed
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXunit() As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXunit
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoomMinDif() As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXzoomMinDif
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXgridUserStep() As Double
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the designer and the property grid, and Obsolete makes the compiler warn on
    ''' direct use.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides ReadOnly Property RangeXstartDate() As Date
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXstartDate
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), Obsolete("Accessing this property is invalid"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides ReadOnly Property RangeX() As DALDATOR.Core.Structures.RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeX
        End Get
    End Property

    Public Overrides ReadOnly Property RangeXzoom() As DALDATOR.Core.Structures.RangeF
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeXzoom
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYtext() As String
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYtext
        End Get
    End Property
    Public Overrides ReadOnly Property RangeYtextAlign() As ContentAlignment
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYtextAlign
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYticksOption() As DALDATOR.Core.Enums.ScalingTickOption
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYticksOption
        End Get
    End Property

    Public Overrides ReadOnly Property RangeYgridCount() As Integer
        <DebuggerNonUserCode()> Get
            Return MyBase.RangeYgridCount
        End Get
    End Property

#End Region

End Class
