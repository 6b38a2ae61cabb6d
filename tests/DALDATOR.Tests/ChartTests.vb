' Drives the trend chart engine through its tool menu items and viewers, mostly on an offline
' viewer that loads a freshly written two-channel data log. ShowLoadedViewer writes the log, shows
' the viewer on a form placed off screen and waits until loading ends. Each test disposes its form
' with Using, and TearDown deletes every file listed in _files. The zoom tests start from the
' file's full view of 0..2000 ms and 0..100 and trace the ranges each item leaves behind. The
' mouse tests move the form on screen and send real pointer events through the X test extension,
' while other tests build online viewers, a history scroll bar, a renderer, a coordinate system or
' a bare channel directly.
Imports System.Drawing
Imports System.IO
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports NUnit.Framework

''' <summary>015's chart engine and its tool menu items on an offline viewer that shows a data log
''' written by 008's DataLogger.</summary>
<TestFixture>
Public Class ChartTests

    ''' <summary>
    ''' Paths of the logs written in the current test, deleted and cleared after each test.
    ''' </summary>
    Private _files As New List(Of String)

    ' XTEST: presses and moves of the real (Xvfb) pointer, as a user's hand makes them.
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    ''' <summary>
    ''' Sends queued requests to the X server, so a faked event takes effect before the form's
    ''' messages are pumped.
    ''' </summary>
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    ''' <summary>
    ''' Screen -1 means the current screen and delay 0 means at once. The delay is an unsigned long,
    ''' 64 bits on 64-bit Linux.
    ''' </summary>
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As ULong) As Integer
    ''' <summary>
    ''' isPress is 1 for a press and 0 for a release, and button 1 is the left button.
    ''' </summary>
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal button As UInteger, ByVal isPress As Integer, ByVal delay As ULong) As Integer

    <TearDown>
    Public Sub DeleteFiles()
        For Each f As String In _files
            If File.Exists(f) Then File.Delete(f)
        Next
        _files.Clear()
    End Sub

    ''' <summary>A 2-channel, 3-sample data log, one sample a second: sample s of channel c is s*10+c.
    ''' Channel 1 knows the flag value 999 ("over range").</summary>
    Private Function WriteDataLog() As String
        ' A unique name, so a file left behind by another run can never clash.
        Dim f As String = Path.Combine(Path.GetTempPath(), "chart_" & Guid.NewGuid().ToString("N") & ".dl.txt")
        _files.Add(f)
        ' The samples are 1000 ms apart. The first channel gets the "Over" flag, and the second
        ' gets an empty flag array.
        ViewerTests.WriteDataLogFile(f, 1000, {New OsiFlagData() {New OsiFlagData("Over", 999, "over range")}, New OsiFlagData() {}})
        Return f
    End Function

    ''' <summary>An offline viewer on a form placed off the screen (900 x 700), with the data log loaded.</summary>
    Private Function ShowLoadedViewer(ByRef form As Form) As DaldatorPointStreamTrendViewerOffline
        ' Docked to fill, the viewer takes the whole client area. A shown form at -2000, -2000
        ' gives controls their handles and size while keeping them off the screen, and Manual
        ' start position makes the form keep that location.
        Dim viewer As New DaldatorPointStreamTrendViewerOffline With {.Dock = DockStyle.Fill}
        form = New Form With {.Size = New Size(900, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
        form.Controls.Add(viewer)
        form.Show()
        ' LoadFileAsync returns before loading ends, so the test waits until the file is open and
        ' loading has stopped, then checks that it succeeded.
        viewer.LoadFileAsync(WriteDataLog())
        ViewerTests.PumpUntil(Function() viewer.IsOpen AndAlso Not viewer.IsLoading)
        Assert.IsTrue(viewer.IsLoadSuccess)
        Return viewer
    End Function

    ''' <summary>Red or blue (the channels' pens) pixels in the image.</summary>
    Private Shared Function TrendPixels(ByVal image As Bitmap) As Integer
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                Dim c As Integer = image.GetPixel(x, y).ToArgb
                If c = Color.Red.ToArgb OrElse c = Color.Blue.ToArgb Then TrendPixels += 1
            Next
        Next
    End Function

    <Test>
    Public Sub ZoomInAndOut_NarrowAndWidenTheChannelsView()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            ' The full view before any zoom: three samples from 0 to 2000 ms, and the channel's
            ' 0..100 range.
            Assert.AreEqual(New RangeF(0, 2000), channel.RangeXzoom)
            Assert.AreEqual(New RangeF(0, 100), channel.RangeYzoom)
            Dim zoomIn As New ToolMenuItemCarSystemZoomIn(DirectCast(viewer, ICarSystem))
            Assert.IsTrue(zoomIn.FunctionEnabled)
            ' Zooming in on 0..2000 removes 200 from each end, giving 200..1800; on 0..100 it
            ' removes 10, giving 10..90.
            zoomIn.FunctionMethod()
            ' A tenth off each end of both axes.
            Assert.AreEqual(New RangeF(200, 1800), channel.RangeXzoom)
            Assert.AreEqual(10.0, channel.RangeYzoom.Min, 0.01)
            Assert.AreEqual(90.0, channel.RangeYzoom.Max, 0.01)
            ' Zooming out is only checked to be wider than the zoomed-in 1600 and 80.
            Call New ToolMenuItemCarSystemZoomOut(DirectCast(viewer, ICarSystem)).FunctionMethod()
            Assert.Greater(channel.RangeXzoom.Diff, 1600.0)
            Assert.Greater(channel.RangeYzoom.Diff, 80.0)
        End Using
    End Sub

    <Test>
    Public Sub ZoomXandY_ZoomOnlyTheChosenAxis_ZoomOnBoth()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim view As ICarSystem = viewer
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Dim zoomIn As New ToolMenuItemCarSystemZoomIn(view)
            Dim zoomX As New ToolMenuItemCarSystemZoomX(view)
            ' With zoom X checked, zooming in narrows X to 200..1800 and leaves Y at 0..100.
            zoomX.FunctionMethod()
            Assert.IsTrue(zoomX.FunctionChecked)
            zoomIn.FunctionMethod()
            Assert.AreEqual(New RangeF(200, 1800), channel.RangeXzoom)
            Assert.AreEqual(New RangeF(0, 100), channel.RangeYzoom)
            ' Switching to zoom Y narrows only Y, so X stays at 200..1800 while Y becomes 10..90.
            Call New ToolMenuItemCarSystemZoomY(view).FunctionMethod()
            zoomIn.FunctionMethod()
            Assert.AreEqual(New RangeF(200, 1800), channel.RangeXzoom)
            Assert.AreEqual(10.0, channel.RangeYzoom.Min, 0.01)
            ' Zooming on both axes takes a tenth of the current widths off each end: 1600 / 10 =
            ' 160 gives 360..1640, and 80 / 10 = 8 gives 18..82.
            Call New ToolMenuItemCarSystemZoomOn(view).FunctionMethod()
            zoomIn.FunctionMethod()
            Assert.AreEqual(360.0, channel.RangeXzoom.Min, 0.01)
            Assert.AreEqual(18.0, channel.RangeYzoom.Min, 0.01)
        End Using
    End Sub

    <Test>
    Public Sub ZoomSteps_MoveTheZoomedViewAQuarter_TotalViewShowsAll()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim view As ICarSystem = viewer
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Call New ToolMenuItemCarSystemZoomIn(view).FunctionMethod()
            Call New ToolMenuItemCarSystemZoomIn(view).FunctionMethod()
            ' Zoomed to 360..1640 (1280 wide) and 18..82 (64 high): a step is a quarter of that.
            Dim forward As New ToolMenuItemCarSystemZoomStepforward(view)
            Assert.IsTrue(forward.FunctionEnabled)
            ' Stepping forward moves X by 1280 / 4 = 320: 360..1640 becomes 680..1960. Stepping
            ' backward moves it back.
            forward.FunctionMethod()
            Assert.AreEqual(New RangeF(680, 1960), channel.RangeXzoom)
            Call New ToolMenuItemCarSystemZoomStepbackward(view).FunctionMethod()
            Assert.AreEqual(New RangeF(360, 1640), channel.RangeXzoom)
            ' Stepping up moves Y by 64 / 4 = 16: 18..82 becomes 34..98.
            Call New ToolMenuItemCarSystemZoomStepup(view).FunctionMethod()
            Assert.AreEqual(34.0, channel.RangeYzoom.Min, 0.01)
            Assert.AreEqual(98.0, channel.RangeYzoom.Max, 0.01)
            Call New ToolMenuItemCarSystemZoomStepdown(view).FunctionMethod()
            Assert.AreEqual(18.0, channel.RangeYzoom.Min, 0.01)
            ' The total view resets both axes of every channel, including the second channel back
            ' to its own -10..10.
            Call New ToolMenuItemCarSystemShowTotalView(view).FunctionMethod()
            Assert.AreEqual(New RangeF(0, 2000), channel.RangeXzoom)
            Assert.AreEqual(New RangeF(0, 100), channel.RangeYzoom)
            Assert.AreEqual(New RangeF(-10, 10), viewer.OsiChannel(1).RangeYzoom)
        End Using
    End Sub

    <Test>
    Public Sub ZoomArea_DraggingARectangleWithTheLeftButtonZoomsIntoIt()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            ' The form is moved on screen so the pointer events land on the viewer. Zoom on both
            ' axes makes the dragged rectangle act on X and Y.
            form.Location = New Point(0, 0)
            Call New ToolMenuItemCarSystemZoomOn(DirectCast(viewer, ICarSystem)).FunctionMethod()
            ViewerTests.PumpUntil(Function() True)
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            ' The assertion fails the test at once when no X display can be opened.
            Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
            Assert.AreNotEqual(IntPtr.Zero, display)
            Try
                ' A quarter in from the top left to a quarter in from the bottom right of the chart.
                Dim p1 As Point = viewer.PointToScreen(New Point(viewer.Width \ 4, viewer.Height \ 4))
                Dim p2 As Point = viewer.PointToScreen(New Point(viewer.Width * 3 \ 4, viewer.Height * 3 \ 4))
                Dim steps As Action() = {
                    Sub() XTestFakeMotionEvent(display, -1, p1.X, p1.Y, 0),
                    Sub() XTestFakeButtonEvent(display, 1, 1, 0),
                    Sub() XTestFakeMotionEvent(display, -1, (p1.X + p2.X) \ 2, (p1.Y + p2.Y) \ 2, 0),
                    Sub() XTestFakeMotionEvent(display, -1, p2.X, p2.Y, 0),
                    Sub() XTestFakeButtonEvent(display, 1, 0, 0)}
                ' Each event is flushed and the messages are pumped before the next one, so the
                ' viewer sees press, motion and release in that order. The midway motion gives the
                ' drag an intermediate position.
                For Each [step] As Action In steps
                    [step]()
                    XFlush(display)
                    ViewerTests.PumpUntil(Function() True)
                Next
            Finally
                ' The display is closed in Finally even if a step throws.
                XCloseDisplay(display)
            End Try
            ' The view now spans about the middle half of the file's 0..2000 ms and 0..100 C.
            Assert.AreEqual(500.0, channel.RangeXzoom.Min, 50.0)
            Assert.AreEqual(1500.0, channel.RangeXzoom.Max, 50.0)
            Assert.AreEqual(25.0, channel.RangeYzoom.Min, 5.0)
            Assert.AreEqual(75.0, channel.RangeYzoom.Max, 5.0)
        End Using
    End Sub

    <Test>
    Public Sub GridsOnASmallRange_StepUnderOneEndsWithWholeNumbers()
        ' Five grids on 0..2 ask for a step of 0.4; the whole-number loop must still end.
        Dim renderer As New CarSystemRenderer()
        Dim shift As Double
        Dim grids As Double() = Nothing
        ' GetGrids runs on a background thread that is joined with a 10 s timeout, so a loop that
        ' never ends fails the test instead of hanging it. IsBackground keeps an unfinished thread
        ' from holding the process open, and shift receives an output of the call.
        Dim worker As New Threading.Thread(Sub() grids = renderer.GetGrids(Axis.YAchse, New RangeF(0, 2), 400, 20, False, 5, 0, False, Date.MinValue, shift))
        worker.IsBackground = True
        worker.Start()
        Dim ended As Boolean = worker.Join(10000)
        If Not ended Then worker.Abort()
        Assert.IsTrue(ended)
        Assert.IsNotNull(grids)
        ' The grids inside the range, between the one added beyond each end.
        Assert.AreEqual(New Double() {0, 1, 2}, grids.Skip(1).Take(grids.Length - 2).ToArray())
    End Sub

    <Test>
    Public Sub CarSystem_KeepsAFractionalGridStep_ReportsAChangedIntegerRange()
        Dim carSystem As New CarSystemClass()
        ' Fractional user grid steps are kept as given, and setting the Y step turns Y auto grids
        ' off.
        carSystem.SetRangeXgridUserStep(0.5)
        carSystem.SetRangeYgridUserStep(0.25)
        Assert.AreEqual(0.5, carSystem.RangeXgridUserStep)
        Assert.AreEqual(0.25, carSystem.RangeYgridUserStep)
        Assert.IsFalse(carSystem.RangeYgridAuto)
        ' SetRangeX and SetRangeY return True because the range changes, and the integer Range
        ' 0..50 is reported as RangeF 0..50.
        Assert.IsTrue(carSystem.SetRangeX(New Range(0, 10)))
        Assert.IsTrue(carSystem.SetRangeY(New Range(0, 50)))
        Assert.AreEqual(New RangeF(0, 50), carSystem.RangeY)
    End Sub

    <Test>
    Public Sub SelectChannel_ACancelledChangeKeepsTheSelectedChannel()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            viewer.SelectChannel(viewer.OsiChannel(0))
            Dim other As IOsiChannel = viewer.OsiChannel(1)
            ' The handler is added after the first selection and cancels every later change, so
            ' channel 0 stays selected and the other channel is not flagged.
            AddHandler viewer._SelectedChannelChanging, Sub(s, e) e.Cancel = True
            viewer.SelectChannel(other)
            Assert.AreSame(viewer.OsiChannel(0), viewer.SelectedChannel)
            Assert.IsFalse(other.Selected)
        End Using
    End Sub

    <Test>
    Public Sub SameScaling_PutsAllChannelsOnOneScale_OffAgain()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim sameOn As New ToolMenuItemCarSystemSameScalingOn(DirectCast(viewer, IOsiControl))
            sameOn.FunctionMethod()
            Assert.IsTrue(sameOn.FunctionChecked)
            ' One scale over both channels' ranges (0..100 and -10..10).
            Assert.AreEqual(New RangeF(-10, 100), viewer.SameScalingChannel(UniqueState.All).RangeY)
            Call New ToolMenuItemCarSystemSameScalingOff(DirectCast(viewer, IOsiControl)).FunctionMethod()
            Assert.IsFalse(viewer.SameScalingForAllChannelsEnabled)
        End Using
    End Sub

    <Test>
    Public Sub CountedX_NumbersThePoints_TimedXGivesTheirMillisecondsBack()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Dim counted As New ToolMenuItemCarSystemRangeXcounted(DirectCast(viewer, IOsiControl))
            ' The first click numbers the points 0, 1, 2 and the range becomes 0..2. A second
            ' click brings back the millisecond X values while the Y values stay 11, 21, 31.
            counted.FunctionMethod()
            Assert.AreEqual({0.0, 1.0, 2.0}, channel.PointArray.Select(Function(p) p.X).ToArray())
            Assert.AreEqual(New RangeF(0, 2), channel.RangeX)
            counted.FunctionMethod()
            Assert.AreEqual({0.0, 1000.0, 2000.0}, channel.PointArray.Select(Function(p) p.X).ToArray())
            Assert.AreEqual({11.0F, 21.0F, 31.0F}, channel.PointArray.Select(Function(p) p.Y).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub SteppedXAndMarkPoints_AreSetOnEveryChannel()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            ' Each item sets its option on every channel, not just the selected one.
            Call New ToolMenuItemCarSystemRangeXstepped(DirectCast(viewer, IPointStreamViewerOffline)).FunctionMethod()
            Call New ToolMenuItemCarSystemMarkPoints(DirectCast(viewer, IOsiControl)).FunctionMethod()
            For Each channel As IOsiChannel In viewer.OsiChannels
                Assert.IsTrue(channel.RangeXstepped)
                Assert.IsTrue(channel.PointMarked)
            Next
        End Using
    End Sub

    <Test>
    Public Sub FlagInfo_ChoosesWhatTheChannelsShowOfTheirFlags()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim ov As IPointStreamViewerOffline = viewer
            Dim text As New ToolMenuItemCarSystemFlagInfo_Text(ov)
            ' Enabled: channel 1 knows a flag (read from the file's header).
            Assert.IsTrue(text.FunctionEnabled)
            ' All shows every kind of flag info; clicking Text then turns text off, leaving
            ' ellipse and image on every channel.
            Call New ToolMenuItemCarSystemFlagInfo_All(ov).FunctionMethod()
            text.FunctionMethod()
            Assert.IsFalse(text.FunctionChecked)
            For Each channel As IOsiChannel In viewer.OsiChannels
                Assert.AreEqual(OsiFlagParam.Ellipse Or OsiFlagParam.Image, channel.FlagVisible)
            Next
            ' None clears the viewer's flag display.
            Call New ToolMenuItemCarSystemFlagInfo_None(ov).FunctionMethod()
            Assert.AreEqual(OsiFlagParam.None, viewer.FlagVisible)
        End Using
    End Sub

    <Test>
    Public Sub CopyClipMenu_HandsTheDrawnTrendToTheClipboard()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim fileManager As New PointStreamViewerFileManager(New FileManagerData("", "", "", New String() {}, True, 20), viewer)
            ' Mono's clipboard gives no image back: the image the file manager hands to it is checked.
            Dim clip As Bitmap = Nothing
            ' The handler keeps the image the file manager passes on, and more than 10 red or blue
            ' pixels show that the trend was drawn into it.
            AddHandler fileManager._FileCopyClip, Sub(s, e) clip = e.Image
            Call New ToolMenuItemCarSystemFileCopyClip(fileManager, viewer).FunctionMethod()
            Assert.IsNotNull(clip)
            Assert.Greater(TrendPixels(clip), 10)
        End Using
    End Sub

    <Test>
    Public Sub PrintPreviewMenu_ShowsThePrintedTrendInAPreview()
        ' Without a printer the test ends as inconclusive rather than failed.
        Assume.That(Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0, "Mono previews only for an installed printer (.ci/run adds one)")
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            Dim fileManager As New PointStreamViewerFileManager(New FileManagerData("", "", "", New String() {}, True, 20), viewer)
            ' pixels stays -1 until a previewed print begins, so the closer knows when the pages
            ' have been drawn.
            Dim pixels As Integer = -1, closed As Boolean
            AddHandler fileManager._FilePrintBegin, Sub(s, e) If e.PrintPreviewed Then pixels = TrendPixels(e.PrintImageArray(0))
            AddHandler fileManager._FilePreviewClosed, Sub(s, e) closed = True
            ' The modal preview is closed once its pages are drawn.
            Dim preview As PrintPreviewDialog = Nothing
            ' A Windows Forms timer ticks on the UI thread inside the modal preview's message
            ' loop. That lets it find and close the dialog while FunctionMethod is still blocked.
            Dim closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        preview = Application.OpenForms.OfType(Of PrintPreviewDialog)().FirstOrDefault()
                                        ' The timer is stopped before Close, so no later tick
                                        ' closes the dialog again.
                                        If preview IsNot Nothing AndAlso pixels >= 0 Then closer.Stop() : preview.Close()
                                    End Sub
            closer.Start()
            Call New ToolMenuItemCarSystemFilePreview(fileManager, viewer).FunctionMethod()
            Assert.IsNotNull(preview)
            Assert.Greater(pixels, 10)
            Assert.IsTrue(closed)
        End Using
    End Sub

    <Test>
    Public Sub ShowCursors_DrawsTheCursorAtTheMouseIntoTheCopiedTrend()
        Dim form As Form = Nothing
        Dim viewer = ShowLoadedViewer(form)
        Using form
            ' Channel 2 chosen as in the channel selector; the mouse over the middle of the chart,
            ' at the second sample (1000 ms of 0..2000).
            viewer.SelectChannel(viewer.OsiChannel(1))
            ' The form is moved on screen so the cursor position set below falls on the viewer.
            form.Location = New Point(0, 0)
            ViewerTests.PumpUntil(Function() True)
            ' The middle of the viewer's width corresponds to 1000 ms of 0..2000.
            Cursor.Position = viewer.PointToScreen(New Point(viewer.Width \ 2, viewer.Height \ 2))
            ViewerTests.PumpUntil(Function() True)
            ' Channel 2's values lie above its -10..10 range: blue is drawn only by its cursor.
            Dim blueColumns = Function(b As Bitmap) Enumerable.Range(0, b.Width * b.Height) _
                .Where(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width).ToArgb = Color.Blue.ToArgb) _
                .Select(Function(i) i Mod b.Width).ToList()
            ' Before cursors are shown, no pixel of the 600 x 400 copy is blue.
            Assert.AreEqual(0, blueColumns(viewer.CopyClip(600, 400, Color.White, Nothing)).Count)
            Dim showCursors As New ToolMenuItemCarSystemShowCursors(DirectCast(viewer, IPointStreamViewerOffline))
            showCursors.FunctionMethod()
            Assert.IsTrue(showCursors.FunctionChecked)
            ' The dotted vertical line of the cursor, at x = 1000 of 0..2000 on the 600 pixels.
            Dim columns = blueColumns(viewer.CopyClip(600, 400, Color.White, Nothing))
            ' A dotted vertical line of more than 100 pixels, all in column 1000 / 2000 × 600 =
            ' 300.
            Assert.Greater(columns.Count, 100)
            Assert.AreEqual(New Integer() {300}, columns.Distinct().ToArray())
        End Using
    End Sub

    <Test>
    Public Sub HistoryScrollBar_ShowsOlderSamplesOfAnOnlineViewer_ThenTheLiveOnes()
        Dim viewer As New DaldatorPointStreamTrendViewerOnline With {.Dock = DockStyle.Fill}
        Dim scrollBar As New DaldatorOsiScrollBarHistory With {.Dock = DockStyle.Bottom}
        Using form As New Form With {.Size = New Size(900, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
            form.Controls.Add(viewer)
            form.Controls.Add(scrollBar)
            form.Show()
            ' A 1 s window that keeps 10 s of history; 3 s of samples, one every 100 ms.
            viewer.Open(New OpenOnlineData(1, 1000, {New RangeF(0, 100)}, {"C"}, pointHistoryInterval:=10000))
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Dim start As Date = channel.RangeXstartDate
            ' 31 samples, i = 0 to 30, at 0 to 3000 ms with value i.
            For i As Integer = 0 To 30
                viewer.SetSample(0, start.AddMilliseconds(i * 100), CSng(i))
            Next
            ' The live window follows the newest sample at 3000 ms.
            Assert.AreEqual(New RangeF(2001, 3001), channel.RangeX)
            ' Joined to the viewer as the explorer does when it selects it.
            scrollBar.SetOsiControl(viewer)
            Assert.IsTrue(scrollBar.HistoryEnabled)
            ' The scroll value is the window's start in ms, so ShowStart gives 0..1000 and a value
            ' of 500 gives 500..1500.
            scrollBar.ShowStart()
            Assert.AreEqual(New RangeF(0, 1000), channel.RangeX)
            scrollBar.Value = 500
            Assert.AreEqual(New RangeF(500, 1500), channel.RangeX)
            ' All 31 points are still held, because 3 s of samples fit in 10 s of history.
            Assert.AreEqual(31, channel.PointCount)
            ' ShowNow returns to the live window.
            scrollBar.ShowNow()
            Assert.AreEqual(New RangeF(2001, 3001), channel.RangeX)
        End Using
    End Sub

    <Test>
    Public Sub HistoryScrollBar_JoinedToAnOnlineViewerGrowsWithTheSamplesStreamingIn()
        Dim viewer As New DaldatorPointStreamTrendViewerOnline With {.Dock = DockStyle.Fill}
        Dim scrollBar As New DaldatorOsiScrollBarHistory With {.Dock = DockStyle.Bottom}
        Using form As New Form With {.Size = New Size(900, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
            form.Controls.Add(viewer)
            form.Controls.Add(scrollBar)
            form.Show()
            viewer.Open(New OpenOnlineData(1, 1000, {New RangeF(0, 100)}, {"C"}, pointHistoryInterval:=10000))
            ' Joined as the explorer does when it selects the viewer, before any sample came.
            scrollBar.SetOsiControl(viewer)
            ' Joined before any sample arrives, the bar has nothing to scroll.
            Assert.AreEqual(0, scrollBar.Maximum)
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Dim start As Date = channel.RangeXstartDate
            For i As Integer = 0 To 30
                viewer.SetSample(0, start.AddMilliseconds(i * 100), CSng(i))
                ' Refresh paints straight away, and each paint brings the bar up to date with the
                ' samples so far.
                viewer.Refresh()
            Next
            ' Each paint of the viewer brings the bar up to the history: 3 s of samples, a 1 s window.
            Assert.AreEqual(3001, scrollBar.Maximum)
            scrollBar.ShowStart()
            Assert.AreEqual(New RangeF(0, 1000), channel.RangeX)
        End Using
    End Sub

    ''' <summary>Points 0, 100 .. 900 ms: the point nearest to 9 ms is the first, not the one whose index is 9.</summary>
    <Test>
    Public Sub OsiChannel_NeighbourPointOfAnXValueIsFoundByTheXOfThePoints()
        Using channel As New OsiChannel()
            ' Ten points with X = i × 100 and Y = i.
            channel.SetPointArray(Enumerable.Range(0, 10).Select(Function(i) New OsiPointF(i * 100, i)).ToArray())
            ' 9 ms is nearest the point at 0, index 0, and 880 ms is nearest 900, index 9. The
            ' lookup goes by the points' X, not by index.
            Assert.AreEqual(0.0, channel.GetNeighborPointIndex(9))
            Assert.AreEqual(9.0, channel.GetNeighborPointIndex(880))
        End Using
    End Sub

    <Test>
    Public Sub OsiChannel_ANewChannelTakesAPenColour()
        Using channel As New OsiChannel()
            Assert.IsTrue(channel.SetPenColor(Color.Red))
            Assert.AreEqual(Color.Red.ToArgb, channel.PenColor.ToArgb)
            ' Setting the channel's pen leaves the shared stock black pen unchanged.
            Assert.AreEqual(Color.Black.ToArgb, Pens.Black.Color.ToArgb)
        End Using
    End Sub

    ''' <summary>24 channels, more than the 23 default pens, none given a pen: the last one draws in the default channel colour.</summary>
    <Test>
    Public Sub OsiControl_OpensMoreChannelsThanDefaultPensWithoutGivenPens()
        Dim ranges As RangeF() = Enumerable.Repeat(New RangeF(0, 100), 24).ToArray()
        ' New Pen(23) {} gives 24 empty entries, so no channel is given a pen.
        Using c As New DaldatorOsiControl(), data As New OsiOnlineData(24, 1000, ranges, penArray:=New Pen(23) {})
            c.Open(data)
            Assert.AreEqual(24, c.OsiChannelCount)
            ' The 24th channel, index 23, falls back to the control's default channel colour.
            Assert.AreEqual(c.DefaultChannelForeColor.ToArgb, c.OsiChannel(23).PenColor.ToArgb)
        End Using
    End Sub

    ''' <summary>A save file that cannot be opened leaves no data logger behind: logging is not reported as running.</summary>
    <Test>
    Public Sub OsiControl_DropsTheDataLoggerWhenItsSaveFileCannotBeOpened()
        ' The path lies in a newly named folder that does not exist, so the log file can't be
        ' opened.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "log.txt")
        Using c As New DaldatorOsiControl(), data As New OsiOnlineData(1, 1000, {New RangeF(0, 100)}, saveFullFilename:=file)
            ' Open throws ArgumentException, and afterwards no logging is reported as running.
            Assert.Throws(Of ArgumentException)(Sub() c.Open(data))
            Assert.IsFalse(c.DataLoggingRunning)
        End Using
    End Sub

    ''' <summary>The shared scale of all channels follows their X window as it moves on with the samples.</summary>
    <Test>
    Public Sub SameScalingChannel_FollowsTheMovingXWindowOfAnOnlineViewer()
        Dim viewer As New DaldatorPointStreamTrendViewerOnline With {.Dock = DockStyle.Fill}
        Using form As New Form With {.Size = New Size(900, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
            form.Controls.Add(viewer)
            form.Show()
            viewer.Open(New OpenOnlineData(1, 1000, {New RangeF(0, 100)}, {"C"}, pointHistoryInterval:=10000))
            Dim channel As IOsiChannel = viewer.OsiChannel(0)
            Dim start As Date = channel.RangeXstartDate
            For i As Integer = 0 To 30
                viewer.SetSample(0, start.AddMilliseconds(i * 100), CSng(i))
                viewer.Refresh()
            Next
            ' After 31 samples with a paint after each, the channel shows its live 2001..3001
            ' window.
            Assert.AreEqual(New RangeF(2001, 3001), channel.RangeX)
            ' The shared-scale channel has the same X range as the moving window.
            Assert.AreEqual(channel.RangeX, viewer.SameScalingChannel(UniqueState.All).RangeX)
        End Using
    End Sub

End Class
