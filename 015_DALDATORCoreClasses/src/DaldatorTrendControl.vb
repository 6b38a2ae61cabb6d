' Draws a trend chart in which each channel keeps its own bitmap, and composes those bitmaps into
' one cached total bitmap that each paint copies to the screen. RefreshSample stores samples per
' channel. Once the last channel of a round is set and the refresh interval has passed, it calls
' Refresh. Refresh runs on the UI thread, decides whether the total bitmap must be rebuilt, lets
' each channel redraw its own image, and then repaints: grids, zoom icon, composed channel images
' and zoom net, in that order. Setting changes and size, visibility or zoom events go through
' InvalidateTrends and the shared _invalidateTotImage flag.
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Statics
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs


Public Class DaldatorTrendControl : Inherits DaldatorOsiControl : Implements ITrendControl
    ''' <summary>
    ''' Composite of all channel images. refreshTotImage rebuilds it only while _invalidateTotImage
    ''' is set, and other paints reuse it as it is. A successful Close deletes it.
    ''' </summary>
    Private _TotalBitmap As Bitmap
    Private _PaintStopwatch As Stopwatch
    ''' <summary>
    ''' Set while Refresh runs on the UI thread. A nested Refresh, and RefreshSample, both skip
    ''' refreshing while it is set.
    ''' </summary>
    Private _IsBusy_Refresh As Boolean

#Region " Declarations "

    Private _ZoomImage As Bitmap = My.Resources.ZoomFrame_16

    ''' <summary>
    ''' Trend-typed collection built from OsiChannels in the constructor; every trend loop in this
    ''' class goes through it.
    ''' </summary>
    Private _TrendCollection As TrendChannelCollection

    ''' <summary>
    ''' True when the total bitmap is out of date. Only refreshTotImage clears it, and only once
    ''' every channel has an image, so the rebuild is retried on later paints until then.
    ''' </summary>
    Private _invalidateTotImage As Boolean

    ''' <summary>
    ''' Earliest time at which RefreshSample may refresh again. It starts at the default Date
    ''' minimum, so the first complete round always refreshes.
    ''' </summary>
    Private _lastRefresh As Date

#End Region

#Region " Constructor/Destructor "

    ' Methods
    Public Sub New()
        MyBase.New()

        Me._TrendCollection = New TrendChannelCollection(Me.OsiChannels)
        _PaintStopwatch = New System.Diagnostics.Stopwatch
    End Sub

    ''' <summary>
    ''' Factory override, so channels created through it are TrendChannel instances.
    ''' </summary>
    Protected Overloads Overrides Function CreateOsiChannel() As IOsiChannel
        Return New TrendChannel
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' IsDisposing stays True while the base disposes, so handleControlEvents ignores size and
        ' visibility events raised during teardown.
        If Me.IsDisposed Then Exit Sub
        IsDisposing = True
        'ZoomImage
        If _ZoomImage IsNot Nothing Then _ZoomImage.Dispose()
        _ZoomImage = Nothing

        'Dispose
        MyBase.Dispose(disposing)
        IsDisposing = False
    End Sub

    Protected Overrides Function HandleException(ByVal sender As Object, _
                                                 ByVal ex As Exception) As Boolean
        Return MyBase.HandleException(sender, ex)
    End Function

    Protected Overrides Sub releaseOsiChannel(ByVal osiChannel As IOsiChannel)

        ' A trend channel is deselected before the base releases it.
        If TypeOf osiChannel Is TrendChannel Then
            Dim trendChan As TrendChannel = CType(osiChannel, TrendChannel)
            trendChan.SetSelected(False)
            trendChan = Nothing
        End If

        MyBase.releaseOsiChannel(osiChannel)

    End Sub

    Protected Sub clearTempPointList()
        For Each trendChan As ITrendChannel In Me.TrendChannels
            If TypeOf trendChan Is TrendChannel Then
                CType(trendChan, TrendChannel).clearTempPointList()
            End If
        Next
    End Sub

#End Region

#Region " Samples "

    ''' <summary>
    ''' Stores one sample, and refreshes only after the sample for the last channel of a round.
    ''' Example: with 3 channels and refreshInterval 500, a call for index 2 at time T refreshes and
    ''' moves _lastRefresh to T+500 ms. Calls for indexes 0 and 1, and any index-2 call before
    ''' T+500, only store their sample.
    ''' </summary>
    Public Overloads Sub RefreshSample(ByVal channelIndex As UInt16, _
                                       ByVal sampleDate As Date, _
                                       ByVal sampleValue As Single, _
                                       ByVal refreshInterval As UInt32) Implements ITrendControl.RefreshSample

        SetSample(channelIndex, sampleDate, sampleValue)

        If channelIndex + 1 <> OsiChannels.Count Then Exit Sub

        If DateTime.Now > _lastRefresh Then
            _lastRefresh = DateTime.Now.AddMilliseconds(refreshInterval)
        Else
            'nop
            Exit Sub
        End If

        ' Skipped while a Refresh is already running; the sample stays stored for a later refresh.
        If _IsBusy_Refresh Then
            'nop
        Else
            Me.Refresh()
        End If

    End Sub

#End Region

#Region " Channels "

    Public ReadOnly Property TrendChannel(ByVal index As UInt16) As ITrendChannel Implements INTERFACEs.ITrendControl.TrendChannel
        <DebuggerNonUserCode()> _
        Get
            If Me.TrendChannels Is Nothing Then Return Nothing
            ' With no channels, Count - 1 is -1, so every index throws; otherwise any index past
            ' the last channel throws.
            If index < 0 OrElse index > (Me.TrendChannels.Count - 1) Then Throw New ArgumentOutOfRangeException("TrendIndex")
            Return CType(Me.TrendChannels.Item(index), ITrendChannel)
        End Get
    End Property

    Public ReadOnly Property TrendChannels() As ITrendChannelCollection Implements ITrendControl.TrendChannels
        <DebuggerNonUserCode()> _
        Get
            Return _TrendCollection
        End Get
    End Property

#End Region

#Region " Methods "

    ' Methods
    Public Overrides Function Close() As Boolean

        ' result stays False if the base Close throws. The cleanup in Finally therefore runs only
        ' after a successful close, and the exception still propagates.
        Dim result As Boolean
        Try
            result = MyBase.Close()
        Finally
            If result Then
                Me.InvalidateTrends()
                'Daten/DateCache löschen
                BitmapEx.Delete(Me._TotalBitmap)
            End If
        End Try
        Return result

    End Function

    Public Overrides Function SetFlagVisible(ByVal [value] As OsiFlagParam) As Boolean
        ' Invalidate Trendcontrol
        Me.InvalidateTrends()
        ' Marks the total bitmap even when InvalidateTrends exits early because no channel holds
        ' points.
        Me._invalidateTotImage = True
        Return MyBase.SetFlagVisible(value)
    End Function

    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Dim currentFont As System.Drawing.Font = MyBase.Font
            ' Only a change of family, style or size invalidates; assigning an equal font keeps
            ' the cached images.
            If currentFont.FontFamily.Name <> value.FontFamily.Name OrElse _
               currentFont.Style <> value.Style OrElse _
               currentFont.Size <> value.Size Then
                Me.InvalidateTrends()
                Me._invalidateTotImage = True
            End If
            currentFont = Nothing
            MyBase.Font = value
        End Set
    End Property

    ''' <summary>
    ''' The target trends are invalidated in Finally, so this runs whether the base copy returns or
    ''' throws.
    ''' </summary>
    Protected Overrides Function CopyHistory(ByVal sourceControl As IOsiControl, _
                                             ByVal targetHistoryControl As IOsiControl, _
                                             ByVal historySource As OsiHistorySource) As IOsiControl
        Try
            Return MyBase.CopyHistory(sourceControl, targetHistoryControl, historySource)
        Finally
            If TypeOf (targetHistoryControl) Is ITrendControl Then
                CType(targetHistoryControl, ITrendControl).InvalidateTrends()
            End If
        End Try
    End Function

    '
    ' ----------------------------------------------------
    '  1. Handle control events
    ' ----------------------------------------------------
    '

    Private Sub DaldatorTrendControl__ZoomRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ZoomRangeChanged
        handleControlEvents("zoom")
    End Sub

    Private Sub DaldatorTrendControl_SizeChanged(ByVal sender As Object, _
                                              ByVal e As System.EventArgs) Handles Me.SizeChanged
        handleControlEvents("size")
    End Sub

    Private Sub DaldatorTrendControl_VisibleChanged(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles Me.VisibleChanged
        handleControlEvents("visible")
    End Sub

    Private _isBusy_handleControlEvents As Boolean

    ''' <summary>
    ''' Shared handler for zoom, size and visibility changes. It ignores events while disposing,
    ''' closing, detached from a parent or hidden, and queues at most one background redraw at a
    ''' time.
    ''' </summary>
    Private Sub handleControlEvents(ByVal eventName As String)

        If Me.IsDisposing Then
            Exit Sub
        End If

        If Me.IsClosing Then Exit Sub

        If Me.Parent Is Nothing Then
            Exit Sub
        End If

        If Me.Visible = False Then
            Exit Sub
        End If

        Dim doInvalidate As Boolean = True

        If Me._invalidateTotImage Then
            doInvalidate = False
        End If

        ' Set here and cleared only in the work item's Finally, so events that arrive while a
        ' redraw is queued or running are dropped.
        If Me._isBusy_handleControlEvents Then
            Exit Sub
        End If

        Me._isBusy_handleControlEvents = True

        ' The work item runs on a pool thread and marshals the invalidation and the drawing back
        ' to the UI thread.
        ThreadPool.QueueUserWorkItem(AddressOf invalidateTrendsAndRefresh, doInvalidate)

    End Sub

    ''' <summary>
    ''' Invalidates all trends and then calls Refresh, which marshals itself to the UI thread.
    ''' </summary>
    Private Sub invalidateTrendsAndRefresh(ByVal doInvalidate As Boolean)
        Try

            If Me.IsDisposed Then
                Exit Sub
            End If

            ' InvalidateTrends deletes the channel images that a paint composes: it runs on the UI
            ' thread too, as Refresh does.
            If Me.InvokeRequired Then
                Me.Invoke(New ThreadStart(AddressOf InvalidateTrends))
            Else
                InvalidateTrends()
            End If
            Me.Refresh()

        Catch ex As Exception
            ' A control disposed while the work item waited is ignored, as in Refresh, and so is one
            ' whose handle its closing form has already destroyed (Invoke needs the handle).
            If Not (TypeOf ex Is ObjectDisposedException OrElse Not Me.IsHandleCreated) Then Basics.HandleException(Me, ex)
        Finally
            ' Cleared even on failure, so later control events can queue a new redraw.
            Me._isBusy_handleControlEvents = False
        End Try

    End Sub

    Private _isBusy_Invalidate As Boolean

    ''' <summary>
    ''' Drops every channel image and marks the total bitmap, but only when at least one channel
    ''' holds points. With no channels or no samples it changes nothing.
    ''' </summary>
    Public Overridable Sub InvalidateTrends() Implements INTERFACEs.ITrendControl.InvalidateTrends

        ' The lock guards only the busy flag: a call made while another is running returns at once
        ' instead of waiting, and leaves the flag to the running call.
        SyncLock Me

            If _isBusy_Invalidate Then
                Exit Sub
            Else
                _isBusy_Invalidate = True
            End If

        End SyncLock

        Try

            If Me.OsiChannels Is Nothing Then Exit Sub
            If Me.OsiChannels.Count = 0 Then Exit Sub


            Dim hasSamples As Boolean = False
            For Each osiChan As ITrendChannel In Me.TrendChannels
                If osiChan.PointCount > 0 Then
                    hasSamples = True
                    Exit For
                End If
            Next
            ' No channel has drawn anything yet, so there are no images to drop.
            If Not hasSamples Then Exit Sub


            For Each osiChan As ITrendChannel In Me.TrendChannels
                osiChan.InvalidateImage()
            Next
            Me._invalidateTotImage = True

        Finally
            _isBusy_Invalidate = False
        End Try
    End Sub
#End Region

#Region " Override for invalidate with refresh "


    Public Overrides Function SetSelectedChannelFocused(ByVal [value] As Boolean) As Boolean
        Dim info As Boolean = MyBase.SetSelectedChannelFocused(value)
        'Redraw
        Me._invalidateTotImage = True
        Return info
    End Function

    Public Overrides Sub SetSameScalingForAllChannelsEnabled(ByVal value As Boolean)
        MyBase.SetSameScalingForAllChannelsEnabled(value)
        Me._invalidateTotImage = True
        Me.InvalidateTrends()
    End Sub


    Public Overrides Sub SetRangeXcounted(ByVal value As Boolean)

        Try
            MyBase.SetRangeXcounted(value)
        Finally
        End Try
        'Redraw
        Me._invalidateTotImage = True
        Me.InvalidateTrends()

    End Sub

    Public Overrides Function SetPointMarked(ByVal value As Boolean) As Boolean
        ' An unchanged value returns False without calling the base or invalidating.
        If value = PointMarked Then Return False
        Dim info As Boolean = MyBase.SetPointMarked(value)
        'Redraw
        Me._invalidateTotImage = True
        Me.InvalidateTrends()
        Return info
    End Function

    Public Overrides Sub SetRangeXstepped(ByVal value As Boolean)
        MyBase.SetRangeXstepped(value)
        'Redraw
        Me._invalidateTotImage = True
        Me.InvalidateTrends()
    End Sub

    Protected Overrides Sub OnSelectedChannelChanged(ByVal e As SelectedChannelChangedEventArgs)
        MyBase.OnSelectedChannelChanged(e)
        Me._invalidateTotImage = True
    End Sub

    ''' <summary>
    ''' This and the other range setters below invalidate only when the base reports a change.
    ''' </summary>
    Public Overrides Function SetRangeXpixel(ByVal value As RangeF) As Boolean
        Return tryInvalidate(MyBase.SetRangeXpixel(value))
    End Function

    Public Overrides Function SetRangeXzoomPixel(ByVal value As RangeF) As Boolean
        Return tryInvalidate(MyBase.SetRangeXzoomPixel(value))
    End Function

    Public Overrides Function SetRangeYpixel(ByVal value As RangeF) As Boolean
        Return tryInvalidate(MyBase.SetRangeYpixel(value))
    End Function

    Public Overrides Function SetRangeYzoomPixel(ByVal value As RangeF) As Boolean
        Return tryInvalidate(MyBase.SetRangeYzoomPixel(value))
    End Function

    Protected Overrides Sub OnChannelPenChanged(ByVal sender As Object, _
                                                ByVal e As OsiChannelEventArgs)
        MyBase.OnChannelPenChanged(sender, e)
        tryInvalidate(True)
    End Sub

    Protected Overrides Sub OnChannelPenColorChanged(ByVal sender As Object, _
                                                     ByVal e As OsiChannelEventArgs)
        MyBase.OnChannelPenColorChanged(sender, e)
        tryInvalidate(True)
    End Sub

    Protected Friend Overrides Function SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean
        Dim result As Boolean = MyBase.SetDrawPoints_MouseMovement(Value)
        ' Images are redrawn only when the base accepts the change and mouse-movement drawing is
        ' being turned off.
        Me.tryInvalidate(result AndAlso Not Value)
        Return result
    End Function

    ''' <summary>
    ''' Passes result through unchanged; True also marks the total bitmap and invalidates all
    ''' trends.
    ''' </summary>
    Private Function tryInvalidate(ByVal result As Boolean) As Boolean
        If result Then
            Me._invalidateTotImage = True
            Me.InvalidateTrends()
            Return True
        End If
        Return False
    End Function

#End Region

#Region " Draw Trends "

    ''' <summary>
    ''' Rebuilds the composite if needed, then copies it unscaled at the control origin. Nothing is
    ''' drawn while no composite exists.
    ''' </summary>
    Public Overridable Sub DrawTrendControlImageArray()
        refreshTotImage()
        If BitmapEx.IsEmptyOrNull(_TotalBitmap) Then Exit Sub
        g.DrawImage(_TotalBitmap, New Point(0, 0))
    End Sub


    Private Sub refreshTotImage()

        If Not _invalidateTotImage Then Exit Sub

        ' If any channel still lacks an image, the flag stays set and composition waits for a
        ' later paint, so a partial composite is not built.
        For Each trendChan As ITrendChannel In Me.TrendChannels
            If trendChan.Image Is Nothing Then Exit Sub
        Next
        _invalidateTotImage = False

        ' The control's drawing methods write to the graphics held in g. g is pointed at the new
        ' bitmap while composing and restored in Finally.
        Dim tmpGraphics As System.Drawing.Graphics = Me.g

        Try
            'delete the image first and than create a new image
            BitmapEx.Delete(_TotalBitmap)

            With Me.CarSysBounds
                _TotalBitmap = Me.CreateTransparentImage(CUShort(.Width), CUShort(.Height))
            End With

            Using newGraphics As Graphics = Graphics.FromImage(_TotalBitmap)

                Me.SetGraphics(newGraphics)

                ' Draw order decides which group lies on top, since the second call draws in
                ' front. Example: a selected channel with Unique None puts the All group behind
                ' and the None group, with focus, in front. No selection, or a selection outside
                ' None, puts None behind.
                Dim selChan As IOsiChannel = Me.SelectedChannel
                If selChan Is Nothing OrElse _
                   selChan.Unique <> UniqueState.None Then
                    'Draw unselected passing points
                    Me.drawTrendControlImageArrayMethod(UniqueState.None, False)
                    'Draw selected passing points (Combined trend group behind active trend draw) 
                    Me.drawTrendControlImageArrayMethod(UniqueState.All, SelectedChannelFocused)
                ElseIf selChan.Unique <> UniqueState.All Then
                    'Draw unselected passing points
                    Me.drawTrendControlImageArrayMethod(UniqueState.All, False)
                    'Draw selected passing points (Combined trend group behind active trend draw) 
                    Me.drawTrendControlImageArrayMethod(UniqueState.None, SelectedChannelFocused)
                End If
                selChan = Nothing

            End Using

        Finally
            Me.SetGraphics(tmpGraphics)
        End Try

    End Sub

    Private Sub drawTrendControlImageArrayMethod(ByVal unique As UniqueState, _
                                                 ByVal focuseSelectedChannel As Boolean)
        Me.drawTrendControlImageArrayMethod(CType(Me.OsiChannels(unique), OsiChannelCollection), _
                                            unique, _
                                            focuseSelectedChannel)
    End Sub

    ''' <summary>
    ''' Splits the group into back images (visible, unselected) and front images (visible,
    ''' selected). When focusing and the group uses same scaling, every channel of the group goes to
    ''' the front, visible or not.
    ''' </summary>
    Private Sub drawTrendControlImageArrayMethod(ByVal channelCollection As OsiChannelCollection, _
                                                 ByVal unique As UniqueState, _
                                                 ByVal focuseSelectedChannel As Boolean)
        Dim channelImages As New List(Of Bitmap)
        Dim selectedChannelImages As New List(Of Bitmap)

        For Each trendChan As ITrendChannel In channelCollection
            If focuseSelectedChannel AndAlso _
               Me.SameScalingSelected(unique) Then
                selectedChannelImages.Add(trendChan.Image)
            ElseIf CType(trendChan, Control).Visible Then
                If trendChan.Selected Then
                    selectedChannelImages.Add(trendChan.Image)
                Else
                    channelImages.Add(trendChan.Image)
                End If
            End If
        Next
        Me.DrawTrendControlImageArray(channelImages.ToArray, selectedChannelImages.ToArray, focuseSelectedChannel)
        channelImages.Clear()
        channelImages = Nothing
        selectedChannelImages = Nothing
    End Sub

    ''' <summary>
    ''' Draws the back images first. When focusing, it dims them with the back colour at alpha 225
    ''' of 255, then draws the front images undimmed on top.
    ''' </summary>
    Protected Overridable Sub DrawTrendControlImageArray(ByVal backImageArray() As Bitmap, _
                                                         ByVal foreImageArray() As Bitmap, _
                                                         ByVal focuseSelectedChannel As Boolean)

        With Me.CarSysBounds
            'Draw backImageArray
            Me.drawImageArray(backImageArray)

            'Focus the selected trend when marked...
            If focuseSelectedChannel Then
                Using sb As New SolidBrush(Color.FromArgb(225, Me.BackColor))
                    g.FillRectangle(sb, Me.CarSysBounds)
                End Using
            End If

            'Draw foreImageArray (Selected Trend) ...
            Me.drawImageArray(foreImageArray)
        End With

    End Sub

    ''' <summary>
    ''' Each non-empty image is stretched to the width and height of CarSysBounds at the origin;
    ''' null or empty entries are skipped.
    ''' </summary>
    Private Sub drawImageArray(ByRef imageArray() As Bitmap)
        If imageArray Is Nothing Then Exit Sub
        Dim img As Bitmap
        With Me.CarSysBounds
            For Each img In imageArray
                If BitmapEx.IsNotEmptyOrNull(img) Then g.DrawImage(img, New Rectangle(0, 0, .Width, .Height))
            Next
        End With
    End Sub

    ''' <summary>
    ''' True when the total bitmap is already marked, or when any channel still has an image redraw
    ''' pending.
    ''' </summary>
    Private ReadOnly Property refreshTotImageRequired() As Boolean
        Get
            If Me.TrendChannels Is Nothing Then Return False

            If _invalidateTotImage Then Return True
            For Each trendChan As ITrendChannel In Me.TrendChannels
                If Not trendChan Is Nothing Then
                    If trendChan.RefreshImageRequired Then Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Paint errors go to HandleException instead of escaping the paint handler.
    ''' </summary>
    Friend Sub DaldatorMeasurementGrafik_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint

        Try
            DrawTrendControl()
        Catch ex As Exception
            HandleException(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Later steps draw over earlier ones, so the grids lie beneath the channel images; with no
    ''' channels nothing is drawn.
    ''' </summary>
    Public Overridable Sub DrawTrendControl()

        If DrawTrendControlClosed() Then Exit Sub
        DrawTrendControlGridsXY()
        DrawTrendControlZoomedIcon()
        DrawTrendControlImageArray()
        DrawTrendControlZoomNet()

    End Sub

    Public Overridable Function DrawTrendControlClosed() As Boolean
        If Me.OsiChannels.Count > 0 Then Return False
        Return True
    End Function

    Public Overridable Sub DrawTrendControlZoomedIcon()

        'Icon draw?
        If Not Me.Zoomed Then Exit Sub

        Me.g.DrawImage(_ZoomImage, New Point(5, 5))

    End Sub

    ''' <summary>
    ''' Skipped when the selected channel is focused. Y grids are drawn for each group that has a
    ''' visible channel, but X grids only once. If the None group draws, xDrawGrids becomes False
    ''' and the All group draws Y grids only; if None draws nothing, the All group draws both.
    ''' </summary>
    Public Overridable Sub DrawTrendControlGridsXY()

        If Me.SelectedChannelFocused Then Exit Sub

        '  Grids X, Y Background
        Dim xDrawGrids As Boolean = True

        If Me.SameScalingSelected(UniqueState.None) Then
            xDrawGrids = Not DrawTrendControlGridsXY(Me.SameScalingChannel(UniqueState.None), xDrawGrids)
        Else
            xDrawGrids = Not DrawTrendControlGridsXY(Me.SelectedChannel(UniqueState.None), xDrawGrids)
        End If
        If Me.SameScalingSelected(UniqueState.All) Then
            xDrawGrids = Not DrawTrendControlGridsXY(Me.SameScalingChannel(UniqueState.All), xDrawGrids)
        Else
            xDrawGrids = Not DrawTrendControlGridsXY(Me.SelectedChannel(UniqueState.All), xDrawGrids)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when it drew. It returns False for no channel, or when no channel of that
    ''' group is visible. The grid pen is the channel's colour at alpha 30 of 255.
    ''' </summary>
    Private Function DrawTrendControlGridsXY(ByVal channel As IOsiChannel, _
                                             ByVal xDrawGrids As Boolean) As Boolean

        If channel Is Nothing Then Return False

        Dim isVisible As Boolean = drawTrendControlGridsXY_enabled(channel.Unique)

        If Not isVisible Then Return False

        'Grids X, Y
        Using gridPen As New Pen(Color.FromArgb(30, channel.Pen.Color))

            ' A same-scaling channel is replaced by the first channel of its group, which then
            ' draws the grids.
            If TypeOf channel Is OsiSameScalingChannel Then
                If Me.OsiChannels(channel.Unique).Count > 0 Then
                    channel = Me.OsiChannels(channel.Unique)(0)
                End If
            End If

            CType(channel, ICarSystem).DrawGridsY(gridPen)

            If xDrawGrids Then
                CType(channel, ICarSystem).DrawGridsX(gridPen)
            End If

        End Using

        Return True

    End Function

    Private Function drawTrendControlGridsXY_enabled(ByVal unique As UniqueState) As Boolean
        For Each osiChan As IOsiChannel In Me.OsiChannels(unique)
            If CType(osiChan, Control).Visible Then
                Return True
            End If
        Next
        Return False
    End Function


    Public Overridable Sub DrawTrendControlZoomNet()
        If CopyingClip Then Exit Sub
        If Not Me.ZoomEnabled Then Exit Sub
        DrawZoomNet()
    End Sub

#Region " Methods "
    ''' <summary>
    ''' Off the UI thread, Refresh re-invokes itself synchronously. It skips the call when detached
    ''' or disposed, and ignores ObjectDisposedException.
    ''' </summary>
    Public Overrides Sub Refresh()

        If Me.IsClosing Then Exit Sub

        If Me.InvokeRequired Then
            Try
                If Me.Parent Is Nothing Then Exit Try
                If Me.IsDisposed Then Exit Try
                Me.Invoke(New ThreadStart(AddressOf Refresh))
            Catch ex As Exception
                If TypeOf ex Is System.ObjectDisposedException Then
                    'nop
                Else
                    Basics.HandleException(Me, ex)
                End If

            End Try
            Exit Sub
        End If

        If _IsBusy_Refresh Then
            Exit Sub
        End If


        Try
            _IsBusy_Refresh = True


            ' Computed before the channels refresh, so a channel that still needs its image
            ' redrawn forces a new composite on this paint.
            _invalidateTotImage = Me.refreshTotImageRequired


            If Me.TrendChannels IsNot Nothing Then
                For Each trendChan As ITrendChannel In Me.TrendChannels
                    If trendChan IsNot Nothing Then
                        trendChan.Refresh()
                    End If
                Next
            End If

            ' The base refresh comes after the channel refreshes, so the paint composes their new
            ' images.
            MyBase.Refresh()

        Finally
            _IsBusy_Refresh = False
        End Try
    End Sub
#End Region


#End Region
End Class
