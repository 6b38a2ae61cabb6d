' Exercises the framework's classes one at a time through NUnit: a start/stop timer, a two-thumb
' track bar, language propagation, a time-out with events, the palettes and the user three-colour
' palette with its dialog, the channel control with online and offline data, device commands
' through the Obsolete interfaces, numeric text boxes, a bitmap byte-offset table and a record
' protocol. Each test builds its own objects in Using blocks, and the shared helpers keep no
' state, so nothing carries from one test to the next. Interaction is driven indirectly.
' ShowDialogAndPress answers a modal dialog from a forms timer, and Answering fakes whole
' interfaces through remoting proxies. Refused and the mouse test reach protected handlers by
' reflection. Rendering tests draw into bitmaps and count coloured pixels instead of showing
' windows.
Imports NUnit.Framework

''' <summary>The Framework parts (022, 013, 023, 021) through their own classes.</summary>
<TestFixture>
Public Class FrameworkTests

    ''' <summary>
    ''' A Start after a Stop keeps the sample start date of the first Start, and Reset then brings
    ''' Duration back to zero.
    ''' </summary>
    <Test>
    Public Sub MeasuringStep_ResumeKeepsTheFirstStartDateAndResetClears()
        Dim s As New DALDATOR.Framework.Core.Classes.MeasuringSTEP()
        s.Start()
        Dim first As Date = s.SampleStartDate
        ' The 30 ms sleep gives Stop something to measure, and the floor of 20 asserted next
        ' leaves slack for sleep and clock resolution.
        Threading.Thread.Sleep(30)
        s.Stop()
        Assert.GreaterOrEqual(s.Duration, 20L)
        Assert.LessOrEqual(s.SampleStartDate, s.SampleStopDate)
        ' If this second Start took a new start date, the next assert would fail, because the
        ' clock has moved by at least 30 ms since the first Start.
        s.Start()
        Assert.AreEqual(first, s.SampleStartDate)
        s.Reset()
        Assert.AreEqual(0L, s.Duration)
    End Sub

    <Test>
    Public Sub DoubleTrackBar_StepsKeepLowBelowHighByMinDiff()
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl()
            ' The assertions read these defaults back as low 4 and high 6, two apart.
            t.SetDefaultValues(10, 0, 6, 4, 2)
            ' Neither step is taken: raising low to 5 or lowering high to 5 would leave the thumbs
            ' 1 apart, so both values stay as they were.
            t.IncrementTHUMBLow()
            t.DecrementTHUMBHigh()
            Assert.AreEqual(4, t.ValueLow)
            Assert.AreEqual(6, t.ValueHigh)
            ' The difference step moves both thumbs up together and keeps their gap: 4..6 becomes
            ' 5..7, read back here through InnerRange.
            t.IncrementTHUMBDiff()
            Assert.AreEqual(5, t.InnerRange.Min)
            Assert.AreEqual(7, t.InnerRange.Max)
            ' Widening is allowed, so high goes from 7 to 8 as the gap grows to 3.
            t.IncrementTHUMBHigh()
            Assert.AreEqual(8, t.ValueHigh)
        End Using
    End Sub

    <Test>
    Public Sub DoubleTrackBar_SpanStepsDownWhenLowEqualsHigh()
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl()
            t.SetDefaultValues(10, 0, 6, 4, 2)
            ' The setter lets low rise to equal high, 6 = 6; only a low above high is rejected, as
            ' the next test shows.
            t.ValueLow = 6
            ' With no span left, the difference step lowers both ends together: 6..6 becomes 5..5.
            t.DecrementTHUMBDiff()
            Assert.AreEqual(5, t.ValueLow)
            Assert.AreEqual(5, t.ValueHigh)
        End Using
    End Sub

    <Test>
    Public Sub DoubleTrackBar_RejectsLowAboveHighAndValuesOutsideTheRange()
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl()
            t.SetDefaultValues(10, 0, 6, 4, 2)
            ' Each rejected assignment throws ArgumentException: 7 lies above high 6, 11 lies
            ' above the top of the range, and a MinDiff of 0 is refused.
            Assert.Throws(Of ArgumentException)(Sub() t.ValueLow = 7)
            Assert.Throws(Of ArgumentException)(Sub() t.ValueHigh = 11)
            Assert.Throws(Of ArgumentException)(Sub() t.MinDiff = 0)
            ' A rejected setter leaves the earlier value untouched.
            Assert.AreEqual(4, t.ValueLow)
        End Using
    End Sub

    <Test>
    Public Sub DoubleTrackBar_PaintDrawsTheHighThumbAboveTheLowThumbInTheirColours()
        ' Horizontal orientation is set on a tall, narrow 25 by 266 control, and DrawToBitmap
        ' renders it without showing a window.
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl() With {.Orientation = Windows.Forms.Orientation.Horizontal, .Size = New Drawing.Size(25, 266)},
              image As New Drawing.Bitmap(25, 266)
            t.SetDefaultValues(10, 0, 8, 2)
            t.DrawToBitmap(image, New Drawing.Rectangle(0, 0, 25, 266))
            ' Column 12 is the middle of the 25 pixel width; the rows whose colour exactly matches
            ' a thumb colour mark that thumb's extent.
            Dim high As Integer() = Enumerable.Range(0, 266).Where(Function(y) image.GetPixel(12, y).ToArgb() = Drawing.Color.LightPink.ToArgb()).ToArray()
            Dim low As Integer() = Enumerable.Range(0, 266).Where(Function(y) image.GetPixel(12, y).ToArgb() = Drawing.Color.LightBlue.ToArgb()).ToArray()
            Assert.IsNotEmpty(high)
            Assert.IsNotEmpty(low)
            ' Smaller y is higher on screen, so every pink row lying above every blue row means
            ' the high thumb is drawn above the low one.
            Assert.Less(high.Max(), low.Min())
        End Using
    End Sub

    ''' <summary>
    ''' An empty subclass, so the test calls LanguageProperty's members exactly as that class
    ''' defines them.
    ''' </summary>
    Private Class Caption
        Inherits DALDATOR.Framework.Core.Classes.LanguageProperty
    End Class

    <Test>
    Public Sub LanguageProperty_RaisesForANewLanguageAndOnRequestOnly()
        Dim c As New Caption()
        Dim seen As New List(Of DALDATOR.Core.INTERFACEs.ILanguage)
        AddHandler c._LanguageChanged, Sub(s, e) seen.Add(e.Language)
        Dim language As New DALDATOR.Core.Classes.Language()
        ' Setting the same language a second time raises nothing. PerformLanguageChanged then
        ' raises without any change, which gives the two entries asserted below, both the same
        ' instance.
        c.SetLanguage(language)
        c.SetLanguage(language)
        c.PerformLanguageChanged()
        Assert.AreSame(language, c.Language)
        CollectionAssert.AreEqual(New Object() {language, language}, seen)
    End Sub



    <Test>
    Public Sub TimeOut_StartsCountsAndStopsOnExpiryOrIgnore()
        Using t As New DALDATOR.Framework.Core.Classes.TimeOutClass()
            Dim raised As New List(Of String)
            AddHandler t._ETimeOutExceedBegin, Sub(s, e) raised.Add("begin")
            AddHandler t._ETimeOutExceeding, Sub(s, e) raised.Add("exceeding")
            AddHandler t._ETimeOutExceeded, Sub(s, e) raised.Add("exceeded")
            AddHandler t._ETimeOutIgnored, Sub(s, e) raised.Add("ignored")
            ' Start(40) sets a 40 ms time-out, runs it and raises begin.
            t.Start(40)
            Assert.IsTrue(t.IsRunning)
            ' While the time-out runs, SetTimeOut is refused with a plain Exception;
            ' Assert.Throws(Of Exception) passes only for that exact type, not a subclass.
            Assert.Throws(Of Exception)(Sub() t.SetTimeOut(10))
            ' A parameterless Start on a running instance raises nothing, since the list shows no
            ' second begin before the expiry events.
            t.Start()
            ' 60 ms outlasts the 40 ms time-out, so the check below reports it exceeded; exceeding
            ' and exceeded are the only events recorded between the two begins.
            Threading.Thread.Sleep(60)
            Assert.IsTrue(t.TimeOutExceeded())
            ' After expiry a parameterless Start returns a value that converts to False, and it
            ' raises no begin.
            Assert.IsFalse(CBool(t.Start()))
            t.Start(1000)
            ' Ignore stops the running count and raises ignored, which closes the asserted
            ' sequence.
            t.Ignore()
            Assert.IsFalse(t.IsRunning)
            CollectionAssert.AreEqual(New String() {"begin", "exceeding", "exceeded", "begin", "ignored"}, raised)
        End Using
    End Sub

    <Test>
    Public Sub Palettes_SelectByNameRaisesAndNextWrapsToTheFirst()
        Using p As New DALDATOR.Framework.Core.Classes.DALDATORPalettesClass()
            Dim seen As New List(Of String)
            AddHandler p._ESelectedPaletteChanged, Sub(s, e) seen.Add(p.SelectedPalette.Name)
            ' BRIGHTNESS is selected on construction, and the wrap below shows it is the first
            ' palette.
            Assert.AreEqual("BRIGHTNESS", p.SelectedPalette.Name)
            p.SelectPaletteByName(DALDATOR.Core.Enums.Palettes.FIRE)
            ' Selecting the already selected FIRE a second time raises nothing, so FIRE appears
            ' once in the list.
            p.SelectPaletteByName(DALDATOR.Core.Enums.Palettes.FIRE)
            ' Next after FIRE is GRAYSCALE.
            p.SelectNextPalette()
            p.SelectPaletteByName(DALDATOR.Core.Enums.Palettes.USER)
            ' USER is the last palette, so Next from it wraps to BRIGHTNESS, the first.
            p.SelectNextPalette()
            CollectionAssert.AreEqual(New String() {"FIRE", "GRAYSCALE", "USER", "BRIGHTNESS"}, seen)
        End Using
    End Sub

    <Test>
    Public Sub Palettes_NamedPalettesCarryTheirColourTablesThroughSelectInvertAndNext()
        Using p As New DALDATOR.Framework.Core.Classes.DALDATORPalettesClass()
            For Each palette As DALDATOR.Core.INTERFACEs.IPalette In p.Palettes
                ' Every palette holds 256 rows, and the palette name labels a failing assert.
                Assert.AreEqual(256, palette.ColorByteArray.GetLength(0), palette.Name)
            Next
            p.SelectPaletteByName(DALDATOR.Core.Enums.Palettes.FIRE)
            Assert.AreEqual(Drawing.Color.Black.ToArgb(), p.SelectedPalette.Color(0).ToArgb())
            Assert.AreEqual(Drawing.Color.Yellow.ToArgb(), p.SelectedPalette.Color(255).ToArgb())
            ' Inverting FIRE reverses its rows, so row 0 now holds the yellow that sat at row 255.
            p.SelectedPalette.SetInverted(True)
            Assert.AreEqual(Drawing.Color.Yellow.ToArgb(), p.SelectedPalette.Color(0).ToArgb())
            ' Moving on selects GRAYSCALE, whose row 128 is the grey 128, 128, 128.
            p.SelectNextPalette()
            Assert.AreEqual("GRAYSCALE", p.SelectedPalette.Name)
            Assert.AreEqual(Drawing.Color.FromArgb(128, 128, 128).ToArgb(), p.SelectedPalette.Color(128).ToArgb())
        End Using
    End Sub

    <Test>
    Public Sub Palette_InvertedReversesTheColourRows()
        ' Each row is one palette entry given as red, green and blue, and each column feeds one
        ' colour array.
        Dim table(,) As Byte = {{1, 2, 3}, {4, 5, 6}, {7, 8, 9}}
        Using p As New DALDATOR.Framework.Core.Classes.DALDATORPaletteClass(DALDATOR.Core.Enums.Palettes.FIRE, table)
            ' Inversion reverses the row order: red becomes 7, 4, 1 and entry 2 becomes the first
            ' row, 1, 2, 3, while the image's pixel at y 2 reads 7, 8, 9.
            p.SetInverted(True)
            CollectionAssert.AreEqual(New Byte() {7, 4, 1}, p.RedArray)
            Assert.AreEqual(Drawing.Color.FromArgb(1, 2, 3).ToArgb(), p.Color(2).ToArgb())
            Assert.AreEqual(Drawing.Color.FromArgb(7, 8, 9).ToArgb(), p.Image.GetPixel(0, 2).ToArgb())
            ' Undoing the inversion gives the rows back in table order, so blue reads 3, 6, 9.
            p.SetInverted(False)
            CollectionAssert.AreEqual(New Byte() {3, 6, 9}, p.BlueArray)
        End Using
    End Sub

    <Test>
    Public Sub User3ColorPalette_ThresholdChangeRecoloursTheUserPalette()
        Using p As New DALDATOR.Framework.Core.Classes.DALDATORPalettesClass()
            ' The user palette is the last entry of Palettes.
            Dim user As DALDATOR.Core.INTERFACEs.IPalette = p.Palette(p.Palettes.Length - 1)
            ' Under the starting threshold, entry 30 is pure blue.
            Assert.AreEqual(Drawing.Color.FromArgb(0, 0, 255).ToArgb(), user.Color(30).ToArgb())
            ' The reference taken before this change already returns green at entry 30 after it,
            ' so the same palette object is recoloured; the ends stay black and white.
            p.User3ColorPalette.SetThresholdRange(New DALDATOR.Core.Structures.Range(1, 9))
            Assert.AreEqual(Drawing.Color.FromArgb(0, 255, 0).ToArgb(), user.Color(30).ToArgb())
            Assert.AreEqual(Drawing.Color.Black.ToArgb(), user.Color(0).ToArgb())
            Assert.AreEqual(Drawing.Color.White.ToArgb(), user.Color(255).ToArgb())
            ' A range whose two ends are equal is refused with ExNullParamException.
            Assert.Throws(Of DALDATOR.Core.Classes.ExNullParamException)(Sub() p.User3ColorPalette.SetThresholdRange(New DALDATOR.Core.Structures.Range(5, 5)))
        End Using
    End Sub

    ''' <summary>Shows the palettes' dialog, sets a threshold in it and presses the named button.</summary>
    Private Shared Function ShowDialogAndPress(p As DALDATOR.Core.INTERFACEs.IPalettes, button As String) As Windows.Forms.DialogResult
        ' ShowUser3ColorPaletteDialog blocks until the dialog closes. A forms timer does the
        ' pressing instead, because its ticks are run by the dialog's own message loop on this
        ' thread.
        Using t As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim d = Windows.Forms.Application.OpenForms.OfType(Of DALDATOR.Framework.Core.Classes.User3ColorPaletteDialog)().FirstOrDefault()
                                   ' Ticks that come before the dialog exists or is visible do
                                   ' nothing, and polling goes on every 50 ms until it is shown.
                                   If d Is Nothing OrElse Not d.Visible Then Exit Sub
                                   ' The timer stops first, so only this tick acts, even if
                                   ' pressing the button takes longer than the interval.
                                   t.Stop()
                                   ' Cancel must undo the threshold 2..8 set here, and Ok must
                                   ' keep it.
                                   d.User3ColorPalette.SetThresholdRange(New DALDATOR.Core.Structures.Range(2, 8))
                                   ' Find searches nested controls by name, and pressing the first
                                   ' match closes the dialog with that button's result.
                                   CType(d.Controls.Find(button, True)(0), Windows.Forms.Button).PerformClick()
                               End Sub
            t.Start()
            ' The timer is already running when the blocking call starts the dialog's loop.
            Return p.ShowUser3ColorPaletteDialog()
        End Using
    End Function

    <Test>
    Public Sub User3ColorPaletteDialog_CancelRestoresAndOkKeepsTheThreshold()
        Using p As New DALDATOR.Framework.Core.Classes.DALDATORPalettesClass()
            Dim user As DALDATOR.Core.INTERFACEs.IPalette = p.Palette(p.Palettes.Length - 1)
            ' Cancel gives back the starting threshold 4..6 and the blue at entry 60 that goes
            ' with it, discarding the 2..8 set inside the dialog.
            Assert.AreEqual(Windows.Forms.DialogResult.Cancel, ShowDialogAndPress(p, "Button_Cancel"))
            Assert.AreEqual(New DALDATOR.Core.Structures.Range(4, 6), p.User3ColorPalette.User3ColorPaletteData.ThresholdRange)
            Assert.AreEqual(Drawing.Color.FromArgb(0, 0, 255).ToArgb(), user.Color(60).ToArgb())
            ' Ok keeps 2..8, and entry 60 turns green.
            Assert.AreEqual(Windows.Forms.DialogResult.OK, ShowDialogAndPress(p, "Button_Ok"))
            Assert.AreEqual(New DALDATOR.Core.Structures.Range(2, 8), p.User3ColorPalette.User3ColorPaletteData.ThresholdRange)
            Assert.AreEqual(Drawing.Color.FromArgb(0, 255, 0).ToArgb(), user.Color(60).ToArgb())
        End Using
    End Sub

    <Test>
    Public Sub PalettesControl_GivesTheDialogResultOfTheUserPaletteDialog()
        Using c As New DALDATOR.Framework.Core.Classes.DALDATORPalettesControl()
            ' The control goes through the same IPalettes helper, so it must open the same dialog
            ' and pass that dialog's result straight back.
            Assert.AreEqual(Windows.Forms.DialogResult.OK, ShowDialogAndPress(c, "Button_Ok"))
        End Using
    End Sub

    <Test>
    Public Sub ImpacosiControl_OpensAOneChannelOnlineDataSetAndRaisesChannelsCreatedAndSampled()
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl()
            Dim raised As New List(Of String)
            AddHandler c._ChannelsCreated, Sub(s, e) raised.Add("created")
            AddHandler c._Sampled, Sub(s, e) raised.Add("sampled")
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(1, 1000, {New DALDATOR.Core.Structures.RangeF(0, 100)})
                ' Open raises _ChannelsCreated, and a sample set on a channel afterwards raises
                ' _Sampled on the control, in that order.
                c.Open(data)
                Assert.AreEqual(1, c.OsiChannelCount)
                c.OsiChannels.Item(0).SetSample(42)
                CollectionAssert.AreEqual(New String() {"created", "sampled"}, raised)
            End Using
        End Using
    End Sub

    <Test>
    Public Sub ImpacosiControl_OpensTwoChannelOnlineAndOfflineDataOnTheLeftSharedScaleAndDraws()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 500)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                ' Both channels end on the left shared scale, and that scale, rather than a
                ' channel, starts as the selected one.
                Dim leftScale As DALDATOR.Core.INTERFACEs.IOsiChannel = c.SameScalingChannel(DALDATOR.Core.Enums.UniqueState.Left)
                Assert.AreSame(leftScale, c.SelectedChannel)
                Assert.AreEqual(2, c.OsiChannelCount(DALDATOR.Core.Enums.UniqueState.Left))
                ' On the shared scale, channel 0 reports the 0..500 of channel 1 rather than its
                ' own 0..100.
                Assert.AreEqual(New DALDATOR.Core.Structures.RangeF(0, 500), c.OsiChannels.Item(0).RangeY)
                c.OsiChannels.Item(0).SetSample(42)
                c.OsiChannels.Item(1).SetSample(420)
                ' Only the returned bitmap is checked: rendering with samples on both channels
                ' must not fail.
                Using image As Drawing.Bitmap = c.CopyChannelsTotalViewClip(300, 200)
                    Assert.IsNotNull(image)
                End Using
            End Using
        End Using
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Dim start As Date = Date.Now
            ' Offline data over a five-second window from now, with the same two ranges, must make
            ' the same choice of selected scale.
            Using data As New DALDATOR.Core.Classes.OsiOfflineData("", 2, 0, start, start.AddSeconds(5), ranges)
                c.Open(data)
                Assert.AreSame(c.SameScalingChannel(DALDATOR.Core.Enums.UniqueState.Left), c.SelectedChannel)
                Using image As Drawing.Bitmap = c.CopyClip(300, 200, Drawing.Color.White, Nothing)
                    Assert.IsNotNull(image)
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>Counts the pixels of an image that have the given colour.</summary>
    Private Shared Function CountPixels(image As Drawing.Bitmap, colour As Drawing.Color) As Integer
        ' Pixels are matched on exact ARGB, so anti-aliased or blended pixels of a colour are not
        ' counted.
        Dim count As Integer = 0
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                If image.GetPixel(x, y).ToArgb() = colour.ToArgb() Then count += 1
            Next
        Next
        Return count
    End Function

    <Test>
    Public Sub ImpacosiControl_PaintDrawsTheTrendsOfItsChannels()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 100)}
        Dim pens As Drawing.Pen() = {New Drawing.Pen(Drawing.Color.Red), New Drawing.Pen(Drawing.Color.Blue)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges, penArray:=pens)
                c.Open(data)
                Dim start As Date = Date.Now
                ' Each channel gets 45 samples, 100 ms apart over 4.4 s. Channel 0 climbs from 20
                ' to 64 and channel 1 falls from 80 to 36, both inside 0..100.
                For i As Integer = 0 To 44
                    c.SetSample(0, start.AddMilliseconds(100 * i), 20 + i)
                    c.SetSample(1, start.AddMilliseconds(100 * i), 80 - i)
                Next
                Using image As Drawing.Bitmap = c.CopyClip(300, 200, Drawing.Color.White, Nothing)
                    ' More than 20 pixels in each pen colour over the white background shows that
                    ' both trends were drawn with their own pens.
                    Assert.Greater(CountPixels(image, Drawing.Color.Red), 20)
                    Assert.Greater(CountPixels(image, Drawing.Color.Blue), 20)
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The history the temperature-correction menu item reloads (the explorer's reload copies an online viewer's
    ''' history through CopyHistory; the explorer itself is left out: its teardown now and then crashes the test agent).
    ''' </summary>
    <Test>
    Public Sub TemperatureCorrection_TheHistoryOfAnOnlineViewerShowsItsValuesCorrectedForWavelengthAndEmissivity()
        Using online As New DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerOnline(),
              data As New DALDATOR.Core.Classes.OsiOnlineData(1, 1000, {New DALDATOR.Core.Structures.RangeF(0, 2000)})
            online.Open(data)
            Dim start As Date = Date.Now
            ' This first sample, 1000, is the value the correction changes.
            online.OsiChannel(0).SetSample(start, 1000)
            online.OsiChannel(0).SetSample(start.AddMilliseconds(100), 8888) ' OVER stays a flag
            ' The correction data is set after the samples, so it must apply to values already
            ' held when the history is copied.
            online.SetTemperatureCorrectionData(2.3525562F, 50)
            Using history As DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerHistory = CType(online.CopyHistory(), DALDATOR.Core.Classes.DaldatorPointStreamTrendViewerHistory)
                ' The copied history's first point reads 1214.68, within 0.01, as the corrected
                ' value of 1000.
                Assert.AreEqual(1214.68F, history.OsiChannel(0).Points(0, False, 0.0).Y, 0.01F)
                Assert.AreEqual(8888.0F, history.OsiChannel(0).Points(1, False, 0.0).Y)
            End Using
            ' The online viewer keeps the raw 1000, so only the copy is corrected.
            Assert.AreEqual(1000.0F, online.OsiChannel(0).Points(0, False, 0.0).Y)
        End Using
    End Sub

    ''' <summary>Answers an interface's calls with a function of the member's name and arguments.</summary>
    Private Class Answering
        Inherits Runtime.Remoting.Proxies.RealProxy
        ''' <summary>
        ''' Turns a member name and argument array into the call's return value.
        ''' </summary>
        Private ReadOnly _answer As Func(Of String, Object(), Object)
        Public Sub New(type As Type, answer As Func(Of String, Object(), Object))
            MyBase.New(type)
            _answer = answer
        End Sub
        ''' <summary>
        ''' Every call on the transparent proxy arrives here. Property reads come through as get_
        ''' followed by the property name, which the lambdas below match on.
        ''' </summary>
        Public Overrides Function Invoke(msg As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim c As Runtime.Remoting.Messaging.IMethodCallMessage = CType(msg, Runtime.Remoting.Messaging.IMethodCallMessage)
            ' The answer becomes the call's return value, with no out arguments.
            Return New Runtime.Remoting.Messaging.ReturnMessage(_answer(c.MethodName, c.Args), Nothing, 0, c.LogicalCallContext, c)
        End Function
    End Class

    ''' <summary>A pyrometer at address 01 (the old device interface) whose terminal answers every command with reply and notes what it was sent.</summary>
    Private Shared Function Pyrometer(reply As String, sent As List(Of String)) As DALDATOR.Core.Obsolete.INTERFACEs.IDevice
        ' The terminal answers any call, whatever its name. It records the first argument as the
        ' command and returns a protocol object for that command already holding reply. A call
        ' with no arguments would fail on args(0).
        Dim terminal As Object = New Answering(GetType(DALDATOR.Core.Obsolete.INTERFACEs.ITerminal),
            Function(name, args)
                sent.Add(CStr(args(0)))
                Dim protocol As New DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass(CStr(args(0)))
                protocol.SetRecievedData(reply)
                Return protocol
            End Function).GetTransparentProxy()
        ' The device proxy answers only its Terminal and Address getters, and every other member
        ' returns Nothing.
        Return CType(New Answering(GetType(DALDATOR.Core.Obsolete.INTERFACEs.IDevice),
            Function(name, args) If(name = "get_Terminal", terminal, If(name = "get_Address", CObj("01"), Nothing))).GetTransparentProxy(), DALDATOR.Core.Obsolete.INTERFACEs.IDevice)
    End Function

    <Test>
    Public Sub PyrometerID_TakesTheDeviceFromTheVeReplyAndMinusOneFromARefusal()
        Dim sent As New List(Of String)
        ' Value comes from the first two characters of the reply, here 81, and Device is asserted
        ' from the same reply.
        Using id As New DALDATOR.Framework.Core.Classes.Pyrom.ID(Pyrometer("811205", sent))
            Assert.AreEqual("81", id.Value)
            Assert.AreEqual(DALDATOR.Core.Enums.DEVICE.PI6000, id.Device)
        End Using
        ' A refusing reply yields -1 as Value.
        Using id As New DALDATOR.Framework.Core.Classes.Pyrom.ID(Pyrometer("no", sent))
            Assert.AreEqual("-1", id.Value)
        End Using
        ' Three commands are sent across the two ID objects, each one the device address 01
        ' followed by ve.
        CollectionAssert.AreEqual(New String() {"01ve", "01ve", "01ve"}, sent)
    End Sub

    <Test>
    Public Sub PyrometerPaStSu_StandOnADeviceAndAnswerNothingWithoutAskingIt()
        Dim sent As New List(Of String)
        Dim device As DALDATOR.Core.Obsolete.INTERFACEs.IDevice = Pyrometer("811205", sent)
        ' None of these three sends a command: construction and the reads below leave sent empty.
        Using p As New DALDATOR.Framework.Core.Classes.Pyrom.pa(device),
              t As New DALDATOR.Framework.Core.Classes.Pyrom.st(device),
              u As New DALDATOR.Framework.Core.Classes.Pyrom.su(device)
            Assert.IsNull(p.T90)
            Assert.IsNull(t.Value)
            Assert.IsFalse(u.xAvailable)
            ' xAvailable is False while Available is True, and neither asks the device.
            Assert.IsTrue(u.Available)
        End Using
        Assert.AreEqual(0, sent.Count)
    End Sub

    <Test>
    Public Sub PyromUnit_AWriteTheDeviceRefusesFailsAndAnAcceptedOneDoesNot()
        Using unit As New DALDATOR.Core.Classes.Pyrom.Unit(Pyrometer("no", New List(Of String)))
            ' With the reply no, writing the unit throws; Assert.Catch accepts any exception type.
            Assert.Catch(Sub() unit.Value = DALDATOR.Core.Enums.TempUnit.F)
        End Using
        Using unit As New DALDATOR.Core.Classes.Pyrom.Unit(Pyrometer("ok", New List(Of String)))
            ' With the reply ok, the same write completes.
            Assert.DoesNotThrow(Sub() unit.Value = DALDATOR.Core.Enums.TempUnit.F)
        End Using
    End Sub

    ''' <summary>Types key into a numeric text box; True when the box refused it.</summary>
    Private Shared Function Refused(box As DALDATOR.Core.Classes.TextBoxNum, key As Char) As Boolean
        ' Handled comes back True when the box swallowed the key.
        Dim e As New Windows.Forms.KeyPressEventArgs(key)
        ' OnKeyPress is protected, so it is reached by reflection. Invoke dispatches virtually, so
        ' the box's own override runs.
        GetType(DALDATOR.Core.Classes.TextBoxNum).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {e})
        Return e.Handled
    End Function

    <Test>
    Public Sub TextBoxInt_TakesDigitsOnlyAndMarksAValueOutsideItsRange()
        Using b As New DALDATOR.Framework.Core.Classes.TextBoxInt()
            ' Digits pass, while letters and the decimal point are refused.
            Assert.IsFalse(Refused(b, "5"c))
            Assert.IsTrue(Refused(b, "a"c))
            Assert.IsTrue(Refused(b, "."c))
            ' 7 lies in the box's range and turns it light green. 12 lies outside and turns it
            ' light pink, yet value still returns 12.
            b.Setvalue(7)
            Assert.AreEqual(Drawing.Color.LightGreen, b.BackColor)
            b.Setvalue(12)
            Assert.AreEqual(Drawing.Color.LightPink, b.BackColor)
            Assert.AreEqual(12.0, b.value)
        End Using
    End Sub

    <Test>
    Public Sub TextBoxF_ShowsOneDecimalAndRefusesASecondSeparator()
        Using f As New DALDATOR.Framework.Core.Classes.TextBoxF()
            ' The value is held to one decimal, so 3.14159 reads back as 3.1.
            f.Setvalue(3.14159)
            Assert.AreEqual(3.1, f.value, 0.000001)
            Assert.AreEqual(Drawing.Color.LightGreen, f.BackColor)
            ' The caret is placed at the end, after the separator already in the text, so the next
            ' dot would be a second one.
            f.Select(f.Text.Length, 0)
            Assert.IsTrue(Refused(f, "."c))
            Assert.IsTrue(Refused(f, "x"c))
            ' After Setvalue(0), a dot is accepted again.
            f.Setvalue(0)
            Assert.IsFalse(Refused(f, "."c))
            ' -0.1 lies outside the range and turns the box light pink.
            f.Setvalue(-0.1)
            Assert.AreEqual(Drawing.Color.LightPink, f.BackColor)
        End Using
    End Sub

    ''' <summary>_ChannelsCreated opens the data logger on the online data's save file, _Sampled writes each sample, _Closed releases it.</summary>
    <Test>
    Public Sub ImpacosiControl_LogsEachSampleOfAnOnlineDataSetToItsSaveFileUntilClosed()
        ' A fresh temp file name for each run means no earlier run leaves lines to read.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl()
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(1, 1000, {New DALDATOR.Core.Structures.RangeF(0, 100)}, saveFullFilename:=file)
                c.Open(data)
                ' Open starts the logger because the data carries a save file name.
                Assert.IsTrue(c.DataLoggingRunning)
                Dim start As Date = Date.Now
                c.OsiChannels.Item(0).SetSample(start, 42)
                c.OsiChannels.Item(0).SetSample(start.AddMilliseconds(100), 43)
                ' Close stops logging before the file is read below.
                c.Close()
                Assert.IsFalse(c.DataLoggingRunning)
            End Using
        End Using
        ' Only the lines with a separator are sample records, and any other lines are skipped.
        Dim samples As String()() = IO.File.ReadAllLines(file).Where(Function(l) l.Contains(";")).Select(Function(l) l.Split(";"c)).ToArray()
        ' The file is deleted before the asserts, so a failing assert still leaves no file behind.
        IO.File.Delete(file)
        ' Field 0 counts the samples from 1, field 1 is 1 for both, and field 3 holds the value.
        ' Field 2 depends on the clock and is checked separately.
        CollectionAssert.AreEqual(New String() {"1;1;42", "2;1;43"}, samples.Select(Function(f) f(0) & ";" & f(1) & ";" & f(3)))
        ' Field 2 of the two records must differ by exactly the 100 ms between their sample dates.
        Assert.AreEqual(100, CInt(samples(1)(2)) - CInt(samples(0)(2)))
    End Sub

    <Test>
    Public Sub ImpacosiControl_HandsItsLanguageOnToEveryChannelAndSharedScale()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 500)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl()
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                Dim language As New DALDATOR.Core.Classes.Language()
                ' AreSame checks identity, so the very same language instance must reach channel 1
                ' and the shared scale of all channels.
                c.SetLanguage(language)
                Assert.AreSame(language, CType(c.OsiChannel(1), DALDATOR.Core.INTERFACEs.ILanguageProperty).Language)
                Assert.AreSame(language, CType(c.SameScalingChannel(DALDATOR.Core.Enums.UniqueState.All), DALDATOR.Core.INTERFACEs.ILanguageProperty).Language)
            End Using
        End Using
    End Sub

    ''' <summary>The channels lie on top of each other: a mouse message that one of them or the control gets (_EWindowsMessageCreated) is handed to the rest.</summary>
    <Test>
    Public Sub ImpacosiControl_HandsAMouseMessageOfTheControlOrAChannelToTheOthers()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 500)}
        ' WndProc is protected on Control, so it is fetched once from the base type and invoked on
        ' each target; the call dispatches to any override.
        Dim wndProc As Reflection.MethodInfo = GetType(Windows.Forms.Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                Dim moved As New List(Of String)
                AddHandler c.MouseMove, Sub(s, e) moved.Add("control " & e.X)
                AddHandler CType(c.OsiChannel(0), Windows.Forms.Control).MouseMove, Sub(s, e) moved.Add("channel0 " & e.X)
                AddHandler CType(c.OsiChannel(1), Windows.Forms.Control).MouseMove, Sub(s, e) moved.Add("channel1 " & e.X)
                ' &H200 is the Windows mouse-move message. Its lParam packs X in the low word and
                ' Y in the high word, so 10 gives X 10 and Y 0.
                wndProc.Invoke(c, New Object() {Windows.Forms.Message.Create(IntPtr.Zero, &H200, IntPtr.Zero, New IntPtr(10))})
                wndProc.Invoke(c.OsiChannel(0), New Object() {Windows.Forms.Message.Create(IntPtr.Zero, &H200, IntPtr.Zero, New IntPtr(20))})
                ' The receiver comes last. A message sent to the control reaches channel 0 and
                ' channel 1 before the control's own handler. One sent to channel 0 reaches the
                ' control and channel 1 before channel 0's handler.
                CollectionAssert.AreEqual(New String() {"channel0 10", "channel1 10", "control 10", "control 20", "channel1 20", "channel0 20"}, moved)
            End Using
        End Using
    End Sub

    ''' <summary>Close called from a worker thread while the control sits in a form runs the release on the form's thread.</summary>
    <Test>
    Public Sub ImpacosiControl_ClosedFromAWorkerThreadReleasesItsChannels()
        Using f As New Windows.Forms.Form(), c As New DALDATOR.Framework.Core.Classes.ImpacosiControl()
            f.Controls.Add(c)
            ' Reading Handle creates the control's window on this thread before the worker starts.
            Dim handle As IntPtr = c.Handle
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(1, 1000, {New DALDATOR.Core.Structures.RangeF(0, 100)})
                c.Open(data)
                Dim closed As Boolean = False
                Dim worker As New Threading.Thread(Sub() closed = c.Close()) With {.IsBackground = True}
                worker.Start()
                Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                ' This thread pumps messages while it waits, so work handed to the form's thread
                ' can run. The 10 s cap keeps a hang from stalling the run, and the asserts then
                ' fail.
                While worker.IsAlive AndAlso watch.ElapsedMilliseconds < 10000
                    Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(5)
                End While
                Assert.IsTrue(closed)
                Assert.AreEqual(0, c.OsiChannelCount)
            End Using
        End Using
    End Sub

    ''' <summary>A save file that cannot be opened leaves no data logger behind: logging is not reported as running.</summary>
    <Test>
    Public Sub ImpacosiControl_DropsTheDataLoggerWhenItsSaveFileCannotBeOpened()
        ' The directory named by the new GUID does not exist, so the save file cannot be created.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "log.txt")
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl()
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(1, 1000, {New DALDATOR.Core.Structures.RangeF(0, 100)}, saveFullFilename:=file)
                ' Open itself throws ArgumentException for the unopenable file.
                Assert.Throws(Of ArgumentException)(Sub() c.Open(data))
                Assert.IsFalse(c.DataLoggingRunning)
            End Using
        End Using
    End Sub

    ''' <summary>A narrower X zoom is a zoom in: the channel sync does not report it as a move as well.</summary>
    <Test>
    Public Sub ImpacosiControl_ReportsANarrowerXzoomAsZoomInOnly()
        Dim start As Date = Date.Now
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOfflineData("", 1, 0, start, start.AddSeconds(5), {New DALDATOR.Core.Structures.RangeF(0, 100)})
                c.Open(data)
                Dim zoom As DALDATOR.Core.INTERFACEs.IZoomControl = c
                Dim raised As New List(Of String)
                AddHandler zoom._ZoomIn, Sub(s, e) raised.Add("in")
                AddHandler zoom._ZoomOut, Sub(s, e) raised.Add("out")
                AddHandler zoom._ZoomMoved, Sub(s, e) raised.Add("moved")
                ' The X zoom is narrowed to the first half of its current width, starting from 0.
                zoom.SetRangeXzoom(New DALDATOR.Core.Structures.RangeF(0, zoom.RangeXzoom.Max / 2))
                ' Contains and DoesNotContain are used instead of an exact list, so the test
                ' checks only for in and against moved.
                CollectionAssert.Contains(raised, "in")
                CollectionAssert.DoesNotContain(raised, "moved")
            End Using
        End Using
    End Sub

    ''' <summary>A SelectedChannelChanging handler that sets Cancel keeps the selection as it was.</summary>
    <Test>
    Public Sub ImpacosiControl_KeepsTheSelectionWhenAChangingHandlerCancels()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 100)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                Dim before As DALDATOR.Core.INTERFACEs.IOsiChannel = c.SelectedChannel
                Dim changed As Integer = 0
                ' Every change is cancelled from the Changing handler.
                AddHandler c._SelectedChannelChanging, Sub(s, e) e.Cancel = True
                AddHandler c._SelectedChannelChanged, Sub(s, e) changed += 1
                c.SelectChannel(c.OsiChannel(1))
                Assert.AreSame(before, c.SelectedChannel)
                ' The refused channel is also left unselected, and the Changed handler never
                ' fires.
                Assert.IsFalse(c.OsiChannel(1).Selected)
                Assert.AreEqual(0, changed)
            End Using
        End Using
    End Sub

    ''' <summary>With the X ranges not synchronized, a spread sample fits each channel's spread to its own X range.</summary>
    <Test>
    Public Sub ImpacosiControl_SpreadsEachChannelOverItsOwnXrange()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 100)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                ' Synchronization is switched off before channel 1 gets its own X range, 60000
                ' wide.
                c.SetRangeXsynchronized(False)
                Dim second As DALDATOR.Core.INTERFACEs.ICarSystem = DirectCast(c.OsiChannel(1), DALDATOR.Core.INTERFACEs.ICarSystem)
                second.SetRangeX(New DALDATOR.Core.Structures.RangeF(0, 60000))
                ' The sample goes to channel 0 only, yet channel 1's X range is refitted too.
                c.SpreadSample(0, Date.Now, 42)
                ' The spread takes back all of the range that has not yet elapsed since the channel's start.
                Assert.Less(second.RangeX.Max, 1000)
            End Using
        End Using
    End Sub

    ''' <summary>Disposing the all-channels list lets go of its entries: the channels and shared scales it lists stay with the control.</summary>
    <Test>
    Public Sub ImpacosiControl_DisposingItsAllChannelsListLeavesTheChannelsAlive()
        Dim ranges As DALDATOR.Core.Structures.RangeF() = {New DALDATOR.Core.Structures.RangeF(0, 100), New DALDATOR.Core.Structures.RangeF(0, 100)}
        Using c As New DALDATOR.Framework.Core.Classes.ImpacosiControl() With {.Size = New Drawing.Size(300, 200)}
            Using data As New DALDATOR.Core.Classes.OsiOnlineData(2, 1000, ranges)
                c.Open(data)
                Dim first As Windows.Forms.Control = DirectCast(c.OsiChannel(0), Windows.Forms.Control)
                ' IsDisposed on a channel and on the shared scale, together with the unchanged
                ' count of 2, show that the entries outlive the list.
                c.AllOsiChannels.Dispose()
                Assert.IsFalse(first.IsDisposed)
                Assert.IsFalse(DirectCast(c.SameScalingChannel(DALDATOR.Core.Enums.UniqueState.All), Windows.Forms.Control).IsDisposed)
                Assert.AreEqual(2, c.OsiChannelCount)
            End Using
        End Using
    End Sub

    ''' <summary>Each pixel takes three bytes (B, G, R), so the offsets step by three in both row orders.</summary>
    <Test>
    Public Sub BitmapPixelIndArray_StepsThreeBytesPerPixelInBothRowOrders()
        ' The grid is two pixels by two rows, and the third argument selects bottom-up row order.
        Dim topDown As New DALDATOR.Framework.Core.Classes.BitmapPixelIndArray(2, 2, False)
        Dim bottomUp As New DALDATOR.Framework.Core.Classes.BitmapPixelIndArray(2, 2, True)
        ' Top-down, the rows give 0, 3 and then 6, 9: a row of two pixels is 6 bytes, with no
        ' padding to a multiple of four.
        CollectionAssert.AreEqual(New Integer() {0, 3, 6, 9}, topDown.Cast(Of DALDATOR.Framework.Core.Classes.BitmapByteIndex)().Select(Function(i) i.Index).ToArray())
        ' Bottom-up, the second row's offsets come first: 6, 9, then 0, 3.
        CollectionAssert.AreEqual(New Integer() {6, 9, 0, 3}, bottomUp.Cast(Of DALDATOR.Framework.Core.Classes.BitmapByteIndex)().Select(Function(i) i.Index).ToArray())
    End Sub

    ''' <summary>The record protocol enumerates its items through IEnumerable(Of Object).</summary>
    <Test>
    Public Sub RecordProtocol_EnumeratesItsItemsAsObjects()
        Dim p As New DALDATOR.Framework.Core.Classes.DALDATORRecordProtocolClass()
        ' The item goes in through the non-generic IList, and the one string added must come back
        ' as the only item when enumerated as IEnumerable(Of Object).
        CType(p, System.Collections.IList).Add("a")
        Dim seen As New List(Of Object)
        For Each o As Object In CType(p, IEnumerable(Of Object))
            seen.Add(o)
        Next
        CollectionAssert.AreEqual(New Object() {"a"}, seen)
    End Sub

End Class
