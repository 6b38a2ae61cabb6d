' Paints a trend chart by merging every trend channel's bitmap into one cached image and drawing
' it between the grid lines and the zoom overlays. Setters that change scaling, flags, font or
' pens set _invalidateTotImage, and most also call InvalidateTrends to invalidate each channel's
' own image. Refresh moves itself onto the UI thread, refreshes every channel and repaints. The
' Paint handler then runs DrawTrendControl, which rebuilds the merged image only while that flag
' is set. Size, visibility and zoom changes queue one thread-pool refresh at a time, and
' TrendChannelCollection keeps a list of only the trend channels, rebuilt whenever child controls
' are added or removed.
Imports DALDATOR.Framework.Core.Delegates
Imports DALDATOR.Framework.Core.InterFaces
Imports DALDATOR.Framework.Core.Structures

Imports System
Imports System.Drawing
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports DALDATOR.Framework.Core.Enums

Namespace DALDATOR.Framework.Core.Classes

    Public Class DaldatorTrendControl
        Inherits ImpacosiControl
        Implements INTERFACEs.ITrendControl

#Region "FIELDES"

        ''' <summary>
        ''' Marks _TotalBitmap as stale; refreshTotImage rebuilds the merged image only while this
        ''' is True and clears it again.
        ''' </summary>
        Private _invalidateTotImage As Boolean
        ''' <summary>
        ''' Cached merge of all channel images, sized to CarSysBounds and drawn at (0,0) on each
        ''' paint; replaced on every rebuild and deleted on a successful Close.
        ''' </summary>
        Private _TotalBitmap As Bitmap
        Private _ZoomImage As Drawing.Bitmap = My.Resources.ZoomFrame_16
        ''' <summary>
        ''' Field initializers run after MyBase.New, so the base OsiChannels collection already
        ''' exists when this filtered view is built.
        ''' </summary>
        Private _TrendCollection As New TrendChannelCollection(OsiChannels)
        Private _PaintStopwatch As New Stopwatch

#End Region 'FIELDES

#Region "CONSTRUCTORS"

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Function CreateOsiChannel() As IOsiChannel
            Return New TrendChannel
        End Function

        Protected Overrides Sub releaseOsiChannel(ByVal osiChannel As IOsiChannel)
            ' Deselects a trend channel before the base class releases it.
            If TypeOf osiChannel Is TrendChannel Then DirectCast(osiChannel, TrendChannel).SetSelected(False)
            MyBase.releaseOsiChannel(osiChannel)
        End Sub

#End Region 'CONSTRUCTORS

#Region "DISPOSE"

        Protected Overrides Sub dispose(ByVal disposing As Boolean)
            If Not Me.IsDisposed Then
                ' Keeps IsDisposing True while the base dispose runs, so handleControlEvents
                ' ignores size or visibility events raised during teardown.
                Me.IsDisposing = True
                If Me._ZoomImage IsNot Nothing Then Me._ZoomImage.Dispose()
                Me._ZoomImage = Nothing
                MyBase.dispose(disposing)
                Me.IsDisposing = False
            End If
        End Sub

        Protected Overrides Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean
            Return MyBase.HandleException(sender, ex)
        End Function

#End Region 'DISPOSE

#Region "FONT, FLAGS"

        Public Overrides Property Font() As Drawing.Font
            Get
                Return MyBase.Font
            End Get
            Set(ByVal value As Font)
                ' Only a change in family name, style or size invalidates the images; setting an
                ' equal font just passes through to the base.
                Dim f As Font = MyBase.Font

                If f.FontFamily.Name <> value.FontFamily.Name OrElse
                   f.Style <> value.Style OrElse
                   f.Size <> value.Size Then

                    Me.InvalidateTrends()
                    Me._invalidateTotImage = True
                End If
                f = Nothing
                MyBase.Font = value
            End Set
        End Property

        Public Overrides Function SetFlagVisible(ByVal value As Enums.OsiFlagParam) As Boolean
            ' Invalidates before the base call and whatever it returns, so the images are always
            ' rebuilt after a flag change.
            Me.InvalidateTrends()
            Me._invalidateTotImage = True

            Return MyBase.SetFlagVisible(value)
        End Function

#End Region 'FONT, FLAGS

#Region "CLOSE"

        Public Overrides Function Close() As Boolean
            Try
                ' Assigning to Close stores the return value, so the Finally block can tell
                ' whether the base close succeeded; if the base throws, Close stays False and the
                ' images are kept.
                Close = MyBase.Close()
            Finally
                If Close Then
                    Me.InvalidateTrends()
                    BitmapEx.Delete(Me._TotalBitmap)
                End If
            End Try
        End Function

#End Region 'CLOSE

#Region "COPY HISTORY"

        'Kopiert die Graphen Informationen: Nicht die Point Liste

        Protected Overrides Function CopyHistory(ByVal sourceControl As INTERFACEs.IOsiControl, ByVal targetHistoryControl As INTERFACEs.IOsiControl, ByVal historySource As OsiHistorySource) As INTERFACEs.IOsiControl
            Try
                ' The target is invalidated in Finally, so its trend images are rebuilt even when
                ' the base copy throws.
                Return MyBase.CopyHistory(sourceControl, targetHistoryControl, historySource)
            Finally
                If TypeOf targetHistoryControl Is INTERFACEs.ITrendControl Then
                    DirectCast(targetHistoryControl, INTERFACEs.ITrendControl).InvalidateTrends()
                End If
            End Try
        End Function

#End Region 'COPY HISTORY

#Region "SET DALDATOR.Framework.Core.Enums.UniqueState.SELECTED"
        Public Overrides Function SetSelectedChannelFocused(ByVal value As Boolean) As Boolean
            Dim success As Boolean = MyBase.SetSelectedChannelFocused(value)

            '*** Neu Zeichnen ***
            Me._invalidateTotImage = True

            ' The merged image is marked stale whatever success is, because focusing changes which
            ' group is dimmed and drawn on top.
            Return success
        End Function

#End Region 'SET DALDATOR.Framework.Core.Enums.UniqueState.SELECTED

#Region "SET CHANNEL RANGEx,  xCOUNTED, xSTEPPED"

        ''' <summary> Desc.: The User has the possibility to Change the Zerropoint + Amplification </summary>
        Public Overrides Sub SetSameScalingForAllChannelsEnabled(ByVal value As Boolean)
            ' A scaling change moves every plotted point, so both the channel images and the
            ' merged image are invalidated.
            MyBase.SetSameScalingForAllChannelsEnabled(value)
            Me._invalidateTotImage = True
            Me.InvalidateTrends()
        End Sub

        Public Overrides Sub SetRangeXcounted(ByVal value As Boolean)
            MyBase.SetRangeXcounted(value)
            Me._invalidateTotImage = True
            Me.InvalidateTrends()
        End Sub

        Public Overrides Function SetPointMarked(ByVal value As Boolean) As Boolean
            ' An unchanged value returns False without calling the base, so nothing is redrawn.
            If value = Me.PointMarked Then
                Return False
            Else
                Dim success = MyBase.SetPointMarked(value)
                Me._invalidateTotImage = True
                Me.InvalidateTrends()

                Return success
            End If
        End Function

        Public Overrides Sub SetRangeXstepped(ByVal value As Boolean)
            MyBase.SetRangeXstepped(value)
            Me._invalidateTotImage = True
            Me.InvalidateTrends()
        End Sub


#End Region 'SET CHANNEL RANGEx,  xCOUNTED, xSTEPPED

#Region "SET SCALING"

        Protected Overrides Sub OnSelectedChannelChanged(ByVal e As EventArgs.SelectedChannelChangedEventArgs)
            MyBase.OnSelectedChannelChanged(e)
            ' Only the merged image is marked stale; the channel images stay valid because
            ' selection changes only the drawing order and focus overlay in refreshTotImage.
            Me._invalidateTotImage = True
        End Sub

#Region "PIXEL"

        Public Overrides Function SetRangeXpixel(ByVal value As DALDATOR.Framework.Core.Structures.RangeF) As Boolean
            ' tryInvalidate invalidates only when the base reports that the range was set, and
            ' passes that result back to the caller.
            Return tryInvalidate(MyBase.SetRangeXpixel(value))
        End Function

        Public Overrides Function SetRangeXzoomPixel(ByVal value As DALDATOR.Framework.Core.Structures.RangeF) As Boolean
            Return tryInvalidate(MyBase.SetRangeXzoomPixel(value))
        End Function

        Public Overrides Function SetRangeYpixel(ByVal value As DALDATOR.Framework.Core.Structures.RangeF) As Boolean
            Return tryInvalidate(MyBase.SetRangeYpixel(value))
        End Function

        Public Overrides Function SetRangeYzoomPixel(ByVal value As DALDATOR.Framework.Core.Structures.RangeF) As Boolean
            Return tryInvalidate(MyBase.SetRangeYzoomPixel(value))
        End Function

#End Region 'PIXEL

#End Region 'SET SCALING

#Region "HANDLE CHANNEL PropertyChanged"

        Protected Overrides Sub OnChannelPenChanged(ByVal sender As Object, ByVal e As EventArgs.OsiChannelEventArgs)
            MyBase.OnChannelPenChanged(sender, e)
            ' A new pen changes how every point is drawn, so the images are always invalidated.
            tryInvalidate(True)
        End Sub

        Protected Overrides Sub OnChannelPenColorChanged(ByVal sender As Object, ByVal e As EventArgs.OsiChannelEventArgs)
            MyBase.OnChannelPenColorChanged(sender, e)
            tryInvalidate(True)
        End Sub

        Protected Friend Overrides Function SetDrawPoints_MouseMovement(ByVal Value As Boolean) As Boolean
            Dim success = MyBase.SetDrawPoints_MouseMovement(Value)
            ' Invalidates only when the base accepts the change and Value is False, that is, when
            ' drawing points on mouse movement is switched off.
            tryInvalidate(success AndAlso Not Value)
            Return success
        End Function

#End Region 'HANDLE CHANNEL PropertyChanged

#Region "HANDLE CONTROL SIZE/LOCATION/VISIBLE CHANGED"

        ''' <summary>
        ''' Shared helper for setters whose base returns a success flag: True marks the merged image
        ''' stale, invalidates every channel image and returns True; False does nothing.
        ''' </summary>
        Private Function tryInvalidate(ByVal result As Boolean) As Boolean
            If result Then
                Me._invalidateTotImage = True
                Me.InvalidateTrends()
                Return True
            Else
                Return False
            End If
        End Function

        Private Sub DaldatorTrendControl__ZoomRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ZoomRangeChanged
            ' Zoom, size and visibility changes all go through the same guarded, queued refresh.
            Me.handleControlEvents("zoom")
        End Sub

        Private Sub DaldatorTrendControl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
            Me.handleControlEvents("size")
        End Sub

        Private Sub DaldatorTrendControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
            Me.handleControlEvents("visible")
        End Sub

#End Region 'HANDLE CONTROL SIZE/LOCATION/VISIBLE CHANGED

#Region "HANDLE CONTROL EVENTS"

        ''' <summary>
        ''' Reentrancy guard for InvalidateTrends, set and cleared under SyncLock Me.
        ''' </summary>
        Private _isBusy_Invalidate As Boolean
        ''' <summary>
        ''' Set when a refresh work item is queued and cleared only when it finishes, so at most one
        ''' such item is pending at a time.
        ''' </summary>
        Private _isBusy_handleControlEvents As Boolean

        Private Sub handleControlEvents(ByVal eventName As String)
            ' Events raised while disposing, closing, detached from a parent or hidden queue no
            ' work.
            If Me.IsDisposing OrElse Me.IsClosing Then Return
            If Me.Parent Is Nothing Then Return
            If Not Me.Visible Then Return

            Dim invalidate As Boolean = True
            If Me._invalidateTotImage Then invalidate = False

            ' Drops the event if a refresh is already queued, so a repaint that raises the same
            ' event on this thread cannot repaint again recursively and flicker.
            If Me._isBusy_handleControlEvents Then Return
            Me._isBusy_handleControlEvents = True
            'Kann Recursiv im gleich thread wieder ausgelöst werden!
            'Ergebnis, es wird rekursive neu gezeichnet -> Flackern

            ThreadPool.QueueUserWorkItem(AddressOf invalidateTrendsAndRefresh, invalidate)
        End Sub

        ''' <summary>
        ''' Runs on a thread-pool thread; Refresh marshals itself to the UI thread, and Finally
        ''' always releases the busy flag, even when the control was already disposed.
        ''' </summary>
        Private Sub invalidateTrendsAndRefresh(ByVal invalidate As Boolean)
            Try
                If Me.IsDisposed Then Return
                Me.InvalidateTrends()
                Me.Refresh()
            Finally
                Me._isBusy_handleControlEvents = False
            End Try
        End Sub

        Public Overridable Sub InvalidateTrends() Implements INTERFACEs.ITrendControl.InvalidateTrends
            SyncLock Me
                ' A nested or concurrent call returns at once instead of invalidating again.
                If Me._isBusy_Invalidate Then Return
                Me._isBusy_Invalidate = True
            End SyncLock

            Try
                If Me.OsiChannels Is Nothing Then Return
                If Me.OsiChannels.Count = 0 Then Return

                'Clear Image
                Dim trendCount As Boolean = False
                ' Checks that at least one channel holds points; with all channels empty the
                ' existing images are left as they are.
                For Each channel As ITrendChannel In Me.TrendChannels
                    If channel.PointCount > 0 Then
                        trendCount = True
                        Exit For
                    End If
                Next
                If trendCount = False Then Return

                For Each channel As ITrendChannel In Me.TrendChannels
                    channel.InvalidateImage()
                Next

                ' Channel images were invalidated, so the merged image built from them must be
                ' rebuilt too.
                Me._invalidateTotImage = True
            Finally
                Me._isBusy_Invalidate = False
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the merged image first (only if stale), then blits it onto the control's
        ''' current graphics at the origin.
        ''' </summary>
        Public Overridable Sub DrawTrendControlImageArray() Implements INTERFACEs.ITrendControl.DrawTrendControlImageArray
            'ReCreate
            Me.refreshTotImage()

            'Last xxx Values
            If BitmapEx.IsEmptyOrNull(Me._TotalBitmap) = False Then Me.g.DrawImage(Me._TotalBitmap, New Point(0, 0))

        End Sub

        Private Sub refreshTotImage()
            ' Returns without clearing the flag while any channel still has no image, so the
            ' rebuild is tried again on the next paint.
            If Not Me._invalidateTotImage Then Return
            For Each channel As ITrendChannel In Me.TrendChannels
                If channel.Image Is Nothing Then Return
            Next
            ' The flag is cleared before drawing, so an exception during the rebuild does not
            ' cause a retry on every paint.
            Me._invalidateTotImage = False

            ' Drawing helpers paint onto Me.g, so it is pointed at the new bitmap's graphics and
            ' restored in Finally even if drawing fails.
            Dim g = Me.g
            Try
                BitmapEx.Delete(Me._TotalBitmap)

                Dim r = Me.CarSysBounds
                Me._TotalBitmap = CreateTransparentImage(r.Width, r.Height)

                Using gtot As Graphics = Graphics.FromImage(Me._TotalBitmap)
                    Me.SetGraphics(gtot)

                    ' The group holding the selected channel is drawn second, so it lies on top
                    ' and receives the focus overlay: if the channel is Nothing or not in NONE,
                    ' NONE is drawn first and then SELECTED; if it is in NONE, SELECTED is drawn
                    ' first and then NONE.
                    Dim channel As IOsiChannel = Me.SelectedChannel
                    If channel Is Nothing OrElse channel.Unique <> UniqueState.NONE Then
                        drawTrendControlImageArrayMethod(UniqueState.NONE, False)
                        drawTrendControlImageArrayMethod(UniqueState.SELECTED, Me.SelectedChannelFocused)
                    ElseIf channel.Unique <> UniqueState.SELECTED Then
                        drawTrendControlImageArrayMethod(UniqueState.SELECTED, False)
                        drawTrendControlImageArrayMethod(UniqueState.NONE, Me.SelectedChannelFocused)
                    End If
                    channel = Nothing
                End Using
            Finally
                Me.SetGraphics(g)
            End Try
        End Sub

#End Region 'HANDLE CONTROL EVENTS

#Region "DRAW TREND CONTROL IMAGE ARRAY"

        Private Sub drawTrendControlImageArrayMethod(ByVal unique As UniqueState, ByVal focuseSelectedChannel As Boolean)

            ' Draws the channel group that OsiChannels returns for this UniqueState.
            Me.drawTrendControlImageArrayMethod(Me.OsiChannels(unique), unique, focuseSelectedChannel)

        End Sub

        Private Sub drawTrendControlImageArrayMethod(ByVal channelCollection As OsiChannelCollection, ByVal unique As UniqueState, ByVal focuseSelectedChannel As Boolean)

            Dim backImageList As New List(Of Bitmap)
            Dim foreImageList As New List(Of Bitmap)
            Dim channels = channelCollection

            For Each channel As ITrendChannel In channels
                ' When focused and the group shares one scaling, every channel, visible or not,
                ' goes to the foreground so none of them is dimmed.
                If focuseSelectedChannel AndAlso Me.SameScalingSelected(unique) Then
                    'Alle Gelb zeichnen
                    foreImageList.Add(channel.Image)
                    Continue For
                End If

                ' Otherwise only visible channels are drawn: selected ones in front of the dimming
                ' overlay, the rest behind it.
                If DirectCast(channel, Control).Visible Then
                    If channel.Selected Then
                        foreImageList.Add(channel.Image)
                    Else
                        backImageList.Add(channel.Image)
                    End If
                End If
            Next

            Me.DrawTrendControlImageArray(backImageList.ToArray, foreImageList.ToArray, focuseSelectedChannel)
            backImageList.Clear()

            backImageList = Nothing
            foreImageList = Nothing
        End Sub

        Protected Overridable Sub DrawTrendControlImageArray(ByVal backImageArray As Drawing.Bitmap(),
                                                                  ByVal foreImageArray As Drawing.Bitmap(),
                                                                  ByVal focuseSelectedChannel As Boolean)

            ' Back images first, then an optional dimming layer, then the fore images, so the
            ' focused channels stay at full strength while the rest fade.
            Me.drawImageArray(backImageArray)

            If focuseSelectedChannel Then
                ' Alpha 225 of 255 in the back color covers the coordinate area, leaving about 12%
                ' (30/255) of the background trends showing through.
                Using backBrush As New Drawing.SolidBrush(Drawing.Color.FromArgb(225, Me.BackColor))
                    Me.g.FillRectangle(backBrush, Me.CarSysBounds)
                End Using
            End If

            Me.drawImageArray(foreImageArray)
        End Sub

        Private Sub drawImageArray(ByRef imageArray As Drawing.Bitmap())
            If imageArray Is Nothing Then Return

            Dim r = Me.CarSysBounds
            For Each y As Drawing.Bitmap In imageArray
                ' Each image is stretched to the CarSysBounds width and height at (0,0); empty or
                ' Nothing bitmaps are skipped.
                If BitmapEx.IsNotEmptyOrNull(y) Then Me.g.DrawImage(y, New Rectangle(0, 0, r.Width, r.Height))
            Next
        End Sub

#End Region 'DRAW TREND CONTROL IMAGE ARRAY

#Region "UNIQUE"

        ''' <summary>
        ''' True when the merged image is already stale or any non-null channel reports
        ''' RefreshImageRequired; False when there is no channel collection.
        ''' </summary>
        Private ReadOnly Property refreshTotImageRequired As Boolean
            Get
                If Me.TrendChannels Is Nothing Then Return False
                If Me._invalidateTotImage Then Return True
                For Each channel As ITrendChannel In Me.TrendChannels
                    If channel IsNot Nothing Then
                        If channel.RefreshImageRequired Then Return True
                    End If
                Next
                Return False
            End Get
        End Property

#End Region 'UNIQUE

#Region "REFRESH IMAGE"

        ''' <summary>
        ''' Earliest time at which RefreshSample may refresh again; initially the default Date, so
        ''' the first full round of samples refreshes at once.
        ''' </summary>
        Private refreshSampleDate As Date
        Public Sub RefreshSample(ByVal channelIndex As UShort, ByVal sampleDate As Date, ByVal sampleValue As Single, ByVal refreshInterval As UInteger)
            Me.SetSample(channelIndex, sampleDate, sampleValue)

            ' Refreshes only after the last channel's sample and at most once per refreshInterval
            ' ms; for example, with 4 channels and 200 ms, only calls with index 3 can refresh,
            ' and afterwards none until 200 ms later.
            If channelIndex + 1 = Me.OsiChannels.Count AndAlso Date.Now > refreshSampleDate Then
                refreshSampleDate = Now.AddMilliseconds(refreshInterval)

                If Me._IsBusy_Refresh = False Then
                    Me.Refresh()
                End If
            End If

        End Sub

        '-----------------------------------------------------------------------

        'Threading Safe Refresh
        Public Overrides Sub Refresh()
            ' No refresh while closing.
            If Me.IsClosing Then Return

            ' Calls from other threads, including the thread-pool work of handleControlEvents, run
            ' this method again on the UI thread through Invoke.
            If MyBase.InvokeRequired Then
                '** Hier kann noch inbetween geclosed werden
                Try
                    If Me.Parent Is Nothing Then Return
                    If Me.IsDisposed Then Return
                    Me.Invoke(New ThreadStart(AddressOf Me.Refresh))
                Catch ex As Exception
                    ' An ObjectDisposedException here means the control closed between the checks
                    ' and Invoke, so it is ignored; any other error goes to
                    ' Basics.HandleException.
                    If Not TypeOf ex Is ObjectDisposedException Then
                        Basics.HandleException(Me, ex)
                    End If
                End Try
            Else
                ' Blocks recursive refreshes started while the channels or the base control are
                ' refreshing.
                If Me._IsBusy_Refresh Then Return
                Try
                    Me._IsBusy_Refresh = True

                    ' Can only turn the flag on or leave it off: if it is already True,
                    ' refreshTotImageRequired returns True.
                    Me._invalidateTotImage = Me.refreshTotImageRequired

                    'Chart und Point-Liste erneuern
                    If Me.TrendChannels IsNot Nothing Then
                        For Each y As ITrendChannel In Me.TrendChannels
                            If y IsNot Nothing Then y.Refresh()
                        Next
                    End If
                    ' The base refresh repaints the control, which raises Paint and so calls
                    ' DrawTrendControl.
                    MyBase.Refresh()
                Finally
                    Me._IsBusy_Refresh = False
                End Try
            End If
        End Sub

        '-----------------------------------------------------------------------

#End Region 'REFRESH IMAGE

#Region "DRAW TREND CONTROL"

#Region "PAINT EVENTHANDLER"

        Friend Sub DaldatorMeasurementGrafik_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
            Try
                ' Paint exceptions are routed to HandleException and not thrown back into the
                ' paint loop.
                Me.DrawTrendControl()
            Catch ex As Exception
                Me.HandleException(Me, ex)
            End Try
        End Sub

#End Region 'PAINT EVENTHANDLER

#Region "PAINT"

        Public Overridable Sub DrawTrendControl() Implements INTERFACEs.ITrendControl.DrawTrendControl

            ' Draws nothing when there are no channels.
            If Me.DrawTrendControlClosed Then Return

            ' Order matters: grids first, then the zoom icon and the trend images over them, with
            ' the zoom net last on top.
            Me.DrawTrendControlGridsXY()
            Me.DrawTrendControlZoomedIcon()

            Me.DrawTrendControlImageArray()

            Me.DrawTrendControlZoomNet()
        End Sub

        Public Overridable Function DrawTrendControlClosed() As Boolean
            If Me.OsiChannels.Count > 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Overridable Sub DrawTrendControlZoomedIcon() Implements INTERFACEs.ITrendControl.DrawTrendControlZoomedIcon
            ' Shows the zoom marker in the top-left corner, 5 pixels in, while the view is zoomed.
            If Me.Zoomed Then Me.g.DrawImage(Me._ZoomImage, New Point(5, 5))
        End Sub

        Public Overridable Sub DrawTrendControlGridsXY() Implements INTERFACEs.ITrendControl.DrawTrendControlGridsXY
            ' No grids are drawn while the selected channel is focused.
            If Me.SelectedChannelFocused Then Return

            Dim drawGrids As Boolean = True
            If Me.SameScalingSelected(Enums.UniqueState.NONE) Then
                ' The X grid is drawn by only one group: if the NONE group draws (returns True),
                ' drawGrids becomes False and the SELECTED group draws only Y grids; if NONE has
                ' no visible channel, SELECTED draws both.
                drawGrids = Not Me.DrawTrendControlGridsXY(Me.SameScalingChannel(Enums.UniqueState.NONE), drawGrids)
            Else
                drawGrids = Not Me.DrawTrendControlGridsXY(Me.SelectedChannel(Enums.UniqueState.NONE), drawGrids)
            End If
            If Me.SameScalingSelected(Enums.UniqueState.SELECTED) Then
                drawGrids = Not Me.DrawTrendControlGridsXY(Me.SameScalingChannel(Enums.UniqueState.SELECTED), drawGrids)
            Else
                drawGrids = Not Me.DrawTrendControlGridsXY(Me.SelectedChannel(Enums.UniqueState.SELECTED), drawGrids)
            End If
        End Sub

        ''' <summary> Draw Grids and return false if not drawn, true if drawn </summary>
        Private Function DrawTrendControlGridsXY(ByVal channel As IOsiChannel, ByVal xDrawGrids As Boolean) As Boolean
            ' Returns False, so the next group still draws X grids, when the channel is Nothing or
            ' its group has no visible channel.
            If channel Is Nothing Then Return False
            If Me.drawTrendControlGridsXY_enabled(channel.Unique) = False Then Return False

            ' The grid pen is the channel's color at alpha 30, so the grid stays faint under the
            ' trends.
            Using penLow As New Drawing.Pen(Color.FromArgb(30, channel.Pen.Color))
                If TypeOf channel Is OsiSameScalingChannel AndAlso Me.OsiChannels(channel.Unique).Count > 0 Then
                    '*** SameScaling Channels zeichnen die SekundenGrids nur von der ersten Grafik (nicht die Überlappende) ***
                    channel = Me.OsiChannels(channel.Unique)(0)
                End If
                ' Y grids are always drawn for an enabled group; X grids only when xDrawGrids
                ' allows.
                channel.DrawGridsY(penLow)
                If xDrawGrids Then channel.DrawGridsX(penLow)
            End Using

            Return True
        End Function

        Private Function drawTrendControlGridsXY_enabled(ByVal unique As UniqueState) As Boolean
            ' A group counts as visible when any of its channels, cast to Control, is visible.
            For Each y As IOsiChannel In Me.OsiChannels(unique)
                If DirectCast(y, Control).Visible Then Return True
            Next
            Return False
        End Function

        Public Overridable Sub DrawTrendControlZoomNet() Implements INTERFACEs.ITrendControl.DrawTrendControlZoomNet
            ' No zoom net is drawn while the clip is being copied or while zooming is disabled.
            If Me.CopyingClip Then Return
            If Not Me.ZoomEnabled Then Return
            Me.DrawZoomNet()
        End Sub

#End Region 'PAINT

#End Region 'DRAW TREND CONTROL

#Region "TREND CHANNEL COLLECTION"

        Protected Sub clearTempPointList()
            For Each data As ITrendChannel In Me.TrendChannels
                ' Only concrete TrendChannel instances have their temporary point lists cleared.
                If TypeOf data Is TrendChannel Then DirectCast(data, TrendChannel).clearTempPointList()
            Next
        End Sub

        Public ReadOnly Property TrendChannels As ITrendChannelCollection Implements INTERFACEs.ITrendControl.TrendChannels
            Get
                Return Me._TrendCollection
            End Get
        End Property

        Public ReadOnly Property TrendChannel(ByVal index As UShort) As ITrendChannel Implements INTERFACEs.ITrendControl.TrendChannel
            Get
                If Me.TrendChannels Is Nothing Then Return Nothing
                ' index is a UShort, so any index at or past Count throws; with an empty
                ' collection every index throws.
                If index < 0 OrElse index > Me.TrendChannels.Count - 1 Then Throw New ArgumentOutOfRangeException("TrendIndex")
                Return Me.TrendChannels.Item(index)
            End Get
        End Property

#End Region 'TREND CHANNEL COLLECTION

    End Class


    ''' <summary>
    ''' Holds only the ITrendChannel members of another channel collection, rebuilding that list
    ''' from the source whenever the owning control gains or loses a child control.
    ''' </summary>
    Public Class TrendChannelCollection
        Inherits OsiChannelCollection
        Implements ITrendChannelCollection

#Region "CONSTRUCTOR()"

        Private WithEvents _OsiControl As Control

        Private WithEvents _OsiChannels As IOsiChannelCollection

        Public Sub New(ByVal osiChannels As IOsiChannelCollection)
            ' Passes Nothing to the base; the owning control is taken from the source collection
            ' and tracked through the WithEvents fields.
            MyBase.New(Nothing)

            Me._OsiChannels = osiChannels
            ' Assigning to this WithEvents field hooks its ControlAdded and ControlRemoved
            ' handlers below.
            Me._OsiControl = osiChannels.OsiControl

            Me.SetStateUniqueChannels()
        End Sub

        Protected Overrides Sub dispose(ByVal disposing As Boolean)
            If Not Me.IsDisposed Then
                Me._OsiControl = Nothing 'RemoveHandlers
                Me._OsiChannels = Nothing
                MyBase.dispose(disposing)
            End If
        End Sub

        Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlAdded
            Me.SetStateUniqueChannels()
        End Sub

        Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlRemoved
            Me.SetStateUniqueChannels()
        End Sub

        ''' <summary>
        ''' Clears this filtered list and adds every source channel that implements ITrendChannel,
        ''' keeping the source's order; the source collection itself is not changed.
        ''' </summary>
        Private Sub SetStateUniqueChannels()
            'Clear the Base Channel Collection (not the OsiCollection)
            Me.Clear()

            For Each channel As IOsiChannel In Me._OsiChannels
                If TypeOf channel Is ITrendChannel Then
                    Me.Add(channel)
                End If
            Next
        End Sub

#End Region 'CONSTRUCTOR()

    End Class

End Namespace
