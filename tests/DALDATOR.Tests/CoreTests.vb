' Exercises DALDATOR.Core's classes through the calls other parts make: averaging and rate
' builders, pyrometer temperature and emissivity helpers, curve fitting for lookup tables, range
' mapping, switch contacts, protocol copies, the Osi viewer data model, bitmaps, languages, worker
' threads, input controls, file helpers and a download client. Tests that need files create a
' uniquely named folder or file under the temp path and delete it in a Finally block. Threaded
' tests wait on ManualResetEvent or Thread.Join with a timeout, so a hang fails the assertion
' instead of stopping the run. UI tests build controls directly and drive them by properties,
' reflection or a WinForms timer on the test thread.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Classes.Pyrometry
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports NUnit.Framework

''' <summary>DALDATOR.Core's jobs through its own classes, as the other parts call them.</summary>
<TestFixture>
Public Class CoreTests

#Region "Averaging, rate and time left (005)"

    <Test>
    Public Sub AvgBuilder_NormalModeAveragesEverySampleOfTheWindow()
        Using b As New AvgBuilder(AvgMode.AMnormal, 60000)
            Assert.AreEqual(3.0, b.GetAvg(3.0))
            ' Running mean of every sample so far in the window: (3 + 5) / 2 = 4, then (3 + 5 + 7)
            ' / 3 = 5.
            Assert.AreEqual(4.0, b.GetAvg(5.0))
            Assert.AreEqual(5.0, b.GetAvg(7.0))
            ' In this mode Interval gives back the window length passed to the constructor.
            Assert.AreEqual(60000, b.Interval)
        End Using
    End Sub

    <Test>
    Public Sub AvgBuilder_FilterModesRunAMovingTwelveSampleMean()
        ' Moving/FIFO/default go to DALDATORFilterClass as its plain 12-sample mean.
        Using b As New AvgBuilder(AvgMode.Moving, 210)
            ' With a single sample the mean is that sample.
            Assert.AreEqual(12.0, b.GetAvg(12.0))
            ' After eleven zeros the window holds 12 and eleven zeros, a mean of 1; the next zero
            ' pushes the 12 out, leaving a mean of 0.
            For i As Integer = 1 To 11
                b.GetAvg(0.0)
            Next
            Assert.AreEqual(0.0, b.GetAvg(0.0), 0.000001)
            ' Filter modes have no time window, so merely reading Interval throws
            ' ExParamNotSupportedException.
            Assert.Throws(Of ExParamNotSupportedException)(Sub()
                                                               Dim i = b.Interval
                                                           End Sub)
        End Using
    End Sub

    <Test>
    Public Sub AvgBuilder_WeightedFilterWeighsTheNewestSampleFirst()
        ' Filter05nd weighs samples by age (0.0288, 0.1431, 0.3282, ...): a step from 0 to 1
        ' climbs through the summed weights, newest first.
        Using b As New AvgBuilder(AvgMode.Filter05nd, 210)
            ' Seeds the filter with 0 so each following 1 is part of a step.
            b.GetAvg(0.0)
            ' A single 1 gives the first weight alone.
            Assert.AreEqual(0.0288, b.GetAvg(1.0), 0.000001)
            ' Two ones sum two weights: 0.0288 + 0.1431 = 0.1719.
            Assert.AreEqual(0.1719, b.GetAvg(1.0), 0.000001)
            ' Three ones: 0.1719 + 0.3282 = 0.5001.
            Assert.AreEqual(0.5001, b.GetAvg(1.0), 0.000001)
        End Using
    End Sub

    <Test>
    Public Sub AvgBuilder_TimedModeReturnsThePreviousWindowsMean()
        Using b As New AvgBuilder(AvgMode.AMtimed, 100000)
            ' The first call opens the window with its own value; later values are collected.
            Assert.AreEqual(2.0, b.GetAvg(2.0))
            ' 8 is collected into the open window; while that 100000 ms window runs, the call
            ' still returns the previous mean, 2.
            Assert.AreEqual(2.0, b.GetAvg(8.0))
        End Using
    End Sub

    <Test>
    Public Sub AvgBuilder_StaysUsableAfterAnAvgBuiltHandlerThrowsOnce()
        Using b As New AvgBuilder(AvgMode.AMtimed, 100000)
            Dim fail = True
            ' The handler throws on its first call only, clearing fail before it throws.
            AddHandler b._AvgBuilt, Sub(sender, e)
                                        If fail Then fail = False : Throw New InvalidOperationException()
                                    End Sub
            ' The first call publishes its own value and raises _AvgBuilt, whose handler throws.
            Assert.Throws(Of InvalidOperationException)(Sub() b.GetAvg(2.0))
            ' After the handler's exception the builder must still work: 8 is collected and the
            ' previous mean, 2, returned.
            Assert.AreEqual(2.0, b.GetAvg(8.0))
        End Using
    End Sub

    <Test>
    Public Sub AvgBuilder_DisposedBuilderRefusesValues()
        Dim b As New AvgBuilder(AvgMode.AMnormal, 100)
        ' After Dispose, IsDisposed is True and GetAvg throws ObjectDisposedException instead of
        ' averaging.
        b.Dispose()
        Assert.IsTrue(b.IsDisposed)
        Assert.Throws(Of ObjectDisposedException)(Sub() b.GetAvg(1.0))
    End Sub

    <Test>
    Public Sub Rate_CountsCallsPerSecondAndEstimatesTimeLeft()
        Using r As New Rate(AvgMode.AMnormal, 60000)
            ' The first two calls made right after construction are both expected to report 1.0.
            Assert.AreEqual(1.0, r.GetRate())
            Assert.AreEqual(1.0, r.GetRate())
        End Using
        ' 5,000,000 bytes left at 2,500,000 B/s is 2 seconds; no rate gives no estimate.
        Assert.AreEqual("2 sec", Rate.EstimatedTimeToString(6000000, 1000000, 2500000))
        ' 1500 bytes at 10 B/s is 150 s, shown as 2 min 30 sec.
        Assert.AreEqual("2 min 30 sec", Rate.EstimatedTimeToString(1500, 0, 10))
        Assert.AreEqual("0ms", Rate.EstimatedTimeToString(100, 0, 0))
    End Sub

    <Test>
    Public Sub Rate_ExactlyOneMinuteHourOrDayShowsThatUnit()
        ' At 1 B/s, 60, 3600 and 86400 bytes left are exactly one minute, hour and day.
        Assert.AreEqual("1 min 0 sec", Rate.EstimatedTimeToString(60, 0, 1))
        ' Each format shows the largest whole unit reached and the next smaller one, so one hour
        ' is hours and minutes and one day is days and hours.
        Assert.AreEqual("1 hrs 0 min", Rate.EstimatedTimeToString(3600, 0, 1))
        Assert.AreEqual("1 day 0 hrs", Rate.EstimatedTimeToString(86400, 0, 1))
    End Sub

#End Region

#Region "Pyrometry: temperature flags, unit, emissivity"

    <Test>
    Public Sub Temperature_DeviceCodesAreFlags()
        ' The readings 7555 and 8888 map to the flags Err1 and OVER, while GetTemperature still
        ' returns the same text as a number.
        Assert.AreEqual(TemperatureFlag.Err1, Temperature.GetTemperatureFlag("7555"))
        Assert.AreEqual(TemperatureFlag.OVER, Temperature.GetTemperatureFlag("8888"))
        ' Empty text gives Empty; a plain number such as 812 gives Unknown, the same flag an
        ' in-range reading gets.
        Assert.AreEqual(TemperatureFlag.Empty, Temperature.GetTemperatureFlag(""))
        Assert.AreEqual(TemperatureFlag.Unknown, Temperature.GetTemperatureFlag("812"))
        Assert.AreEqual(7555, Temperature.GetTemperature("7555"))
        Assert.AreEqual(812, Temperature.GetTemperature("812"))
        ' Text that is not a number throws a general Exception rather than returning a flag.
        Assert.Throws(Of Exception)(Sub() Temperature.GetTemperatureFlag("hot"))
    End Sub

    <Test>
    Public Sub Temperature_AFractionalReadingIsRoundedLikeItsFlag()
        ' 812.4 rounds down to 812 and 899.6 up to 900, with or without a range.
        Assert.AreEqual(812, Temperature.GetTemperature("812.4"))
        Assert.AreEqual(900, Temperature.GetTemperature("899.6", New Range(600, 1400)))
    End Sub

    <Test>
    Public Sub Temperature_RangeGivesOverLowAndBadRange()
        Dim range As New Range(600, 1400)
        ' Against 600..1400, 1500 lies above the range (OVER) and 500 below it (LOW); 900 inside
        ' it gets Unknown.
        Assert.AreEqual(TemperatureFlag.OVER, Temperature.GetTemperatureFlag("1500", range))
        Assert.AreEqual(TemperatureFlag.LOW, Temperature.GetTemperatureFlag("500", range))
        Assert.AreEqual(TemperatureFlag.Unknown, Temperature.GetTemperatureFlag("900", range))
        ' A range whose minimum equals its maximum gives BadRng, even for a reading that would be
        ' Unknown in a valid range.
        Assert.AreEqual(TemperatureFlag.BadRng, Temperature.GetTemperatureFlag("900", New Range(600, 600)))
    End Sub

    <Test>
    Public Sub Temperature_EmissivityCorrectionLeavesThePauseCode()
        ' 10003 marks a pause in the recording (FlagData); it is a code, not a temperature.
        Assert.AreEqual(10003.0F, Temperature.CorrectEmissivity(10003.0F, 2.35F, 50.0F))
    End Sub

    <Test>
    Public Sub Temperature_FromTemperatureToText_FormatsTheReadingAndKeepsCodes()
        ' An ordinary reading is written with one decimal and the unit appended; 8888 becomes the
        ' name of its flag instead.
        Assert.AreEqual("523.0°C", Temperature.FromTemperatureToText("523", "°C"))
        Assert.AreEqual("OVER", Temperature.FromTemperatureToText("8888", "°C"))
    End Sub

    <Test>
    Public Sub Unit_ConvertsCelsiusAndFahrenheit()
        ' 37 × 9/5 + 32 = 98.6; (100 − 32) × 5/9 = 37.77…, so GetC must round to one decimal for
        ' the 0.001 tolerance to hold.
        Assert.AreEqual(98.6F, Unit.GetF(37.0F), 0.001F)
        Assert.AreEqual(37.8F, Unit.GetC(100.0F), 0.001F)
        ' A unit text that is not °F, such as K, falls back to Celsius.
        Assert.AreEqual(TempUnit.F, Unit.GetEnumFromUnit("°F"))
        Assert.AreEqual(TempUnit.C, Unit.GetEnumFromUnit("K"))
        ' GetCF converts Celsius into the unit asked for: 100 °C in F is 212.
        Assert.AreEqual(212.0F, Unit.GetCF(100.0F, TempUnit.F), 0.001F)
    End Sub

    <Test>
    Public Sub Emissivity_TextShowsThousandthsAndSpecialCodes()
        ' The decimal separator comes from the current culture, so the expected text matches on
        ' any machine.
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' 950 is shown as thousandths: 0.950.
        Assert.AreEqual("0" & sep & "950", Pyrometry.Basics.FromEmissivityToText(950))
        ' 2950 yields the text of 950 followed by (K).
        Assert.AreEqual("0" & sep & "950 (K)", Pyrometry.Basics.FromEmissivityToText(2950))
        ' A negative value such as −2 is shown as --.
        Assert.AreEqual("--", Pyrometry.Basics.FromEmissivityToText(-2))
    End Sub

    <Test>
    Public Sub DeviceValues_AreDecodedFromAndEncodedIntoAnswers()
        ' Position(1, 4) takes the first four characters, 0950, read as decimal to 950;
        ' Position(5, 4) takes the next four, 0100, giving 100.
        Assert.AreEqual(950, CInt(DALDATOR.Core.Classes.Basics.DecodeValue("09500100", New Position(1, 4), CODING.Dec, 1, FLAGs.None, "0")))
        Assert.AreEqual(100, CInt(DALDATOR.Core.Classes.Basics.DecodeValue("09500100", New Position(5, 4), CODING.Dec, 1, FLAGs.None, "0")))
        ' 95 scaled by 10 is 950, written as four decimal digits with a leading zero.
        Assert.AreEqual("0950", DALDATOR.Core.Classes.Basics.EncodeValue(95, 10, CODING.Dec, 4))
        ' ok followed by a carriage return counts as a successful write; an answer of no is Err.
        Assert.AreEqual(CHECKRESULT.Ok, DALDATOR.Core.Classes.Basics.CheckWriteAnswer("ok" & vbCr))
        Assert.AreEqual(CHECKRESULT.Err, DALDATOR.Core.Classes.Basics.GetAnswerResult("no"))
        ' A name lookup returns the enum member's integer value, or −1 for a name the enum lacks.
        Assert.AreEqual(CInt(Palettes.MEDICAL1), DALDATOR.Core.Classes.Basics.GetEnumFromName("MEDICAL1", GetType(Palettes)))
        Assert.AreEqual(-1, DALDATOR.Core.Classes.Basics.GetEnumFromName("USER9", GetType(Palettes)))
    End Sub


    <Test>
    Public Sub Lut_FitFindsTheCoefficientsOfThePointsCurve()
        ' S = Ka / e^(Kb / (T + Kc)) - Kd with Ka 100000, Kb 5000, Kc 273, Kd 0.
        Dim t As Double() = {600, 800, 1000, 1200, 1400}
        ' Signals are computed exactly from the curve, so the fit should find its coefficients
        ' again.
        Dim sIn(t.Length - 1) As Double
        For i As Integer = 0 To t.Length - 1
            sIn(i) = 100000 / Math.Exp(5000 / (t(i) + 273))
        Next
        Dim ka, kb, kc, kd, maxError As Double
        ' CalABCD returns the number of points it used, here all five, and writes the coefficients
        ' and the largest error into its ByRef arguments.
        Assert.AreEqual(5, Lut.CalABCD(sIn, t, ka, kb, kc, kd, maxError))
        ' Kb and Kc are compared within 50 and 5 rather than exactly.
        Assert.AreEqual(5000, kb, 50)
        Assert.AreEqual(273, kc, 5)
        Assert.Less(Math.Abs(maxError), 1)
        ' Three points, 1..3 against 4..6, make the fit throw a general Exception.
        Assert.Throws(Of Exception)(Sub() Lut.CalABCD(New Double() {1, 2, 3}, New Double() {4, 5, 6}, ka, kb, kc, kd, maxError))
    End Sub

    <Test>
    Public Sub Lut_FitLeavesOutARejectedPointInTheMiddle()
        ' The same curve as above, with a point whose S equals its T between 800 and 1000: it is
        ' rejected, and the fit runs on the five points of the curve.
        Dim t As Double() = {600, 800, 900, 1000, 1200, 1400}
        Dim sIn(t.Length - 1) As Double
        For i As Integer = 0 To t.Length - 1
            sIn(i) = 100000 / Math.Exp(5000 / (t(i) + 273))
        Next
        ' Setting the 900 °C point's signal to 900 makes it the point that is rejected, leaving
        ' five.
        sIn(2) = 900
        Dim ka, kb, kc, kd, maxError As Double
        Assert.AreEqual(5, Lut.CalABCD(sIn, t, ka, kb, kc, kd, maxError))
        Assert.AreEqual(5000, kb, 50)
        Assert.AreEqual(273, kc, 5)
        Assert.Less(Math.Abs(maxError), 1)
        ' The table runs from the first to the last accepted point, 600 to 1400.
        Dim sOut As Integer() = Nothing, tOut As Integer() = Nothing
        ' This CalLut overload takes no coefficient outputs and fills integer tables of signal and
        ' temperature.
        Lut.CalLut(sIn, t, sOut, tOut, maxError, LutCalMode.SDepT)
        ' tOut begins at the first accepted temperature and ends at the last one, so rejecting the
        ' middle point does not shorten the table.
        Assert.AreEqual(600, tOut(0))
        Assert.AreEqual(1400, tOut(tOut.Length - 1))
    End Sub

    <Test>
    Public Sub Lut_TableHoldsTheFittedSignalRoundedToTheNearestWhole()
        Dim t As Double() = {600, 800, 1000, 1200, 1400}
        Dim sIn(t.Length - 1) As Double
        For i As Integer = 0 To t.Length - 1
            sIn(i) = 100000 / Math.Exp(5000 / (t(i) + 273))
        Next
        Dim ka, kb, kc, kd, maxError As Double
        Dim sOut As Integer() = Nothing, tOut As Integer() = Nothing
        ' This overload also returns the fitted coefficients, so the table can be checked against
        ' the formula.
        Lut.CalLut(sIn, t, sOut, tOut, ka, kb, kc, kd, maxError, LutCalMode.SDepT)
        ' Every 50th entry of the table must equal the fitted curve at that temperature, rounded
        ' with Math.Round.
        For i As Integer = 0 To tOut.Length - 1 Step 50
            Assert.AreEqual(Math.Round(ka / Math.Exp(kb / (tOut(i) + kc)) - kd), sOut(i), "T " & tOut(i))
        Next
    End Sub

#End Region

#Region "Math"

    <Test>
    Public Sub LinearEq_MapsBetweenRangesBothWays()
        Dim eq As New LinearEq()
        ' 5 is halfway through 0..10 and maps to halfway through 100..200: 150.
        Assert.AreEqual(150.0, eq.GetY(5, New RangeF(0, 10), New RangeF(100, 200)), 0.000001)
        ' 15 lies beyond the input range: without clamping it extrapolates to 250, and with True
        ' it is held at 200.
        Assert.AreEqual(250.0, eq.GetY(15, New RangeF(0, 10), New RangeF(100, 200)), 0.000001)
        Assert.AreEqual(200.0, eq.GetY(15, New RangeF(0, 10), New RangeF(100, 200), True), 0.000001)
        ' An input range of zero width, 0..0, gives the output minimum, 100, instead of a division
        ' by zero.
        Assert.AreEqual(100.0, eq.GetY(5, New RangeF(0, 0), New RangeF(100, 200)), 0.000001)
    End Sub

    <Test>
    Public Sub CHSL_ClampsToZeroToOne()
        Dim c As New CHSL()
        ' Each setter clamps to 0..1: 1.3 becomes 1, −0.2 becomes 0, and 0.4 stays.
        c.H = 1.3 : c.S = -0.2 : c.L = 0.4
        Assert.AreEqual(1.0, c.H)
        Assert.AreEqual(0.0, c.S)
        Assert.AreEqual(0.4, c.L)
    End Sub

#End Region

#Region "Switch contacts"

    <Test>
    Public Sub SwitchContacts_FindTheHighestThresholdReached()
        Using contacts As New DALDATORSwitchContactCollection()
            ' Contacts are added out of threshold order, yet Find picks the highest threshold at
            ' or below the value.
            contacts.Add(New DALDATORSwitchContact("cold", 0, Color.Blue))
            contacts.Add(New DALDATORSwitchContact("hot", 20, Color.Red))
            contacts.Add(New DALDATORSwitchContact("warm", 10, Color.Yellow))
            ' 15 reaches 0 and 10 but not 20, so warm; 20 reaches hot's threshold exactly.
            Assert.AreEqual("warm", contacts.Find(15).Name)
            Assert.AreEqual("hot", contacts.Find(20).Name)
            ' −5 lies below every threshold, so Find returns Nothing.
            Assert.IsNull(contacts.Find(-5))
        End Using
    End Sub

    <Test>
    Public Sub SwitchContacts_ACollectionIsBuiltFromATypedListOfContacts()
        Dim list As New List(Of DALDATORSwitchContact) From {New DALDATORSwitchContact("cold", 0, Color.Blue), New DALDATORSwitchContact("hot", 20, Color.Red)}
        ' The constructor takes over the list's two contacts; 25 lies above both thresholds, so
        ' hot.
        Using contacts As New DALDATORSwitchContactCollection(list)
            Assert.AreEqual(2, contacts.Count)
            Assert.AreEqual("hot", contacts.Find(25).Name)
        End Using
    End Sub

#End Region

#Region "Device protocol"

    <Test>
    Public Sub Protocol_ACopyKeepsAWriteCommandThatEndsWithACarriageReturn()
        Dim sent As New DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass("01SP250" & vbCr, 4)
        Dim copy As New DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass(sent)
        ' The copy keeps the trailing carriage return, and AddINF is 250, the characters between
        ' the first four and the carriage return.
        Assert.AreEqual("01SP250" & vbCr, copy.Protocol)
        Assert.AreEqual("250", copy.AddINF)
    End Sub

    <Test>
    Public Sub Protocol_AnXmlRoundTripKeepsTheSendAndReceiveDates()
        Dim sent As New DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass("01SP250" & vbCr, 4)
        ' The answer and both dates are set, so the XML round trip has each of them to compare.
        sent.SetRecievedData("ok")
        sent.SetSendDate(New Date(2020, 1, 2, 3, 4, 5))
        sent.SetRecievedDate(New Date(2020, 1, 2, 3, 4, 6))
        Dim xml As New Xml.Serialization.XmlSerializer(GetType(DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass))
        Dim text As New IO.StringWriter
        xml.Serialize(text, sent)
        ' Deserializing the written text must restore the answer and both dates equal to those of
        ' the original.
        Dim back = CType(xml.Deserialize(New IO.StringReader(text.ToString)), DALDATOR.Core.Obsolete.Classes.DALDATORProtocolClass)
        Assert.AreEqual("ok", back.Answer)
        Assert.AreEqual(sent.SendDate, back.SendDate)
        Assert.AreEqual(sent.RecievedDate, back.RecievedDate)
    End Sub

#End Region


#Region "Osi data model"

    <Test>
    Public Sub OsiOnlineData_DecidesItsSaveModeFromFileAndInterval()
        Dim ranges As RangeF() = {New RangeF(0, 1000), New RangeF(0, 1000)}
        ' Without a file name, nothing is saved: SaveFileMode is None.
        Using plain As New OsiOnlineData(2, 100, ranges)
            Assert.AreEqual(2, plain.ChannelCount)
            Assert.AreEqual(OsiSaveFileMode.None, plain.SaveFileMode)
        End Using
        ' A file name without an interval saves each sample, and setting an interval afterwards
        ' throws an Exception.
        Using eachSample As New OsiOnlineData(2, 100, ranges, saveFullFilename:="run.dl.txt")
            Assert.AreEqual(OsiSaveFileMode.EachSample, eachSample.SaveFileMode)
            Assert.Throws(Of Exception)(Sub() eachSample.SaveFileInterval = 10)
        End Using
        ' A file name plus an interval gives AutoSave; the interval can change to another positive
        ' value, but 0 throws InvalidOperationException.
        Using autoSave As New OsiOnlineData(2, 100, ranges, saveFullFilename:="run.dl.txt", saveFileInterval:=60)
            Assert.AreEqual(OsiSaveFileMode.AutoSave, autoSave.SaveFileMode)
            autoSave.SaveFileInterval = 30
            Assert.AreEqual(30, autoSave.SaveFileInterval)
            Assert.Throws(Of InvalidOperationException)(Sub() autoSave.SaveFileInterval = 0)
        End Using
        ' A pointHistoryInterval of 50 makes the constructor throw ArgumentException; Call …
        ' .Dispose() turns the construction into a statement and disposes the object should it be
        ' built.
        Assert.Throws(Of ArgumentException)(Sub() Call New OsiOnlineData(2, 100, ranges, pointHistoryInterval:=50).Dispose())
    End Sub

    <Test>
    Public Sub OsiDemoData_TakesTheRecordingsChannelsAndKeepsItsPlayback()
        ' Built as 024's demo viewer builds it, then filled by SetOnlineData as 008's PointStreamDemo.Open does.
        Dim ranges As RangeF() = {New RangeF(0, 1000), New RangeF(-10, 50)}
        ' The demo starts with no channels but with its own demo file, sampling and refresh
        ' intervals, sampling mode and history source.
        Using online As New OsiOnlineData(2, 5000, ranges, saveFullFilename:="run.dl.txt", pointMarked:=True),
              demo As New OsiDemoData("demo.dl.txt", 10, SleepMode.ParameterDisabled, 10000, 100, 0, OsiSamplingMode.SpreadSamples, Nothing, 0, True, False, Nothing, Nothing, OsiHistoryStandardSource.Permanent, 3, Integer.MaxValue, "{time}/{date}/{sw}", 1000)
            Assert.AreEqual(0, demo.ChannelCount)
            ' SetOnlineData takes the online data's channel count, X interval, Y ranges and save
            ' file name, while the demo keeps the settings it was built with.
            demo.SetOnlineData(online)
            Assert.AreEqual(2, demo.ChannelCount)
            Assert.AreEqual(5000.0, demo.RangeXinterval)
            Assert.AreEqual(ranges, demo.RangeYarray)
            Assert.AreEqual("run.dl.txt", demo.SaveFullFilename)
            Assert.AreEqual(OsiHistoryStandardSource.Permanent, demo.HistoryStandardSource)
            Assert.AreEqual("demo.dl.txt", demo.DemoFullFilename)
            Assert.AreEqual(10, demo.SamplingInterval)
            Assert.AreEqual(100, demo.RefreshInterval)
            Assert.AreEqual(OsiSamplingMode.SpreadSamples, demo.SamplingMode)
        End Using
    End Sub

    <Test>
    Public Sub OsiHistoryData_CopiesAnOnlineViewersRamIntoAHistoryViewer()
        Dim ranges As RangeF() = {New RangeF(0, 100), New RangeF(0, 500)}
        Using online As New DaldatorOsiControl(), data As New OsiOnlineData(2, 1000, ranges)
            ' Open binds the control to the two-channel data before any samples are set.
            online.Open(data)
            Dim start As Date = Date.Now
            ' Five samples 100 ms apart on each channel; channel 1 gets 100 to 104.
            For k As Integer = 0 To 4
                online.OsiChannel(0).SetSample(start.AddMilliseconds(k * 100), 10 + k)
                online.OsiChannel(1).SetSample(start.AddMilliseconds(k * 100), 100 + k)
            Next
            ' CopyHistory returns a new control whose history is a RAM copy tied back to the
            ' online control.
            Using history As DaldatorOsiControl = CType(online.CopyHistory(), DaldatorOsiControl)
                Assert.AreEqual(OsiHistorySource.RAM, history.HistoryData.HistorySource)
                Assert.AreSame(online, history.HistoryData.SourceOnlineControl)
                ' All five samples are copied; the first point's X is 0.0, and the fifth point's Y
                ' is 104.
                Assert.AreEqual(5, history.OsiChannel(1).Points.Count)
                Assert.AreEqual(0.0, history.OsiChannel(1).Points(0, False, 0.0).X)
                Assert.AreEqual(104.0F, history.OsiChannel(1).Points(4, False, 0.0).Y)
            End Using
        End Using
    End Sub

    <Test>
    Public Sub OsiHistoryData_ReadsTheRangesOfItsSourceAfterTheSourceGainedChannels()
        ' A RAM history stays attached to its online source; the source is then reopened with three channels.
        Using online As New DaldatorOsiControl(), data As New OsiOnlineData(2, 1000, {New RangeF(0, 100), New RangeF(0, 500)})
            online.Open(data)
            online.BlockPointArrays() ' as CopyHistory does while it takes the snapshot
            ' The history is built straight from the online control, which becomes its source.
            Dim history As New OsiHistoryData(online)
            online.UnBlockPointArrays()
            Using history
                Using data3 As New OsiOnlineData(3, 1000, {New RangeF(0, 100), New RangeF(0, 500), New RangeF(0, 900)})
                    ' The source is closed and reopened with three channels; the history's third
                    ' range must then read 0..900 from the source, because its own data held two
                    ' channels.
                    online.Close()
                    online.Open(data3)
                    Assert.AreEqual(New RangeF(0, 900), history.RangeYarray(2))
                End Using
            End Using
        End Using
    End Sub

    <Test>
    Public Sub OsiChannelPointCollection_ToArrayTakesReversedBoundsBeyondThePoints()
        ' Ten points 0..9: (15, 5) is 5..15 swapped, then cut to 5..9; (3, -2) is -2..3, cut to 0..3.
        Using points As New OsiChannelPointCollection()
            For k As Integer = 0 To 9
                points.Add(New OsiPointF(k, k * 10.0F))
            Next
            Assert.AreEqual({5.0, 6.0, 7.0, 8.0, 9.0}, points.ToArray(15, 5, False, False, 0).Select(Function(p) p.X).ToArray())
            Assert.AreEqual({0.0F, 10.0F, 20.0F, 30.0F}, points.ToArray(3, -2, False, False, 0).Select(Function(p) p.Y).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub OsiChannelPointCollection_ToArrayTakesARangeWhollyPastTheEnd()
        ' Ten points 0..9: (12, 15) lies past the last point and is cut to the last point.
        Using points As New OsiChannelPointCollection()
            For k As Integer = 0 To 9
                points.Add(New OsiPointF(k, k * 10.0F))
            Next
            Assert.AreEqual({9.0}, points.ToArray(12, 15, False, False, 0).Select(Function(p) p.X).ToArray())
        End Using
    End Sub

#End Region

#Region "Bitmaps"

    <Test>
    Public Sub BitmapEx_BytesGoInAndComeBackOut()
        Using bmp As New BitmapEx(4, 2, Imaging.PixelFormat.Format24bppRgb)
            ' Four pixels of three bytes make 12 bytes a row, a multiple of four, so the rows have
            ' no padding.
            Dim stride As Integer = 12
            Dim bytes(stride * 2 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                ' i × 7 mod 256 makes the first pixel's bytes 0, 7 and 14.
                bytes(i) = CByte(i * 7 Mod 256)
            Next
            bmp.SetBitmapByteArray(bytes, False)
            Dim back() As Byte = Nothing
            bmp.GetBimapByteArray(back)
            Assert.AreEqual(bytes, back)
            ' 24-bit pixels are stored blue, green, red, so bytes 0, 7, 14 read as red 14, green
            ' 7, blue 0.
            Assert.AreEqual(Color.FromArgb(14, 7, 0).ToArgb, bmp.Bitmap.GetPixel(0, 0).ToArgb)
        End Using
    End Sub

    <Test>
    Public Sub BitmapEx_RowsOfAnOddWidthKeepTheirPadding()
        ' 3 pixels of 3 bytes make 9 bytes a row, padded to a stride of 12.
        Using bmp As New BitmapEx(3, 2, Imaging.PixelFormat.Format24bppRgb)
            Dim bytes(12 * 2 - 1) As Byte
            ' Bytes 12..14 open the second row as blue 30, green 20, red 10, so pixel (0, 1) is
            ' (10, 20, 30).
            bytes(12) = 30 : bytes(13) = 20 : bytes(14) = 10
            bmp.SetBitmapByteArray(bytes, False)
            Assert.AreEqual(Color.FromArgb(10, 20, 30).ToArgb, bmp.Bitmap.GetPixel(0, 1).ToArgb)
            Dim back() As Byte = Nothing
            bmp.GetBimapByteArray(back)
            ' The three padding bytes of each row come back as they were written, so the whole
            ' array matches.
            Assert.AreEqual(bytes, back)
        End Using
    End Sub

#End Region

#Region "Languages"

    <Test>
    Public Sub LanguageManager_LoadsTheLanguagesOfAFolder()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-lang-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            ' Each line is a key, a tab and its text, ended by a line feed; LanguageName and
            ' LanguageCulture set the language's name and culture.
            IO.File.WriteAllText(IO.Path.Combine(dir, "Language_EN.txt"), "LanguageName" & vbTab & "English" & vbLf & "LanguageCulture" & vbTab & "en-US" & vbLf & "File" & vbTab & "File" & vbLf)
            IO.File.WriteAllText(IO.Path.Combine(dir, "Language_DE.txt"), "LanguageName" & vbTab & "Deutsch" & vbLf & "LanguageCulture" & vbTab & "de-DE" & vbLf & "File" & vbTab & "Datei" & vbLf)
            ' readme.txt is not loaded as a language, so the count stays 2.
            IO.File.WriteAllText(IO.Path.Combine(dir, "readme.txt"), "not a language")
            Using manager As New LanguageManager(dir)
                Assert.AreEqual(2, manager.Count)
                ' The lookup ignores case: deutsch finds Deutsch.
                Dim german As DALDATOR.Core.INTERFACEs.ILanguage = manager.Language("deutsch")
                Assert.AreEqual("de-DE", german.CultureInfo.Name)
                ' A key present in the file gives its text; Open is absent, so the fallback passed
                ' in comes back.
                Assert.AreEqual("Datei", german.Get(Translate.File, "File"))
                Assert.AreEqual("Open", german.Get(Translate.Open, "Open"))
                Dim changed As Integer = 0
                AddHandler manager._SelectedLanguageChanged, Sub(sender, e) changed += 1
                ' Selecting the language that is already selected raises no second event, so
                ' changed stays 1.
                manager.SelectLanguage(german)
                manager.SelectLanguage(german)
                Assert.AreSame(german, manager.SelectedLanguage)
                Assert.AreEqual(1, changed)
            End Using
            ' A missing folder makes the constructor throw DirectoryNotFoundException.
            Assert.Throws(Of IO.DirectoryNotFoundException)(Sub() Call New LanguageManager(IO.Path.Combine(dir, "missing")).Dispose())
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub


    <Test>
    Public Sub LanguageManager_KeepsApartTheLanguagesOfFilesWhoseNamesEndAlike()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-lang-" & Guid.NewGuid.ToString("N"))
        Dim first As String = IO.Path.Combine(dir, "a"), second As String = IO.Path.Combine(dir, "b")
        IO.Directory.CreateDirectory(first)
        IO.Directory.CreateDirectory(second)
        Try
            IO.File.WriteAllText(IO.Path.Combine(first, "OldLanguage.txt"), "LanguageName" & vbTab & "Deutsch" & vbLf & "File" & vbTab & "Datei" & vbLf)
            IO.File.WriteAllText(IO.Path.Combine(second, "Language.txt"), "LanguageName" & vbTab & "English" & vbLf & "File" & vbTab & "File" & vbLf)
            Using manager As New LanguageManager(New String() {first, second})
                ' Both files load as separate languages although their names end alike.
                Assert.AreEqual(2, manager.Count)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Test>
    Public Sub LanguageEditDialog_ListsTheKeysAndALanguageSavesItsEdits()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-lang-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim file As String = IO.Path.Combine(dir, "Language_DE.txt")
            IO.File.WriteAllText(file, "LanguageName" & vbTab & "Deutsch" & vbLf & "File" & vbTab & "Datei" & vbLf)
            Using manager As New LanguageManager(dir)
                Dim german As DALDATOR.Core.INTERFACEs.ILanguage = manager.Language("deutsch")
                manager.SelectLanguage(german)
                ' The dialog lists the given keys beside the texts of the selected language.
                Using dialog As New LanguageEditDialog(manager, New String() {"File", "Open"})
                    Dim grid As DataGridView = DirectCast(dialog.Controls.Find("_DataGridView", True)(0), DataGridView)
                    ' One row for each key, leaving out the grid's new-row placeholder.
                    Assert.AreEqual(2, grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                    ' Column 1 holds the selected language's text: Datei for File, and Nothing for
                    ' Open, which has none.
                    Assert.AreEqual("Datei", grid.Rows(0).Cells(1).Value)
                    Assert.IsNull(grid.Rows(1).Cells(1).Value)
                End Using
                ' ILanguageSet.Set adds the missing key, and Save writes the language back to its
                ' file.
                CType(german, DALDATOR.Core.INTERFACEs.ILanguageSet).Set("Open", "Öffnen")
                german.Save(file)
            End Using
            ' A fresh Language read from the file shows the added text next to the old one.
            Dim reloaded As New Language(file)
            Assert.AreEqual("Öffnen", reloaded.Get(Translate.Open, "Open"))
            Assert.AreEqual("Datei", reloaded.Get(Translate.File, "File"))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

#End Region

#Region "Threading"

    <Test>
    Public Sub ThreadEx_RunsTheWorkAndReportsTheResult()
        Dim owner As New DALDATORBaseClass(False)
        Dim done As New Threading.ManualResetEvent(False)
        Using worker As New ThreadEx(owner,
                                     Sub(sender, e) e.Result = CInt(e.Argument) * 2,
                                     Sub(sender, e) done.Set(),
                                     Nothing)
            ' 21 arrives as e.Argument; the work doubles it into e.Result, which Result reports as
            ' 42 once the completion handler has run.
            worker.RunWorkerAsync(21)
            Assert.IsTrue(done.WaitOne(10000))
            Assert.AreEqual(42, worker.Result)
            Assert.IsFalse(worker.IsError)
        End Using
    End Sub


    <Test>
    Public Sub ThreadEx_CancelSyncWaitsForTheEndOfASecondRun()
        Dim owner As New DALDATORBaseClass(False)
        Dim done As New Threading.ManualResetEvent(False), started As New Threading.ManualResetEvent(False)
        Dim ended As Boolean = False
        Using worker As New ThreadEx(owner,
                                     Sub(sender, e)
                                         ' A False argument makes the first run return at once.
                                         If Not CBool(e.Argument) Then Return
                                         started.Set()
                                         Do Until DirectCast(sender, ThreadEx).CancellationPending
                                             Threading.Thread.Sleep(5)
                                         Loop
                                         ' After cancellation is seen, the work still runs another
                                         ' 300 ms before it sets ended, so CancelSync has to wait
                                         ' through that time.
                                         Threading.Thread.Sleep(300)
                                         ended = True
                                     End Sub,
                                     Sub(sender, e) done.Set(),
                                     Nothing)
            ' The first run ends with nobody waiting for it.
            worker.RunWorkerAsync(False)
            Assert.IsTrue(done.WaitOne(10000))
            ' done is set in the completion handler; the loop then waits, up to 10 s, for IsBusy
            ' to turn False before the second start.
            Dim idle As DateTime = DateTime.Now.AddSeconds(10)
            Do While worker.IsBusy AndAlso DateTime.Now < idle
                Threading.Thread.Sleep(10)
            Loop
            worker.RunWorkerAsync(True)
            Assert.IsTrue(started.WaitOne(10000))
            ' CancelSync must block until the second run ends, so ended is True once it returns.
            worker.CancelSync()
            Assert.IsTrue(ended)
        End Using
    End Sub

    <Test>
    Public Sub ThreadExCollection_CancelSyncWaitsForTheEndOfASecondRun()
        Dim owner As New DALDATORBaseClass(False)
        Dim started As New Threading.ManualResetEvent(False)
        Dim runs As Integer = 0, ended As Boolean = False
        Dim worker As New ThreadEx(owner,
                                   Sub(sender, e)
                                       ' Interlocked.Increment counts the runs; only the first one
                                       ' returns at once.
                                       If Threading.Interlocked.Increment(runs) = 1 Then Return
                                       started.Set()
                                       Do Until DirectCast(sender, ThreadEx).CancellationPending
                                           Threading.Thread.Sleep(5)
                                       Loop
                                       Threading.Thread.Sleep(300)
                                       ended = True
                                   End Sub,
                                   Nothing, Nothing)
        Dim threads As New ThreadExCollection(owner)
        threads.Add(worker)
        ' The first run ends with nobody waiting for it.
        threads.RunWorkerAsync()
        Dim idle As DateTime = DateTime.Now.AddSeconds(10)
        ' Waits until the first run has happened and the collection is idle, for at most 10 s.
        Do While (runs = 0 OrElse threads.IsBusy) AndAlso DateTime.Now < idle
            Threading.Thread.Sleep(10)
        Loop
        threads.RunWorkerAsync()
        Assert.IsTrue(started.WaitOne(10000))
        ' As with a single ThreadEx, the collection's CancelSync must wait for the second run to
        ' finish.
        threads.CancelSync()
        Assert.IsTrue(ended)
    End Sub

    <Test>
    Public Sub ProgressWatcher_ReportsTheFolderFillingUp()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-watch-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim percent As Integer = -1
            Dim reported As New Threading.ManualResetEvent(False)
            ' The watcher reports the folder's size as a percentage of 1000 bytes.
            Using watcher As New ProgressWatcher(dir, 1000L)
                AddHandler watcher._ProgressChanged, Sub(sender, e)
                                                          percent = e.ProgressPercentage
                                                          reported.Set()
                                                      End Sub
                Using f As New IO.FileStream(IO.Path.Combine(dir, "frame.bin"), IO.FileMode.Create)
                    f.Write(New Byte(499) {}, 0, 500)
                End Using
                ' The event comes from the watcher in its own time, so the test waits up to 15 s
                ' for it.
                Assert.IsTrue(reported.WaitOne(15000))
                ' 500 of 1000 bytes is 50 %.
                Assert.AreEqual(50, percent)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Test>
    Public Sub TimeOut_StartsRunsAndIsIgnored()
        Using t As New DALDATOR.TimeOutClass()
            ' Start with no timeout set returns False; Start with 60000 starts it and returns
            ' True.
            Assert.IsFalse(t.Start())
            Assert.IsTrue(t.Start(60000))
            Assert.IsTrue(t.IsRunning)
            ' Changing the timeout while it runs throws an Exception.
            Assert.Throws(Of Exception)(Sub() t.SetTimeOut(10))
            Assert.IsTrue(t.Exceed(False))
            ' Ignore stops the timeout, so IsRunning turns False.
            t.Ignore()
            Assert.IsFalse(t.IsRunning)
        End Using
    End Sub

#End Region

#Region "Input controls"

    <Test>
    Public Sub TextBoxInput_AcceptsAValueUnlessTheHandlerCancels()
        Using box As New TextBoxInput()
            box.SetRange(New Range(0, 100))
            ' The handler cancels when the new value is out of range; Setvalue returns whether the
            ' value was accepted.
            AddHandler box._EAccepting, Sub(sender, e) e.Cancel = e.NewValueOutOfRange
            Assert.IsTrue(box.Setvalue(50))
            Assert.AreEqual(50.0, box.value)
            ' 500 is outside 0..100, so it is refused and value stays 50.
            Assert.IsFalse(box.Setvalue(500))
            Assert.AreEqual(50.0, box.value)
        End Using
    End Sub

    <Test>
    Public Sub TextBoxInput_AcceptButtonIsEnabledOnlyWhileAnEditIsPending()
        Using box As New TextBoxInput(), ok As New TextBoxInputAcceptButton()
            box.SetAcceptButton(ok)
            ' With no edit pending, the linked accept button is disabled; setting the text enables
            ' it.
            Assert.IsFalse(ok.Enabled)
            DirectCast(box, TextBox).Text = "20"
            Assert.IsTrue(ok.Enabled)
        End Using
    End Sub

    <Test>
    Public Sub TextBoxMark_RaisesLeaveWhenTabbedInAndOutWithoutAClick()
        Using f As New Form(), mark As New TextBoxMark(), other As New TextBox()
            f.Controls.AddRange({other, mark})
            Dim left As Boolean = False
            AddHandler mark.Leave, Sub() left = True
            ' The form is shown so its controls can take focus.
            f.Show()
            mark.Select()
            ' Moving focus to the other box with Select, without a click, must raise mark's Leave.
            other.Select()
            Assert.IsTrue(left)
        End Using
    End Sub


    <Test>
    Public Sub CheckMessageBox_ReturnsTheAnswerAndTheDontShowAgainMark()
        ' The dialog is answered by a timer on the same thread: tick "don't show again", press No.
        Dim answer As New Timer With {.Interval = 200}
        ' The Tick handler runs on this thread while Show's dialog loop pumps messages.
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is CheckMessageBox Then
                                            ' The timer is stopped first so the handler acts once.
                                            answer.Stop()
                                            Assert.AreEqual("Delete the recording?", f.Controls.Find("Label_text", True)(0).Text)
                                            DirectCast(f.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
                                            DirectCast(f.Controls.Find("Button_retry_no", True)(0), Button).PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Dim dontShowAgain As Boolean = False
        ' Show blocks until the click closes the dialog; dontShowAgain comes back holding the
        ' check mark.
        Dim result As DialogResult = CheckMessageBox.Show("Delete the recording?", dontShowAgain, "DALDATOR", MessageBoxButtons.YesNo)
        answer.Dispose()
        Assert.AreEqual(DialogResult.No, result)
        Assert.IsTrue(dontShowAgain)
    End Sub

    <Test>
    Public Sub AsyncProgress_RunsTheWorkAndReportsProgressAndCompletion()
        Dim reported As Double = 0
        Dim done As New Threading.ManualResetEvent(False)
        Dim progress As AsyncProgress = Nothing
        ' progress is declared first so the work lambda can call ReportProgress on it; 3 of 4
        ' reports a value of 3.
        progress = New AsyncProgress(Sub() progress.ReportProgress(3, 4))
        Using progress
            AddHandler progress._ProgressReported, Sub(sender, e) reported = e.Value
            AddHandler progress._ProgressCompleted, Sub(sender, e) done.Set()
            progress.Start()
            ' Completion is signalled once the work is done, after which IsRunning must be False.
            Assert.IsTrue(done.WaitOne(20000))
            Assert.AreEqual(3.0, reported)
            Assert.IsFalse(progress.IsRunning)
        End Using
    End Sub


    <Test>
    Public Sub InputTextBox_AcceptsTypedTextOrFallsBackOnCancel()
        Using box As New InputTextBox()
            box.SetInputMode(TextBoxInputMode.Float)
            box.SetRange(New RangeF(0, 100))
            AddHandler box._Accepting, Sub(sender, e) e.Cancel = e.NewValueOutOfRange
            ' Setting Text leaves an accept pending, so AcceptRequired is True.
            box.Text = "42"
            Assert.IsTrue(box.AcceptRequired)
            Assert.IsTrue(box.Accept())
            Assert.AreEqual(42.0F, box.Value)
            box.Text = "500"
            ' 500 is out of range, so the handler cancels, Accept returns False, and both Value
            ' and TempValue keep 42.
            Assert.IsFalse(box.Accept())
            Assert.AreEqual(42.0F, box.Value)
            Assert.AreEqual(42.0F, box.TempValue)
        End Using
    End Sub

    <Test>
    Public Sub TextBoxNum_FormatsTheValueAndColoursItByTheRange()
        Using box As New TextBoxNum()
            box.SetRange(New RangeF(0, 10))
            ' 3.14159 is shown with one decimal, 3.1, and lies within range, so the good back
            ' colour is used.
            Assert.IsTrue(box.Setvalue(3.14159))
            Assert.AreEqual(3.1, box.value)
            Assert.AreEqual(box.BackColorGood, box.BackColor)
            ' 20 lies outside 0..10, so the back colour turns to the bad one.
            box.Setvalue(20)
            Assert.AreEqual(box.BackColorBad, box.BackColor)
            box.SetInputType(TextBoxInputType.Int)
            ' In Int mode 3.6 rounds to 4.
            box.Setvalue(3.6)
            Assert.AreEqual(4.0, box.value)
            ' Typed keys: a letter is refused, a digit passes.
            Dim press = Function(key As Char)
                            Dim e As New KeyPressEventArgs(key)
                            ' OnKeyPress is protected, so it is called through reflection; Handled
                            ' being True means the key was refused.
                            GetType(TextBoxNum).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {e})
                            Return e.Handled
                        End Function
            Assert.IsTrue(press("a"c))
            Assert.IsFalse(press("7"c))
        End Using
    End Sub

#End Region

#Region "File helpers and web download"

    <Test>
    Public Sub FileManagerData_KeepsRecentFilesNewestFirstWithinTheMaximum()
        Using data As New FileManagerData("run.dl.txt", "DataLogger|*.dl.txt", "/tmp", New String() {"a.dl.txt", "b.dl.txt"}, False, 3UI)
            ' Each addition puts its file first. [a, b] becomes [c, a, b]; a moves to the front,
            ' giving [a, c, b]; d gives [d, a, c, b], cut to the maximum of 3, which drops b.
            data.AddFileToLastUsedFiles("c.dl.txt")
            data.AddFileToLastUsedFiles("a.dl.txt")
            data.AddFileToLastUsedFiles("d.dl.txt")
            Assert.AreEqual(New String() {"d.dl.txt", "a.dl.txt", "c.dl.txt"}, data.LastUsedFiles)
            ' Removing a keeps the other two in their order.
            data.RemoveFileFromLastUsedFiles("a.dl.txt")
            Assert.AreEqual(New String() {"d.dl.txt", "c.dl.txt"}, data.LastUsedFiles)
            Assert.AreEqual("DataLogger|*.dl.txt", data.DialogFilter)
            Assert.AreEqual("run.dl.txt", data.DefaultSaveShortFilename)
        End Using
    End Sub

    <Test>
    Public Sub FileManager_CloseFileLeavesNoCurrentFile()
        ' With no current file, the next Save asks for a name instead of writing the closed file.
        Using data As New FileManagerData("run.dl.txt", "DataLogger|*.dl.txt", "/tmp", New String() {}, False, 3UI),
              manager As New FileManager(data)
            data.SetFullFileName("/tmp/run.dl.txt")
            ' CloseFile with Nothing and False returns Ok and clears the current file name.
            Assert.AreEqual(FileRequestResult.Ok, manager.CloseFile(Nothing, False))
            Assert.AreEqual("", data.FullFileName)
        End Using
    End Sub

    <Test>
    Public Sub FileEx_SetsAndClearsTheReadOnlyProtection()
        ' GetTempFileName creates the file, so it exists before it is protected.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Assert.IsFalse(FileEx.IsFileProtected(file))
            ' Add and Remove return True on success, and IsFileProtected follows each change.
            Assert.IsTrue(FileEx.AddFileProtection(file))
            Assert.IsTrue(FileEx.IsFileProtected(file))
            Assert.IsTrue(FileEx.RemoveFileProtection(file))
            Assert.IsFalse(FileEx.IsFileProtected(file))
            ' A missing file returns False rather than throwing.
            Assert.IsFalse(FileEx.AddFileProtection(file & ".missing"))
        Finally
            ' The attributes go back to Normal so that Delete works even if the read-only mark is
            ' still set.
            IO.File.SetAttributes(file, IO.FileAttributes.Normal)
            IO.File.Delete(file)
        End Try
    End Sub

    <Test>
    Public Sub PasswordClass_AFilePresentAtTheStartAsksForTheLogIn()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-pw-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            IO.File.WriteAllText(IO.Path.Combine(dir, "pw.txt"), "secret" & vbCrLf)
            ' The password file exists when the class is built, so a log-in is required, and the
            ' password from the file authorizes the user.
            Using p As New DALDATOR.DALDATORPasswordClass(IO.Path.Combine(dir, "pw.txt"))
                Assert.IsTrue(p.Exists)
                Assert.IsTrue(p.UserLogInRequired)
                p.SetUserPassword("secret")
                Assert.IsTrue(p.UserAuthorizated)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Test>
    Public Sub PasswordClass_KeepsThePasswordWhileTheFileCannotBeRead()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-pw-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            IO.File.WriteAllText(IO.Path.Combine(dir, "pw.txt"), "secret" & vbCrLf)
            Using p As New DALDATOR.DALDATORPasswordClass(IO.Path.Combine(dir, "pw.txt"))
                Dim changes As Integer = 0
                AddHandler p._EStatusChanged, Sub(sender, e) Threading.Interlocked.Increment(changes)
                ' An editor holds the file while it saves; another file of the same type changes meanwhile.
                Using lock As New IO.FileStream(IO.Path.Combine(dir, "pw.txt"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    IO.File.WriteAllText(IO.Path.Combine(dir, "other.txt"), "x")
                    ' Two seconds give the class time to react to the folder change.
                    Threading.Thread.Sleep(2000)
                End Using
                ' No status change, and a log-in is still required: the file that could not be
                ' read is not taken as removed.
                Assert.AreEqual(0, changes)
                Assert.IsTrue(p.Exists)
                Assert.IsTrue(p.UserLogInRequired)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Test>
    Public Sub FileEx_ZipsAFolderAndUnzipsItAgain()
        Dim work As String = IO.Path.Combine(IO.Path.GetTempPath(), "daldator-zip-" & Guid.NewGuid.ToString("N"))
        Dim source As String = IO.Path.Combine(work, "source")
        IO.Directory.CreateDirectory(source)
        Try
            IO.File.WriteAllText(IO.Path.Combine(source, "a.dl.txt"), "1" & vbTab & "812")
            Dim zip As String = IO.Path.Combine(work, "backup.zip")
            ' ZipFolder returns True on success.
            Assert.IsTrue(FileEx.ZipFolder(source, zip))
            Dim files As String() = FileEx.UnzipFile(zip, IO.Path.Combine(work, "out"))
            ' AllDirectories finds the file at whatever depth the unzip put it, and Single expects
            ' exactly one match.
            Dim unpacked As String = IO.Directory.GetFiles(IO.Path.Combine(work, "out"), "a.dl.txt", IO.SearchOption.AllDirectories).Single()
            Assert.AreEqual("1" & vbTab & "812", IO.File.ReadAllText(unpacked))
        Finally
            IO.Directory.Delete(work, True)
        End Try
    End Sub

    ''' <summary>Runs posted callbacks in order on the thread that takes them, as a UI thread's message loop does.</summary>
    Private Class OrderedContext
        Inherits Threading.SynchronizationContext
        ''' <summary>
        ''' Posted callbacks queue here until the test's loop takes them and runs them.
        ''' </summary>
        Public ReadOnly Posted As New Concurrent.BlockingCollection(Of Action)
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            Posted.Add(Sub() d(state))
        End Sub
    End Class

    <Test>
    Public Sub WebClientEx_DownloadsAFileFromTheLocalServer()
        ' Random.Next excludes its upper bound, so the port lies in 20000..39999.
        Dim port As Integer = New Random().Next(20000, 40000)
        Dim content As Byte() = Text.Encoding.ASCII.GetBytes(New String("x"c, 20000))
        Using listener As New Net.HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            ' Serves one request with a body of 20000 bytes and its Content-Length.
            Dim server = Threading.Tasks.Task.Run(Sub()
                                                      Dim ctx = listener.GetContext()
                                                      ctx.Response.ContentLength64 = content.Length
                                                      ctx.Response.OutputStream.Write(content, 0, content.Length)
                                                      ctx.Response.Close()
                                                  End Sub)
            Dim target As String = IO.Path.GetTempFileName()
            ' As in the program, the client's events run in order on the thread that started it (its UI thread there).
            Dim previous As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim context As New OrderedContext()
            ' The context is installed before DownloadFileAsync, so the client's events are posted
            ' to it.
            Threading.SynchronizationContext.SetSynchronizationContext(context)
            Try
                Dim done As Boolean = False
                Using client As New WebClientEx()
                    AddHandler client.DownloadFileCompleted, Sub(sender, e) done = True
                    client.DownloadFileAsync(New Uri("http://127.0.0.1:" & port & "/firmware.bin"), target)
                    Dim posted As Action = Nothing
                    ' Runs posted callbacks until the completion handler sets done, or until 20 s
                    ' pass with nothing posted.
                    While Not done AndAlso context.Posted.TryTake(posted, 20000)
                        posted()
                    End While
                    Assert.IsTrue(done)
                    Assert.IsTrue(client.DownloadFileSucceed)
                    Assert.AreEqual(content.Length, client.BytesReceived)
                    Assert.AreEqual("/firmware.bin", client.Uri.AbsolutePath)
                End Using
                Assert.AreEqual(content.Length, New IO.FileInfo(target).Length)
            Finally
                ' Restores the previous context so that later tests run without the queue.
                Threading.SynchronizationContext.SetSynchronizationContext(previous)
                IO.File.Delete(target)
            End Try
            ' Lets the server task finish before the listener is disposed.
            server.Wait(5000)
        End Using
    End Sub


    <Test>
    Public Sub WebClientEx_AFailedDownloadIsNotReportedAsSucceeded()
        Dim port As Integer = New Random().Next(20000, 40000)
        Using listener As New Net.HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            Dim server = Threading.Tasks.Task.Run(Sub()
                                                      Dim ctx = listener.GetContext()
                                                      ' Answers 404 with no body.
                                                      ctx.Response.StatusCode = 404
                                                      ctx.Response.Close()
                                                  End Sub)
            Dim target As String = IO.Path.GetTempFileName()
            Dim previous As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim context As New OrderedContext()
            Threading.SynchronizationContext.SetSynchronizationContext(context)
            Try
                Dim done As Boolean = False
                Using client As New WebClientEx()
                    AddHandler client.DownloadFileCompleted, Sub(sender, e) done = True
                    client.DownloadFileAsync(New Uri("http://127.0.0.1:" & port & "/missing.bin"), target)
                    Dim posted As Action = Nothing
                    While Not done AndAlso context.Posted.TryTake(posted, 20000)
                        posted()
                    End While
                    Assert.IsTrue(done)
                    ' The completion handler still runs, but DownloadFileSucceed is False.
                    Assert.IsFalse(client.DownloadFileSucceed)
                End Using
            Finally
                Threading.SynchronizationContext.SetSynchronizationContext(previous)
                IO.File.Delete(target)
            End Try
            server.Wait(5000)
        End Using
    End Sub

    <Test>
    Public Sub BitmapExUpdater_DrawsAFrameAndAnnouncesIt()
        Using updater As New BitmapExUpdater(2, 1, Imaging.PixelFormat.Format24bppRgb)
            Dim announced As Integer = 0
            AddHandler updater._EBitmapAvailable, Sub(sender, e) announced += 1
            ' Two pixels of three bytes plus two padding bytes make a row of 8.
            Dim frame As Byte() = {10, 20, 30, 40, 50, 60, 0, 0}
            updater.SetBitmapByteArray(frame, False)
            ' Setting a frame raises _EBitmapAvailable once, and before SetBitmapByteArray
            ' returns.
            Assert.AreEqual(1, announced)
            ' Bytes 10, 20, 30 are blue, green, red, so the pixel is (30, 20, 10).
            Assert.AreEqual(Color.FromArgb(30, 20, 10).ToArgb, updater.Bitmap.GetPixel(0, 0).ToArgb)
            ' Setting a frame directly starts no background run.
            Assert.IsFalse(updater.IsRunning)
        End Using
    End Sub

#End Region

#Region "Windows calls through the stand-in (stubs/win)"

    <Test>
    Public Sub MemoryEx_ReadsTheMachinesMemory()
        ' Refresh reads the figures: the total must be positive, the available memory no more than
        ' the total, and the load a percentage.
        MemoryEx.Refresh()
        Assert.Greater(MemoryEx.TotalPhysical, 0UL)
        Assert.LessOrEqual(MemoryEx.AvaliablePhysical, MemoryEx.TotalPhysical)
        Assert.That(MemoryEx.MemoryLoad, NUnit.Framework.Is.InRange(0, 100))
    End Sub


    <Test>
    Public Sub FileEx_CheckingWriteAccessKeepsTheContentOfTheFile()
        Dim file As String = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, "measured")
            ' Checking for write access must leave the file's content untouched.
            FileEx.CheckFile(file, IO.FileAccess.Write)
            Assert.AreEqual("measured", IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Test>
    Public Sub UsbWatcher_WithoutWmiDoesNotMonitor()
        ' Mono has no WMI: the watchers cannot be made, so the watcher reports that it is not
        ' monitoring and still disposes cleanly.
        Dim watcher As New UsbWatcher()
        Assert.IsFalse(watcher.Monitoring)
        watcher.Dispose()
    End Sub

    <Test>
    Public Sub FileEx_ShortensLongPathsForDisplay()
        Dim path As String = "/home/user/measurements/2026/december/furnace/run.dl.txt"
        Dim shortName As String = FileEx.GetFilenameShortCut(path, 30)
        Assert.LessOrEqual(shortName.Length, 30)
        Assert.IsTrue(shortName.EndsWith("run.dl.txt"))
        Assert.IsTrue(shortName.Contains("..."))
        ' A path already within the limit comes back unchanged.
        Assert.AreEqual("/a/b.txt", FileEx.GetFilenameShortCut("/a/b.txt", 30))
    End Sub

#End Region

#Region "Busy flag, thread collections and input buttons"

    <Test>
    Public Sub StopwatchID_StopWithTheStartingIDClearsTheCallersBusyFlag()
        Dim watch As New StopwatchID()
        Dim busy As Boolean = False
        ' Start sets the caller's flag, which is passed by reference.
        watch.Start("Sample", busy)
        Assert.IsTrue(busy)
        ' Stop with a different ID leaves the flag set.
        watch.Stop("Other", busy)
        Assert.IsTrue(busy)
        ' Stop with the starting ID clears the flag and stops the watch.
        watch.Stop("Sample", busy)
        Assert.IsFalse(busy)
        Assert.IsFalse(watch.IsRunning)
    End Sub

    <Test>
    Public Sub ThreadExCollections_CancelSyncReturnsWhenAWorkerWasNeverStarted()
        Dim owner As New DALDATORBaseClass(False)
        ' The same check runs for each of the three collection types through IThreadExCollection.
        For Each threads As DALDATOR.Core.INTERFACEs.IThreadExCollection In New DALDATOR.Core.INTERFACEs.IThreadExCollection() {
                New _vThreadExCollection(owner), New ThreadExCollection(owner), New DALDATORThreadExCollection(owner)}
            Dim started As New Threading.ManualResetEvent(False)
            Dim running As New ThreadEx(owner,
                                        Sub(sender, e)
                                            started.Set()
                                            Do Until DirectCast(sender, ThreadEx).CancellationPending
                                                Threading.Thread.Sleep(5)
                                            Loop
                                        End Sub,
                                        Nothing, Nothing)
            threads.Add(running)
            ' A second worker with no work is added but never started.
            threads.Add(New ThreadEx(owner))
            running.RunWorkerAsync(True)
            Assert.IsTrue(started.WaitOne(10000))
            ' The second worker never runs, so it never reports an end of work.
            Dim cancel As New Threading.Thread(AddressOf threads.CancelSync) With {.IsBackground = True}
            cancel.Start()
            Assert.IsTrue(cancel.Join(10000), threads.GetType.Name)
        Next
    End Sub

    <Test>
    Public Sub ThreadExCollection_HearsTheEndOfWorkersAddedAsARange()
        Dim owner As New DALDATORBaseClass(False)
        Dim started As New Threading.ManualResetEvent(False), completed As New Threading.ManualResetEvent(False)
        Dim worker As New ThreadEx(owner,
                                   Sub(sender, e)
                                       started.Set()
                                       Do Until DirectCast(sender, ThreadEx).CancellationPending
                                           Threading.Thread.Sleep(5)
                                       Loop
                                   End Sub,
                                   Nothing, Nothing)
        Dim threads As New ThreadExCollection(owner)
        AddHandler threads._ERunWorkerCompleted, Sub(sender, e) completed.Set()
        ' AddRange must hook the worker's completion as Add does, so the collection raises
        ' _ERunWorkerCompleted once the cancelled worker ends.
        threads.AddRange(New DALDATOR.Core.INTERFACEs.IThreadEx() {worker})
        threads.RunWorkerAsync()
        Assert.IsTrue(started.WaitOne(10000))
        Dim cancel As New Threading.Thread(AddressOf threads.CancelSync) With {.IsBackground = True}
        cancel.Start()
        Assert.IsTrue(cancel.Join(10000))
        Assert.IsTrue(completed.WaitOne(10000))
    End Sub

    <Test>
    Public Sub TextBoxInputAcceptButton_AClickWithNoBoxReportsTheMissingBox()
        ' The error goes on to the base click handler, which shows it, instead of a null reference.
        Using ok As New TextBoxInputAcceptButton()
            ' Clicked is non-public on TextBoxInputButton, so it is invoked through reflection,
            ' which wraps its exception in TargetInvocationException.
            Dim clicked As Reflection.MethodInfo = GetType(TextBoxInputButton).GetMethod("Clicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim ex = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() clicked.Invoke(ok, {ok, System.EventArgs.Empty}))
            ' With no box linked, the inner exception is ExNullParamException.
            Assert.IsInstanceOf(Of ExNullParamException)(ex.InnerException)
        End Using
    End Sub

#End Region

End Class
