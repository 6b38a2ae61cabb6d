' Exercises the project's stream readers and writers and the viewers built on them: data logs,
' i12/i19, Schmiede, RoiD, T85 and i14 data, the offline, online and demo trend viewers, the
' explorer, the viewer dialog and the drawing areas. Most tests create input with the project's
' own writers (WriteDataLogFile, WriteI12, WriteLongDataLog) or as plain text. Each path comes
' from TempFile, so the TearDown deletes it. Reader tests follow the order open, header, samples
' in file order, close. Viewer tests host controls in an off-screen form and pump messages with
' PumpUntil while loading threads run. CountLoads gives them a load counter to wait on, and the
' timers from AnswerDialogs and AnswerUniqueDialog click through modal windows a menu click would
' otherwise leave open.
Imports System.Drawing
Imports System.IO
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports NUnit.Framework

''' <summary>008's file readers and writers on files written by the project's own writers.</summary>
<TestFixture>
Public Class ViewerTests

    ''' <summary>
    ''' Paths of every file a test creates, including sidecar comment files added by hand; NUnit
    ''' reuses one fixture instance for all tests, so the list must be emptied after each test.
    ''' </summary>
    Private _files As New List(Of String)

    ''' <summary>
    ''' Returns a new, unused path in the temp folder with the given extension and registers it for
    ''' deletion; the file itself is not created here.
    ''' </summary>
    Private Function TempFile(ByVal extension As String) As String
        ' The "N" format gives 32 hex digits without hyphens, so names from parallel or repeated
        ' runs do not collide.
        Dim f As String = Path.Combine(Path.GetTempPath(), "viewer_" & Guid.NewGuid().ToString("N") & extension)
        _files.Add(f)
        Return f
    End Function

    ''' <summary>
    ''' Runs after every test, also after a failed one; File.Delete on a missing path is skipped,
    ''' since a test may register a path it never writes.
    ''' </summary>
    <TearDown>
    Public Sub DeleteFiles()
        For Each f As String In _files
            If File.Exists(f) Then File.Delete(f)
        Next
        ' Clearing keeps the next test from trying to delete the same files again.
        _files.Clear()
    End Sub

    ''' <summary>
    ''' Shared by the writers and the assertions, so expected dates are derived from it rather than
    ''' repeated.
    ''' </summary>
    Private Shared ReadOnly StartDate As New Date(2026, 12, 14, 10, 0, 0)

    ''' <summary>A 2-channel, 3-sample data log: sample s of channel c is s*10+c, s*100 ms after the start.</summary>
    Private Function WriteDataLog() As String
        ' stepMs 100 puts the three samples at 0, 100 and 200 ms after StartDate, e.g. sample 2 of
        ' channel 1 holds 21 at StartDate + 100 ms.
        Dim f As String = TempFile(".dl.txt")
        WriteDataLogFile(f, 100, Nothing)
        Return f
    End Function

    ''' <summary>Writes f as a 2-channel, 3-sample data log started at StartDate, one sample every stepMs:
    ''' sample s of channel c is s*10+c; flags: the channels' flag lists of the header (Nothing for none).</summary>
    Friend Shared Sub WriteDataLogFile(ByVal f As String, ByVal stepMs As Integer, ByVal flags()() As OsiFlagData)
        ' Using disposes the logger even if an assertion or write throws, so the temp file is not
        ' left locked for the TearDown.
        Using dl As New DataLogger
            ' The first argument is passed as Nothing throughout this fixture, for the writer and
            ' the reader side alike.
            dl.OpenStreamWriter(Nothing, f)
            ' The end date is the third sample's time, 2 * stepMs after the start. Per channel the
            ' arrays give ranges, units, names, pens, unique states and flags; index 0 is channel
            ' 1 (0..100, "C", red, NonUnique), index 1 is channel 2 (-10..10, "%", blue, Unique).
            dl.WriteStreamHeader(Nothing, 2, 3, StartDate, StartDate.AddMilliseconds(2 * stepMs),
                                 {New RangeF(0, 100), New RangeF(-10, 10)}, {"C", "%"}, {"Temp", "Emis"},
                                 {New Pen(Color.Red), New Pen(Color.Blue)}, {UniqueState.NonUnique, UniqueState.Unique}, flags)
            ' Samples are written sample by sample with every channel inside, the order the reader
            ' later insists on.
            For s As Integer = 1 To 3
                For c As Integer = 1 To 2
                    ' The fourth argument is the millisecond offset from the start, which reads
                    ' back as StartDate.AddMilliseconds((s - 1) * stepMs). The value s*10+c gives,
                    ' e.g., 32 for channel 2 of sample 3.
                    dl.WriteStreamSample(Nothing, c, s, (s - 1) * stepMs, CSng(s * 10 + c))
                Next
            Next
            ' Closed explicitly before disposal, so the file is complete on disk when the writer
            ' method returns.
            dl.CloseStreamWriter()
        End Using
    End Sub

    ''' <summary>A 2-device, 3-sample i12 file in the format that keeps the device names (Format5): sample nr of
    ''' device dev has the temperature nr*100+dev.</summary>
    Private Function WriteI12(Optional ByVal extension As String = ".i12", Optional ByVal address2 As String = "2") As String
        ' address2 becomes the second device's address; the i19 test passes "-1" here to get a
        ' different record type.
        Dim f As String = TempFile(extension)
        ' Two devices "Pyro A"/"Pyro B" with maxima 1000 and 2000 and three samples from StartDate
        ' to StartDate + 2 s. FileFormat.Format5 is the variant the name-reading tests depend on.
        Dim header As New i12HeaderData(2, 3, {"Pyro A", "Pyro B"}, {"12345", "67890"}, {1000.0F, 2000.0F}, {0.0F, 100.0F},
                                        StartDate, StartDate.AddSeconds(2), {"1", address2}, {"C", "C"}, {"0.01", "0.01"}, {"off", "off"},
                                        i12Channel2Flag.None, FileFormat.Format5)
        ' Disposal at End Using finishes the file before the path is returned.
        Using w As New i12Writer(f)
            w.WriteHeader(header)
            For nr As Integer = 1 To 3
                For dev As Integer = 1 To 2
                    ' The first argument matches the one the reader tests pass to ReadSample. The
                    ' temperature nr*100+dev gives, e.g., 302 for device 2 of sample 3, and the
                    ' other fields stay the same for every sample.
                    w.WriteSample(2, dev, nr, New i12SampleData(nr * 100 + dev, 0, 36000000 + nr * 1000, 950))
                Next
            Next
        End Using
        Return f
    End Function

    ''' <summary>
    ''' Header read for tests that don't look at flags or attached objects; the other values go back
    ''' to the caller through ByRef.
    ''' </summary>
    Private Shared Sub ReadHeader(ByVal dl As IPointStreamReader, ByRef channelCount As Integer, ByRef samplesCount As Integer, ByRef startDate As Date, ByRef endDate As Date, ByRef ranges() As RangeF, ByRef units() As String, ByRef names() As String, ByRef pens() As Pen, ByRef uniques() As UniqueState)
        Dim flags()() As OsiFlagData = Nothing
        Dim attached() As Object = Nothing
        ' flags and attached are locals, so whatever the reader returns for them is dropped here.
        dl.ReadStreamHeader(Nothing, channelCount, samplesCount, startDate, endDate, ranges, units, names, pens, uniques, flags, attached)
    End Sub

    ''' <summary>
    ''' CloseFile on a file manager bound to a loaded viewer must report Ok and leave the viewer
    ''' with no channels.
    ''' </summary>
    <Test>
    Public Sub FileManager_ClosingTheViewersFileClosesIt()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            viewer.LoadFileAsync(WriteDataLog())
            ' Waits until the load has finished and the viewer holds the file, so closing works on
            ' a fully loaded viewer.
            PumpUntil(Function() viewer.IsOpen AndAlso Not viewer.IsLoading)
            ' The FileManagerData uses empty strings and an empty array; only the bound viewer
            ' matters to CloseFile here.
            Dim fileManager As New PointStreamViewerFileManager(New FileManagerData("", "", "", New String() {}, True, 20), viewer)
            Assert.AreEqual(FileRequestResult.Ok, fileManager.CloseFile(Nothing, False))
            Assert.AreEqual(0, viewer.OsiChannelCount)
        End Using
    End Sub

    ''' <summary>
    ''' A save requested while a load runs must throw and must not lose track of that load.
    ''' </summary>
    <Test>
    Public Sub OfflineViewer_ASaveRefusedWhileLoadingLeavesTheLoadRunning()
        ' The 100000-sample file takes long enough to load that the save request lands mid-load.
        Dim f As String = WriteLongDataLog()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            Dim percentage As Integer
            ' The handler runs on the loading side; storing the last percentage is enough to tell
            ' that the load has started.
            AddHandler viewer._LoadProgress, Sub(s, e) percentage = e.ProgressPercentage
            viewer.LoadFileAsync(f)
            ' Waits up to 20 s for the first progress report above zero; the result is ignored,
            ' and the assertions below catch a load that never began.
            Threading.SpinWait.SpinUntil(Function() percentage > 0, 20000)
            Assert.Throws(Of Exception)(Sub() viewer.SaveRamToFile(TempFile(".dl.txt")))
            ' The running load is still tracked, so it can still be cancelled.
            Assert.IsTrue(viewer.IsLoading)
            ' Stops the load before End Using disposes the viewer, so no loading thread is left
            ' running past the test.
            viewer.CancelLoadingAndWaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' An asynchronous save of a loaded file must report success through _SaveEnd and must not
    ''' start a load.
    ''' </summary>
    <Test>
    Public Sub OfflineViewer_AnAsynchronousRamSaveSucceedsAndLeavesTheViewerIdle()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            viewer.LoadFileAsync(WriteDataLog())
            PumpUntil(Function() viewer.IsOpen AndAlso Not viewer.IsLoading)
            ' Nullable, so the wait can tell "no _SaveEnd yet" apart from a reported failure.
            Dim saved As Boolean? = Nothing
            AddHandler viewer._SaveEnd, Sub(s, e) saved = e.SaveSuccess
            viewer.SaveRamToFileAsync(TempFile(".dl.txt"))
            PumpUntil(Function() saved.HasValue)
            Assert.AreEqual(True, saved)
            Assert.IsFalse(viewer.IsLoading)
        End Using
    End Sub

    ''' <summary>
    ''' Round trip of a data log: every header field written by WriteDataLogFile and all six samples
    ''' must read back unchanged.
    ''' </summary>
    <Test>
    Public Sub DataLog_WrittenFileReadsBackHeaderAndSamples()
        Dim f As String = WriteDataLog()
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer
            Dim start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            Assert.AreEqual(2, channelCount)
            Assert.AreEqual(3, samplesCount)
            Assert.AreEqual(StartDate, start)
            ' Index 1 is the second channel, whose range was written as -10..10.
            Assert.AreEqual(-10.0, ranges(1).Min)
            Assert.AreEqual("%", units(1))
            Assert.AreEqual("Emis", names(1))
            ' Compared as ARGB values because Color equality also compares the known-color name,
            ' which a color read back from a file need not carry.
            Assert.AreEqual(Color.Blue.ToArgb, pens(1).Color.ToArgb)
            Assert.AreEqual(UniqueState.Unique, uniques(1))

            Dim sampleDate As Date, value As Single, attached() As Object = Nothing
            For s As Integer = 1 To 3
                For c As Integer = 1 To 2
                    ' Read in the same sample-then-channel order the writer used, which the reader
                    ' requires.
                    dl.ReadStreamSample(Nothing, c, s, sampleDate, value, attached)
                    Assert.AreEqual(CSng(s * 10 + c), value)
                    ' The date comes from the stored millisecond offset, e.g. sample 3 is
                    ' StartDate + 200 ms.
                    Assert.AreEqual(StartDate.AddMilliseconds((s - 1) * 100), sampleDate)
                Next
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Right after the header the next value in the file is channel 1 of sample 1, so asking for
    ''' channel 2 of sample 1 must throw.
    ''' </summary>
    <Test>
    Public Sub DataLog_SamplesMustBeReadInFileOrder()
        Dim f As String = WriteDataLog()
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            Dim sampleDate As Date, value As Single, attached() As Object = Nothing
            Assert.Throws(Of Exception)(Sub() dl.ReadStreamSample(Nothing, 2, 1, sampleDate, value, attached))
        End Using
    End Sub

    ''' <summary>
    ''' A second header read after a sample must neither rewind the file nor lose its header data.
    ''' </summary>
    <Test>
    Public Sub DataLog_HeaderReadAgainAfterASampleKeepsTheReadPosition()
        Dim f As String = WriteDataLog()
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            Dim sampleDate As Date, value As Single, attached() As Object = Nothing
            dl.ReadStreamSample(Nothing, 1, 1, sampleDate, value, attached)
            ' Read again, the header is whole and the next sample is the one after the sample read before.
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            Assert.AreEqual(3, samplesCount)
            ' Channel 2 of sample 1 comes next, holding 1*10+2 = 12; if the header read had
            ' rewound, this read would be out of order.
            dl.ReadStreamSample(Nothing, 2, 1, sampleDate, value, attached)
            Assert.AreEqual(12.0F, value)
        End Using
    End Sub

    ''' <summary>
    ''' Pens, unique states and flags may be Nothing when written; the header must still read back
    ''' with its names.
    ''' </summary>
    <Test>
    Public Sub DataLog_HeaderWrittenWithoutPensAndUniqueStatesReadsBack()
        Dim f As String = TempFile(".dl.txt")
        Using dl As New DataLogger
            dl.OpenStreamWriter(Nothing, f)
            ' Zero samples and equal start and end dates: a header with no data after it.
            dl.WriteStreamHeader(Nothing, 2, 0, StartDate, StartDate, {New RangeF(0, 100), New RangeF(-10, 10)}, {"C", "%"}, {"Temp", "Emis"}, Nothing, Nothing, Nothing)
            dl.CloseStreamWriter()
        End Using
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            Assert.AreEqual(2, channelCount)
            Assert.AreEqual({"Temp", "Emis"}, names)
            ' A channel written without a pen reads back with Nothing in its pen slot.
            Assert.IsNull(pens(1))
        End Using
    End Sub

    ''' <summary>
    ''' Flag lists are per channel: a jagged array with one list for each channel, each holding one
    ''' flag here.
    ''' </summary>
    <Test>
    Public Sub DataLog_OneFlagPerChannelReadsBackFromTheHeader()
        Dim f As String = TempFile(".dl.txt")
        ' Channel 1 gets an "Over" flag with value 999 and channel 2 an "Under" flag with value
        ' -5.
        WriteDataLogFile(f, 100, {New OsiFlagData() {New OsiFlagData("Over", 999, "over range")}, New OsiFlagData() {New OsiFlagData("Under", -5, "under range")}})
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            Dim flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
            dl.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
            ' flags(0) belongs to channel 1; only the names are compared for it, and only the
            ' values for channel 2.
            Assert.AreEqual({"Over"}, flags(0).Select(Function(flag) flag.Name).ToArray())
            Assert.AreEqual({-5.0F}, flags(1).Select(Function(flag) flag.Value).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Export of a sample range: the copy must hold only the chosen samples, numbered from 1 and
    ''' with the start date moved to the first one copied.
    ''' </summary>
    <Test>
    Public Sub DataLog_RangeExportRenumbersAndRebasesTheSamples()
        Dim source As String = WriteDataLog()
        Dim target As String = TempFile(".dl.txt")
        Using dl As New DataLogger
            ' Reversed bounds are swapped: samples 2..3 are copied.
            dl.SaveStreamAsFile(source, target, 3, 2, New ProgressData)
        End Using
        Using dl As New DataLogger
            dl.OpenStreamReader(Nothing, target)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing
            ReadHeader(dl, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques)
            ' Samples 2 and 3 are copied, so the target holds two.
            Assert.AreEqual(2, samplesCount)
            ' The new start is sample 2's time, 100 ms after the source's start.
            Assert.AreEqual(StartDate.AddMilliseconds(100), start)
            Dim sampleDate As Date, value As Single, attached() As Object = Nothing
            dl.ReadStreamSample(Nothing, 1, 1, sampleDate, value, attached)
            ' Sample 1 of the copy is sample 2 of the source, whose channel 1 holds 2*10+1 = 21,
            ' and its date equals the new start.
            Assert.AreEqual(21.0F, value)
            Assert.AreEqual(start, sampleDate)
        End Using
    End Sub

    ''' <summary>
    ''' A range reaching sample 4 of a 3-sample file must be refused with
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    <Test>
    Public Sub DataLog_RangeExportRejectsSamplesOutsideTheFile()
        Dim source As String = WriteDataLog()
        Using dl As New DataLogger
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() dl.SaveStreamAsFile(source, TempFile(".dl.txt"), 1, 4, New ProgressData))
        End Using
    End Sub

    ''' <summary>
    ''' Round trip of an i12 file: header counts and dates, a device maximum and one sample.
    ''' </summary>
    <Test>
    Public Sub I12_WrittenFileReadsBackHeaderAndSamples()
        Dim f As String = WriteI12()
        Using r As New i12Reader(f)
            Dim h As i12HeaderData = r.ReadHeader()
            Assert.AreEqual(2, h.DevicesNrs)
            Assert.AreEqual(3, h.Count)
            Assert.AreEqual(StartDate, h.StartDate)
            ' The second device's maximum, the 2000 given to the header in WriteI12.
            Assert.AreEqual(2000.0F, r.ReadMaximum(2))
            ' Sample 3 of device 2 carries the temperature 3*100+2 = 302.
            Assert.AreEqual(302.0F, r.ReadSample(2, 2, 3).Temperature)
        End Using
    End Sub

    ''' <summary>
    ''' Range export of an i12 file through the writer interface: samples 2..3 become samples 1..2
    ''' of the target.
    ''' </summary>
    <Test>
    Public Sub I12_RangeExportKeepsTheSelectedSamplesRenumbered()
        Dim target As String = TempFile(".i12")
        ' A reader made without a file serves as the exporter; the method comes from the
        ' IPointStreamWriter interface.
        Dim writer As DALDATOR.Core.INTERFACEs.IPointStreamWriter = New i12Reader
        ' Source and target are separate files; the source is written on the fly and registered by
        ' WriteI12.
        writer.SaveStreamAsFile(WriteI12(), target, 2, 3, New ProgressData)
        Using r As New i12Reader(target)
            Dim h As i12HeaderData = r.ReadHeader()
            Assert.AreEqual(2, h.Count)
            ' Device 1 of new sample 1 is old sample 2, temperature 2*100+1 = 201.
            Assert.AreEqual(201.0F, r.ReadSample(2, 1, 1).Temperature)
            ' Device 2 of new sample 2 is old sample 3, temperature 302, so the renumbering keeps
            ' the values in order.
            Assert.AreEqual(302.0F, r.ReadSample(2, 2, 2).Temperature)
        End Using
    End Sub

    ''' <summary>
    ''' The same averaging record is read by both readers, which must differ only in channel 2's
    ''' unique state.
    ''' </summary>
    <Test>
    Public Sub I19_ReadsAnI12AveragingRecordWithNoUniqueChannel()
        ' Device 2's address -1 flags an averaging record (ccAVR): its channel 2 is unique for i12, never for i19.
        Dim f As String = WriteI12(".i19", "-1")
        Dim uniques() As UniqueState = Nothing
        ' Both readers run on one file through the shared interface, each opened and closed in
        ' turn.
        For Each reader As IPointStreamReader In {New i12Reader, New i19Reader}
            reader.OpenStreamReader(Nothing, f)
            ' Literals passed to ByRef parameters are temporaries in VB, so only uniques is kept;
            ' it is overwritten on each pass, so every assertion sees the current reader's result.
            ReadHeader(reader, 0, 0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, uniques)
            reader.CloseStreamReader()
            ' Channel 1 is None for both readers; channel 2 is Unique for the i12 reader and None
            ' for the i19 reader.
            Assert.AreEqual({UniqueState.None, If(TypeOf reader Is i19Reader, UniqueState.None, UniqueState.Unique)}, uniques)
        Next
    End Sub

    ''' <summary>
    ''' A Schmiede text file holds sample lines of date, time, number and two values separated by
    ''' "=", mixed with free text lines.
    ''' </summary>
    <Test>
    Public Sub Schmiede_HeaderFindsCountDatesAndRangesOfBothChannels()
        Dim f As String = TempFile(".schmiede.txt")
        ' Two leading text lines and a remark between samples 2 and 3 test that only sample lines
        ' are counted: six lines give three samples.
        File.WriteAllLines(f, {"Auftrag: 4711", "Artikel: Welle",
                               "14.12.2026 10:00:01 1 = 850 = 900",
                               "14.12.2026 10:00:02 2 = 870 = 910",
                               "Bemerkung ohne Messwert",
                               "14.12.2026 10:00:03 3 = 860 = 950"})
        Using reader As New SchmiedeReader
            reader.OpenStreamReader(Nothing, f)
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
            reader.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
            Assert.AreEqual(2, channelCount)
            Assert.AreEqual(3, samplesCount)
            ' Start and end are the dates of the first and last sample lines, not of the text
            ' lines around them.
            Assert.AreEqual(New Date(2026, 12, 14, 10, 0, 1), start)
            Assert.AreEqual(New Date(2026, 12, 14, 10, 0, 3), [end])
            ' Only checked to enclose channel 1's values 850..870; the exact margins belong to the
            ' reader.
            Assert.IsTrue(ranges(0).Min < 850 AndAlso ranges(0).Max > 870)
            ' Channels get generated names, "Temp 2" for the second.
            Assert.AreEqual("Temp 2", names(1))
            ' Text lines between samples are skipped when samples are read.
            Dim sampleDate As Date, value As Single
            ' Each sample is read for channel 1, then channel 2, in file order, so the remark line
            ' must be stepped over between samples 2 and 3.
            For s As Integer = 1 To 3
                reader.ReadStreamSample(Nothing, 1, s, sampleDate, value, attached)
                reader.ReadStreamSample(Nothing, 2, s, sampleDate, value, attached)
            Next
            ' After the loop value holds the last read: channel 2 of sample 3, 950 from the final
            ' line.
            Assert.AreEqual(950.0F, value)
        End Using
    End Sub

    ''' <summary>
    ''' A RoiD file is tab-separated with a header line; the channels are the columns after Date,
    ''' Time and "Sec after 00:00", named by that line.
    ''' </summary>
    <Test>
    Public Sub RoiD_TabSeparatedRecordGivesChannelsFromItsHeaderLine()
        Dim f As String = TempFile(".RoiD")
        File.WriteAllLines(f, {"Date" & vbTab & "Time" & vbTab & "Sec after 00:00" & vbTab & "Pyrometer" & vbTab & "Emissivity",
                               "2026-12-14" & vbTab & "10:00:00" & vbTab & "36000250" & vbTab & "850" & vbTab & "95",
                               "2026-12-14" & vbTab & "10:00:01" & vbTab & "36001500" & vbTab & "870" & vbTab & "96"})
        ' Used through the interface and closed by hand, since the reader is not wrapped in Using
        ' here.
        Dim reader As DALDATOR.Core.INTERFACEs.IPointStreamReader = New RoiDReader
        reader.OpenStreamReader(Nothing, f)
        Dim channelCount, samplesCount As Integer, start, [end] As Date
        Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
        Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
        reader.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
        ' Five columns minus the three time columns leaves two channels; the two data rows give
        ' two samples.
        Assert.AreEqual(2, channelCount)
        Assert.AreEqual(2, samplesCount)
        Assert.AreEqual({"Pyrometer", "Emissivity"}, names)
        ' A pyrometer record: the temperature channel is not unique, the others are.
        Assert.AreEqual({UniqueState.False, UniqueState.True}, uniques)
        Assert.AreEqual(New Date(2026, 12, 14, 10, 0, 0).AddMilliseconds(250), start)
        Dim sampleDate As Date, value As Single
        ' Channel 2 of sample 1 is the Emissivity column of the first data row, 95.
        reader.ReadStreamSample(Nothing, 2, 1, sampleDate, value, attached)
        Assert.AreEqual(95.0F, value)
        reader.CloseStreamReader()
    End Sub

    ''' <summary>
    ''' A header whose first columns are not Date then Time (here reversed) must be refused while
    ''' the header is read, not when the file is opened.
    ''' </summary>
    <Test>
    Public Sub RoiD_FileWithoutTheDateTimeColumnsIsRejected()
        Dim f As String = TempFile(".RoiD")
        File.WriteAllLines(f, {"Time" & vbTab & "Date" & vbTab & "x"})
        Dim reader As DALDATOR.Core.INTERFACEs.IPointStreamReader = New RoiDReader
        reader.OpenStreamReader(Nothing, f)
        Dim channelCount, samplesCount As Integer, start, [end] As Date
        Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
        Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
        Assert.Throws(Of NotSupportedException)(Sub() reader.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached))
        reader.CloseStreamReader()
    End Sub

    ''' <summary>
    ''' Loads a data log into a plain offline viewer and checks the channels and points it builds.
    ''' </summary>
    <Test>
    Public Sub OfflineViewer_LoadsADataLogFileIntoItsChannels()
        Dim f As String = WriteDataLog()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            ' Given a size, since it is not hosted in a form here.
            viewer.Size = New Size(400, 300)
            viewer.LoadFileAsync(f)
            Dim until As Date = Date.Now.AddSeconds(20)
            ' Pumps messages for up to 20 s while the load runs, so work the loading thread hands
            ' to this thread can run.
            Do While (viewer.IsLoading OrElse Not viewer.IsOpen) AndAlso Date.Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.IsTrue(viewer.IsLoadSuccess)
            Assert.AreEqual(2, viewer.OsiChannelCount)
            ' OsiChannel is zero-based: channel 0 is the file's channel 1, with one point per
            ' sample.
            Assert.AreEqual(3, viewer.OsiChannel(0).PointCount)
            ' Channel 2's third point is sample 3's value, 3*10+2 = 32.
            Assert.AreEqual(32.0F, viewer.OsiChannel(1).PointArray(2).Y)
        End Using
    End Sub

    ''' <summary>
    ''' The T85 reader opened with no file name gives built-in test data: two channels of 13 samples
    ''' over 9 s.
    ''' </summary>
    <Test>
    Public Sub T85_TestReaderGivesTwoChannelsOverANineSecondWindow()
        Using reader As New T85Reader
            Dim channelCount, samplesCount As Integer, start, [end] As Date
            Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
            Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
            ' Nothing as file name, as this reader needs no file.
            reader.OpenStreamReader(Nothing, Nothing)
            reader.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
            Assert.AreEqual(2, channelCount)
            Assert.AreEqual(13, samplesCount)
            ' The window from start to end must be 9000 ms, within 100 ms.
            Assert.AreEqual(9000.0, ([end] - start).TotalMilliseconds, 100)
            Dim sampleDate As Date, value As Single
            reader.ReadStreamSample(Nothing, 2, 1, sampleDate, value, attached)
            Assert.AreEqual(160.0F, value)
            reader.CloseStreamReader()
        End Using
    End Sub

    ''' <summary>
    ''' The i14 reader without a file gives ten channels whose values run through a set of six test
    ''' values in write order.
    ''' </summary>
    <Test>
    Public Sub I14_TestReaderGivesTenChannelsCyclingThroughItsTestValues()
        Dim reader As DALDATOR.Core.INTERFACEs.IPointStreamReader = New i14Reader
        reader.OpenStreamReader(Nothing, Nothing)
        Dim channelCount, samplesCount As Integer, start, [end] As Date
        Dim ranges() As RangeF = Nothing, units() As String = Nothing, names() As String = Nothing
        Dim pens() As Pen = Nothing, uniques() As UniqueState = Nothing, flags()() As OsiFlagData = Nothing, attached() As Object = Nothing
        reader.ReadStreamHeader(Nothing, channelCount, samplesCount, start, [end], ranges, units, names, pens, uniques, flags, attached)
        Assert.AreEqual(10, channelCount)
        Assert.AreEqual(10, ranges.Length)
        Dim sampleDate As Date, value As Single
        ' The 11th value written (channel 1 of sample 2) is the 5th of the six test values.
        reader.ReadStreamSample(Nothing, 1, 2, sampleDate, value, attached)
        Assert.AreEqual(100.0F, value)
        ' Channel 10 of sample 10 is expected to carry the header's end date.
        reader.ReadStreamSample(Nothing, 10, 10, sampleDate, value, attached)
        Assert.AreEqual([end], sampleDate)
        reader.CloseStreamReader()
    End Sub

    ''' <summary>
    ''' i12Demo replays an i12 file as live samples through events, sample by sample with every
    ''' device inside.
    ''' </summary>
    <Test>
    Public Sub I12Demo_ReplaysAnI12FileAsLiveSamples()
        Dim f As String = WriteI12()
        ' _Progress is raised from the playback side, so the values are gathered in a thread-safe
        ' queue.
        Dim values As New Concurrent.ConcurrentQueue(Of Single)
        Dim ended As Boolean
        Using demo As New i12Demo
            Dim channels As Integer
            ' _Begin must already have run when Open returns, as the assertion right after Open
            ' requires.
            AddHandler demo._Begin, Sub(sender, e) channels = e.ChannelCount
            AddHandler demo._Progress, Sub(sender, e) values.Enqueue(e.Sample.Temperature)
            AddHandler demo._End, Sub(sender, e) ended = True
            demo.Open(f)
            Assert.AreEqual(2, channels)
            Dim until As Date = Date.Now.AddSeconds(10)
            ' Waits up to 10 s for the six values of three samples on two devices.
            Do While values.Count < 6 AndAlso Date.Now < until
                Threading.Thread.Sleep(20)
            Loop
            demo.Close()
            ' Take(6) ignores values the replay added before Close took effect; the order is
            ' sample 1 devices 1 and 2, then sample 2, then sample 3.
            Assert.AreEqual({101.0F, 102.0F, 201.0F, 202.0F, 301.0F, 302.0F}, values.Take(6).ToArray())
            Assert.IsTrue(ended)
        End Using
    End Sub

    ''' <summary>Shows a control in a form placed off the screen (away from Xvfb's pointer), so that its
    ''' handles exist and the viewers marshal their drawing to this thread, as in the program.</summary>
    Private Shared Function ShowOffScreen(ByVal control As Control) As Form
        ' Manual start position is needed, or Location is ignored when the form is shown.
        Dim form As New Form With {.Size = New Size(900, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
        ' Fill makes the control take the form's whole client area, so the pixel positions used by
        ' later tests land inside it.
        control.Dock = DockStyle.Fill
        form.Controls.Add(control)
        ' Showing the form creates the window handles the viewers need to marshal work back to
        ' this thread.
        form.Show()
        Return form
    End Function

    ''' <summary>Pumps messages until the condition holds (at most 20 s), then a little longer, so that
    ''' what the loading thread still hands to this thread has run.</summary>
    Friend Shared Sub PumpUntil(ByVal condition As Func(Of Boolean))
        ' The loop stops at 20 s even if the condition never holds; the test's own assertions then
        ' report the failure.
        Dim until As Date = Date.Now.AddSeconds(20)
        Do While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            ' A short sleep keeps the loop from spinning while background threads work.
            Threading.Thread.Sleep(10)
        Loop
        ' Twenty more passes, about 200 ms, let invoked calls still queued after the condition
        ' turned true finish first.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Counts the explorer's finished loads in loads, each once the viewer's last _LoadEnd handler ran:
    ''' the menus' handlers before it Invoke this thread, and a viewer closed before them would leave the
    ''' loading thread waiting.</summary>
    Private Shared Sub CountLoads(ByVal explorer As IPointStreamViewerExplorer, ByVal loads As Runtime.CompilerServices.StrongBox(Of Integer))
        ' Viewers already given a handler, so a viewer whose load begins again (a reload) is not
        ' counted twice per load.
        Dim counted As New HashSet(Of Object)
        AddHandler explorer._ViewerLoadBegin, Sub(s, e)
                                                  ' StrongBox lets the handler raise a count the
                                                  ' caller reads. The handler is added at load begin,
                                                  ' after the menus' handlers, so it runs last; a
                                                  ' viewer counts once per finished load, and a reload
                                                  ' raises the count again.
                                                  If counted.Add(e.Viewer) Then AddHandler e.Viewer._LoadEnd, Sub() loads.Value += 1
                                              End Sub
    End Sub

    ''' <summary>
    ''' A data log opened in the explorer gets a comment viewer; its comments are saved beside the
    ''' file and come back when the file is opened again.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_OpensADataLogInATabAndKeepsItsCommentsBesideIt()
        Dim f As String = WriteDataLog()
        ' The comments file is the data file's path plus ConstComment; it is registered so
        ' TearDown deletes it too.
        _files.Add(f & DaldatorPointStreamTrendViewerComment.ConstComment)
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            Dim viewer = explorer.LoadFile(f)
            ' Waits for the first finished load, counted by CountLoads.
            PumpUntil(Function() loads.Value = 1)
            Assert.IsTrue(viewer.IsLoadSuccess)
            Assert.AreEqual(1, explorer.Explorer.Viewers.Count)
            Assert.AreEqual(2, DirectCast(viewer, IOsiControl).OsiChannelCount)

            Dim commented = DirectCast(viewer, DaldatorPointStreamTrendViewerComment)
            ' The comment layer lies over the trend and lets it show through.
            Assert.AreEqual(Color.Transparent, DirectCast(commented.DrawArea, Control).BackColor)
            Dim comment As New CommentPoint
            ' Placed at (50, 40) on the draw area, then added to the area's draw list.
            comment.SetPoint(50, 40)
            commented.DrawArea.AddNewDrawObject(comment)
            ' Writes the comments file beside the data log; the reopen below reads it.
            Assert.IsTrue(commented.SaveCommentFile())

            ' Opening the same file again adds a second viewer, not a replacement, as the count of
            ' two shows.
            Dim reopened = DirectCast(explorer.LoadFile(f), DaldatorPointStreamTrendViewerComment)
            PumpUntil(Function() loads.Value = 2)
            Assert.AreEqual(2, explorer.Explorer.Viewers.Count)
            ' The reopened viewer's draw list holds only the saved point, still of type
            ' CommentPoint.
            Assert.AreEqual(1, reopened.DrawArea.DrawList.Count)
            Assert.IsInstanceOf(Of CommentPoint)(reopened.DrawArea.DrawList.Items(0))
        End Using
    End Sub

    ''' <summary>
    ''' After a load the explorer's status strip shows the channel count, the sample count and the
    ''' file's full path.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_StatusBarShowsTheLoadedFileAndItsChannels()
        Dim f As String = WriteDataLog()
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            explorer.LoadFile(f)
            PumpUntil(Function() loads.Value = 1)
            ' Items are found by control name through the strip's item collection.
            Dim status = explorer.Controls.OfType(Of StatusStrip).Single().Items
            Assert.AreEqual("2 [Channels]", status("_Label_DeviceCount").Text)
            Assert.AreEqual("3 [Samples]", status("_Label_SampleCount").Text)
            ' The offline file name label must be visible and hold the exact path passed to
            ' LoadFile.
            Assert.IsTrue(status("_Label_FullFilename_offline").Visible)
            Assert.AreEqual(f, status("_Label_FullFilename_offline").Text)
        End Using
    End Sub

    ''' <summary>Answers the scale question a comment tool asks when both channel groups hold channels with
    ''' its right button (the unique channels' scale), as a user clicks it.</summary>
    Private Shared Function AnswerUniqueDialog() As Timer
        ' A Windows Forms Timer ticks on this thread, also inside the modal loop a click on a
        ' drawing tool starts, so it can click the dialog that loop waits on.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    ' ToList copies the open forms first, since a click that
                                    ' closes a dialog would change Application.OpenForms during
                                    ' the loop.
                                    For Each dialog In Application.OpenForms.OfType(Of OsiUniqueDialog)().ToList()
                                        ' Button_Right answers with the unique channels' scale;
                                        ' Find searches child controls as well.
                                        DirectCast(dialog.Controls.Find("Button_Right", True)(0), Button).PerformClick()
                                    Next
                                End Sub
        answer.Start()
        Return answer
    End Function

    ''' <summary>
    ''' Comments drawn with the mouse in comment mode must scale with their data on zoom and, once
    ''' saved, load back at the pixels where they were drawn.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_CommentsDrawnFromItsMenuFollowTheirDataOnZoomAndLoadBackInPlace()
        ' One sample a second: 2 s, long enough to be zoomed in.
        Dim f As String = TempFile(".dl.txt")
        ' stepMs 1000 puts the three samples at 0, 1 and 2 s.
        WriteDataLogFile(f, 1000, Nothing)
        _files.Add(f & DaldatorPointStreamTrendViewerComment.ConstComment)
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            Dim viewer = DirectCast(explorer.LoadFile(f), DaldatorPointStreamTrendViewerComment)
            PumpUntil(Function() loads.Value = 1)
            ' Channel 2 (unique, -10..10) chosen as in the channel selector.
            viewer.SelectChannel(viewer.OsiChannel(1))
            ' Turning comment editing on must select the pointer tool and put the viewer in
            ' comment mode.
            explorer.MenuItemCommentEditON.PerformClick()
            Assert.AreEqual(DrawToolType.Pointer, viewer.ActiveTool)
            Assert.IsTrue(viewer.IsCommentMode)
            ' The mouse now works the comments: no cursor follows it.
            Assert.IsFalse(explorer.MenuItemShowCursor.Enabled)
            ' A label and a rectangle on the unique channels' scale, drawn with the mouse: the area's own events.
            Dim area = DirectCast(viewer.DrawArea, Control)
            ' OnMouseDown, OnMouseMove and OnMouseUp are protected members of Control, so they are
            ' invoked by reflection with a left-button event at the given point.
            Dim mouse = Sub(name As String, x As Integer, y As Integer) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(area, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
            ' The timer answers the scale question each drawing tool may ask and is disposed once
            ' both comments exist.
            Using answer As Timer = AnswerUniqueDialog()
                explorer.MenuItemCommentLabel.PerformClick()
                ' A press and release at one point place the label at (300, 200).
                mouse("OnMouseDown", 300, 200)
                mouse("OnMouseUp", 300, 200)
                explorer.MenuItemCommentRectangle.PerformClick()
                ' Dragged from (100, 50) to (200, 150): a 100 by 100 px rectangle whose handles 1
                ' and 5 are its opposite corners, as the assertions below use them.
                mouse("OnMouseDown", 100, 50)
                mouse("OnMouseMove", 200, 150)
                mouse("OnMouseUp", 200, 150)
            End Using
            ' Kept, so the same object can be measured after the zoom.
            Dim rectangle = viewer.DrawArea.DrawList.Items.OfType(Of CommentRectangle).Single()
            ' Zoomed in by a tenth at each end of both axes, the rectangle grows with its data (100 px to 125 px).
            explorer.MenuItemCommentEditOff.PerformClick()
            explorer.MenuItemZoomIn.PerformClick()
            ' Cutting a tenth at each end leaves 80 % of the span on the same pixels, so 100 px
            ' become 100 / 0.8 = 125 px, within 1 px.
            Assert.AreEqual(125, rectangle.GetHandleLocation(5).X - rectangle.GetHandleLocation(1).X, 1)
            Assert.AreEqual(125, rectangle.GetHandleLocation(5).Y - rectangle.GetHandleLocation(1).Y, 1)
            ' Back to the full view before saving, so the reopened viewer, which starts in that
            ' view, can be compared with the pixels used while drawing.
            explorer.MenuItemZoomTotalView.PerformClick()
            Assert.IsTrue(viewer.SaveCommentFile())

            ' Loaded back, with channel 2 chosen again, each comment is where it was drawn.
            Dim reopened = DirectCast(explorer.LoadFile(f), DaldatorPointStreamTrendViewerComment)
            PumpUntil(Function() loads.Value = 2)
            ' Channel 2 is chosen again so the unique comments are placed on that channel's scale.
            reopened.SelectChannel(reopened.OsiChannel(1))
            Dim comments = reopened.DrawArea.DrawList.Items
            ' Every comment loaded back must still be marked as belonging to the unique channels'
            ' scale.
            Assert.IsTrue(comments.All(Function(c) DirectCast(c, IPointStreamCommentObject).Unique))
            Dim label = comments.OfType(Of CommentLabel).Single()
            Assert.AreEqual(300, label.Location.X, 1)
            Assert.AreEqual(200, label.Location.Y, 1)
            rectangle = comments.OfType(Of CommentRectangle).Single()
            ' Handles 1 and 5 must be back at (100, 50) and (200, 150), within 1 px.
            Assert.AreEqual(100, rectangle.GetHandleLocation(1).X, 1)
            Assert.AreEqual(50, rectangle.GetHandleLocation(1).Y, 1)
            Assert.AreEqual(200, rectangle.GetHandleLocation(5).X, 1)
            Assert.AreEqual(150, rectangle.GetHandleLocation(5).Y, 1)
        End Using
    End Sub

    ''' <summary>
    ''' The copy command from the file menu must place the printed page image on the clipboard and
    ''' show no dialog.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_CopyClipPutsTheTrendOnTheClipboard()
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            explorer.LoadFile(WriteDataLog())
            PumpUntil(Function() loads.Value = 1)
            ' The image the file manager puts on the clipboard (Mono's clipboard gives no image back).
            Dim copied As Bitmap = Nothing
            ' Keeps the image the file manager makes, since the clipboard is only checked to
            ' contain an image.
            AddHandler explorer.MenuItemFileCopyClip.FileManager._FileCopyClip, Sub(s, e) copied = e.Image
            ' Cleared first, so ContainsImage proves the copy put the image there.
            Clipboard.Clear()
            Dim shown As New List(Of String)
            ' With an empty title and no answers, any visible window other than the form is closed
            ' and its text logged in shown; an empty list means no dialog opened.
            Using closer As Timer = AnswerDialogs(form, String.Empty, New Dictionary(Of String, String), New List(Of String), shown)
                explorer.MenuItemFileCopyClip.PerformClick()
            End Using
            CollectionAssert.IsEmpty(shown)
            Assert.IsTrue(Clipboard.ContainsImage())
            ' The page the print shows: header, trend (channel 1 in red) and value table.
            Assert.AreEqual(New Size(727, 1069), copied.Size)
            ' Scans every pixel for pure red, the pen of channel 1, so the trend was drawn onto
            ' the page.
            Assert.IsTrue(Enumerable.Range(0, 727 * 1069).Any(Function(i) copied.GetPixel(i Mod 727, i \ 727).ToArgb = Color.Red.ToArgb))
        End Using
    End Sub

    ''' <summary>
    ''' Copying the value table after sorting must work with the table's blank new row, which
    ''' belongs to no channel.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_CopyClipOfASortedTableWithItsNewRowDrawsEveryRow()
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(WriteDataLog(), New Runtime.CompilerServices.StrongBox(Of Integer))
            ' The table's new row has no channel; sorted, the dialog hands the table's rows to the copy.
            Dim table = DirectCast(dialog.DataGridView, DataGridView)
            ' Turning this on adds the empty new row at the end of the grid.
            table.AllowUserToAddRows = True
            table.Sort(table.Columns("ChannelName"), ComponentModel.ListSortDirection.Ascending)
            ' The condition is true at once, so this only runs the extra message passes that let
            ' the sort settle.
            PumpUntil(Function() True)
            ' Asks for the table only at the page size used elsewhere; no exception and the right
            ' size are all that is checked.
            Using image As Bitmap = dialog.Explorer.CopyClip(727, 1069, Nothing, "", PointStreamTrendCopyClipTarget.Table)
                Assert.AreEqual(New Size(727, 1069), image.Size)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Starting a demo of an i12 file in the explorer must feed the viewer with the recording's
    ''' samples as live data.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_DemoOfAnI12FileReplaysItAsLiveData()
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            ' Returns the viewer at once while the replay goes on in the background.
            Dim viewer = DirectCast(explorer.Explorer.LoadDemoFileAsync(WriteI12()), IOsiControl)
            ' The explorer's tab timer reads the viewer's data while the samples come in.
            PumpUntil(Function() viewer.OsiChannelCount = 2 AndAlso viewer.OsiChannel(0).PointCount >= 4)
            ' In a demo the online data and the open data are the same object.
            Assert.AreSame(viewer.OnlineData, viewer.OpenData)
            ' Device 1's temperatures of the recording (101, 201, 301), replayed in a loop.
            Assert.AreEqual({101.0F, 201.0F, 301.0F, 101.0F}, viewer.OsiChannel(0).PointArray.Select(Function(p) p.Y).SkipWhile(Function(v) v <> 101.0F).Take(4).ToArray())
            ' Close must stop the demo and report success before the form is disposed.
            Assert.IsTrue(explorer.Explorer.Close())
        End Using
    End Sub

    ''' <summary>
    ''' A demo viewer replays a data log in a loop until closed; pausing lets its points be read
    ''' while they do not change.
    ''' </summary>
    <Test>
    Public Sub DemoViewer_ReplaysADataLogAsLiveSamplesUntilClosed()
        Dim f As String = WriteDataLog()
        Dim viewer As New DaldatorPointStreamTrendViewerDemo
        Using form As Form = ShowOffScreen(viewer)
            Dim ended As Boolean
            viewer.LoadDemoFileAsync(f)
            ' The generator exists once LoadDemoFileAsync has returned, so its _End handler can be
            ' added before the replay could end.
            Dim demo = viewer.DemoGenerator
            AddHandler demo._End, Sub(s, e) ended = True
            ' The channels are set up before the call returns, so no waiting is needed for this
            ' count.
            Assert.AreEqual(2, viewer.OsiChannelCount)
            ' The replay posts a refresh for every sample without pause, so no DoEvents runs while it plays:
            ' Mono's would serve that flood for good. The playback thread adds the samples itself.
            Assert.IsTrue(Threading.SpinWait.SpinUntil(Function() viewer.OsiChannel(1).PointCount >= 4, 20000))
            ' Paused between samples, the channel is read while the playback thread trims nothing.
            demo.SetPaused(True)
            ' SetPaused only asks; Paused turns True once the playback thread actually waits, so
            ' the point array is stable from then on.
            Assert.IsTrue(Threading.SpinWait.SpinUntil(Function() demo.Paused, 20000))
            ' Copied to an array at once, so later asserts work on a snapshot.
            Dim values() As Single = viewer.OsiChannel(1).PointArray.Select(Function(p) p.Y).ToArray()
            ' The recording's values of channel 2 (12, 22, 32), replayed in a loop without pause: samples
            ' older than the 10 s window have scrolled out when the replay ran that long.
            Assert.AreEqual({12.0F, 22.0F, 32.0F, 12.0F}, values.SkipWhile(Function(v) v <> 12.0F).Take(4).ToArray())
            ' Closed while paused, the playback thread is stopped and the demo ends.
            Assert.IsTrue(viewer.Close())
            ' _End may be raised through this thread, so messages are pumped until it has run.
            PumpUntil(Function() ended)
            Assert.IsFalse(demo.IsBusy)
        End Using
    End Sub

    ''' <summary>
    ''' Samples fed with SetSample appear as points, and each channel's moving average drives a bar
    ''' that takes room at the right of its plot.
    ''' </summary>
    <Test>
    Public Sub OnlineViewer_SetSampleFeedsItsChannelsAndTheirMovingAverageBars()
        Dim viewer As New DaldatorPointStreamTrendViewerOnline
        Using form As Form = ShowOffScreen(viewer)
            ' Two channels with ranges 0..100 and 0..10 and units "C" and "V".
            viewer.Open(New OpenOnlineData(2, 10000, {New RangeF(0, 100), New RangeF(0, 10)}, {"C", "V"}))
            ' The bar value is the channel's moving average (005's AvgBuilder in Moving mode).
            Dim expected As New AvgBuilder(AvgMode.Moving, 210)
            Dim average As Double
            For Each value As Single In {10.0F, 20.0F, 60.0F}
                viewer.SetSample(0, Date.Now, value)
                ' Channel 2 gets a constant 5 so that both channels receive one point per round.
                viewer.SetSample(1, Date.Now, 5.0F)
                average = expected.GetAvg(value)
            Next
            ' Three calls for channel 0 give three points.
            Assert.AreEqual(3, viewer.OsiChannel(0).PointCount)
            ' yCurAvg must equal the last moving average within 0.0001.
            Assert.AreEqual(average, DirectCast(viewer.OsiChannel(0), IOnlineChannel).yCurAvg, 0.0001)
            ' Painted, the bars take their room at the right of every channel's plot.
            viewer.Refresh()
            Assert.Greater(DirectCast(viewer.OsiChannel(0), ICarSystem).CarSysPadding.Right, 0)
            viewer.SetShowBars(False)
            viewer.Refresh()
            ' Without bars, no room is reserved at the right.
            Assert.AreEqual(0, DirectCast(viewer.OsiChannel(0), ICarSystem).CarSysPadding.Right)
        End Using
    End Sub

    ''' <summary>
    ''' A 3-sample load reports 0 % at the start and one more report per sample up to 100 %.
    ''' </summary>
    <Test>
    Public Sub OfflineViewer_ReportsLoadProgressUpTo100Percent()
        Dim f As String = WriteDataLog()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            Dim percentages As New Concurrent.ConcurrentQueue(Of Integer)
            ' Reports arrive from the loading side, so they are gathered in a thread-safe queue.
            AddHandler viewer._LoadProgress, Sub(s, e) percentages.Enqueue(e.ProgressPercentage)
            viewer.LoadFileAsync(f)
            PumpUntil(Function() viewer.IsOpen AndAlso Not viewer.IsLoading)
            Assert.IsTrue(viewer.IsLoadSuccess)
            ' From the start, one report per sample of the 3-sample file.
            Assert.AreEqual({0, 33, 67, 100}, percentages.Distinct().ToArray())
        End Using
    End Sub

    ''' <summary>One channel, long enough to be loading still when the cancel comes.</summary>
    Private Function WriteLongDataLog() As String
        ' One channel of 100000 samples, one every millisecond, all with value 50.
        Dim f As String = TempFile(".dl.txt")
        Using dl As New DataLogger
            dl.OpenStreamWriter(Nothing, f)
            ' The end is 99.999 s after the start, the offset of the last sample, 99999 ms.
            dl.WriteStreamHeader(Nothing, 1, 100000, StartDate, StartDate.AddSeconds(99.999), {New RangeF(0, 100)}, {"C"}, {"Temp"}, {New Pen(Color.Red)}, {UniqueState.Unique}, Nothing)
            For s As Integer = 1 To 100000
                ' The offset s - 1 puts sample s at (s - 1) ms after the start.
                dl.WriteStreamSample(Nothing, 1, s, s - 1, 50)
            Next
            dl.CloseStreamWriter()
        End Using
        Return f
    End Function

    ''' <summary>
    ''' Cancelling a running load must stop it before 100 %, end IsLoading, raise _LoadEnd and mark
    ''' the load cancelled, not successful.
    ''' </summary>
    <Test>
    Public Sub OfflineViewer_CancelStopsARunningLoadAsCanceled()
        Dim f As String = WriteLongDataLog()
        Using viewer As New DaldatorPointStreamTrendViewerOffline
            Dim percentage As Integer, ended As Boolean
            AddHandler viewer._LoadProgress, Sub(s, e) percentage = e.ProgressPercentage
            AddHandler viewer._LoadEnd, Sub(s, e) ended = True
            viewer.LoadFileAsync(f)
            ' Waits until the load is under way, so the cancel hits a running load.
            Threading.SpinWait.SpinUntil(Function() percentage > 0, 20000)
            ' As the file manager does before it loads another file, and Close does.
            viewer.CancelLoadingAndWaitForExit()
            ' The load did not reach the end of the 100000 samples.
            Assert.Less(percentage, 100)
            ' CancelLoadingAndWaitForExit returns only after the load has stopped, so IsLoading is
            ' already False here.
            Assert.IsFalse(viewer.IsLoading)
            ' The aborted worker raises _LoadEnd, then marks the load cancelled, after IsLoading went False.
            Assert.IsTrue(Threading.SpinWait.SpinUntil(Function() ended AndAlso viewer.IsLoadCanceled, 5000))
            Assert.IsFalse(viewer.IsLoadSuccess)
        End Using
    End Sub

    ''' <summary>Answers the InputBoxes titled title by their prompts, as a user types; any other window that opens
    ''' (an error box) is closed and its text kept in shown.</summary>
    Private Shared Function AnswerDialogs(ByVal owner As Form, ByVal title As String, ByVal answers As Dictionary(Of String, String), ByVal asked As List(Of String), ByVal shown As List(Of String)) As Timer
        ' A Windows Forms Timer, so the ticks run on this thread inside the modal loop of the
        ' InputBox the menu click opened.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    ' Copied to a list because closing a box inside the loop would
                                    ' change Application.OpenForms; the owner and hidden forms are
                                    ' passed over.
                                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot owner AndAlso f.Visible).ToList()
                                        ' The first label's text is taken as the prompt; a box
                                        ' without a label gives an empty prompt.
                                        Dim prompt = If(box.Controls.OfType(Of Label).Select(Function(l) l.Text).FirstOrDefault(), String.Empty)
                                        ' A window with another title, or a prompt without an
                                        ' answer, is logged as "title: prompt" and closed, so a
                                        ' test can assert that none appeared.
                                        If box.Text <> title OrElse Not answers.ContainsKey(prompt) Then shown.Add(box.Text & ": " & prompt) : box.Close() : Continue For
                                        ' Each prompt is answered once; a box still closing after
                                        ' its OK click is left alone on later ticks.
                                        If asked.Contains(prompt) Then Continue For ' answered, closing
                                        asked.Add(prompt)
                                        ' The answer goes into the first text box, then the OK
                                        ' button is clicked as a user would.
                                        box.Controls.OfType(Of TextBox).First().Text = answers(prompt)
                                        box.Controls.OfType(Of Button).First(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
                                    Next
                                End Sub
        answer.Start()
        Return answer
    End Function

    ''' <summary>Opens the stand-alone viewer dialog off the screen and loads the file through its explorer
    ''' (loads: see CountLoads).</summary>
    Private Shared Function OpenInViewerDialog(ByVal f As String, ByVal loads As Runtime.CompilerServices.StrongBox(Of Integer)) As DaldatorPointStreamTrendViewerDialog
        ' The dialog is given the temp folder path and placed off the screen; it is shown without
        ' modal wait, so the test keeps running.
        Dim dialog As New DaldatorPointStreamTrendViewerDialog(Path.GetTempPath()) With {.StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
        dialog.Show()
        ' Counting is set up before the load starts, so the load's begin event cannot be missed.
        CountLoads(dialog.Explorer, loads)
        ' Loads through the explorer's file array method with a single file.
        dialog.Explorer.LoadFileArrayAsync({f})
        ' The dialog is returned only after the first load has finished.
        PumpUntil(Function() loads.Value = 1)
        Return dialog
    End Function

    ''' <summary>
    ''' The viewer dialog shows the loaded file's path and counts in its status strip and one row
    ''' per channel in its value table.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_ShowsALoadedFileInItsStatusBarAndValueTable()
        Dim f As String = WriteDataLog()
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(f, New Runtime.CompilerServices.StrongBox(Of Integer))
            Dim status = dialog.Controls.OfType(Of StatusStrip).Single().Items
            Assert.AreEqual(f, status("_Label_FullFilename").Text)
            ' The dialog labels the count with "[Devices]", where the explorer uses "[Channels]".
            Assert.AreEqual("2 [Devices]", status("_Label_DeviceCount").Text)
            Assert.AreEqual("3 [Samples]", status("_Label_SampleCount").Text)
            ' The value table lists each channel with its name and scale.
            Dim table = DirectCast(dialog.DataGridView, DataGridView)
            ' Rows follow the channel order, named as written in the header.
            Assert.AreEqual({"Temp", "Emis"}, table.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ChannelName").Value)).ToArray())
            ' Row 1 is the second channel, whose scale runs from -10 to 10.
            Assert.AreEqual({-10.0F, 10.0F}, {CSng(table.Rows(1).Cells("ScalingFrom").Value), CSng(table.Rows(1).Cells("ScalingTo").Value)})
        End Using
    End Sub

    ''' <summary>
    ''' Channels of an i12 file are named after its devices, the names stored in Format5.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_NamesTheChannelsOfAnI12FileAfterItsDevices()
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(WriteI12(), New Runtime.CompilerServices.StrongBox(Of Integer))
            Dim table = DirectCast(dialog.DataGridView, DataGridView)
            Assert.AreEqual({"Pyro A", "Pyro B"}, table.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ChannelName").Value)).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' A RoiD file loads through the dialog like any other format.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_LoadsARoiDFile()
        Dim f As String = TempFile(".RoiD")
        File.WriteAllLines(f, {"Date" & vbTab & "Time" & vbTab & "Sec after 00:00" & vbTab & "Pyrometer" & vbTab & "Emissivity",
                               "2026-12-14" & vbTab & "10:00:00" & vbTab & "36000250" & vbTab & "850" & vbTab & "95",
                               "2026-12-14" & vbTab & "10:00:01" & vbTab & "36001500" & vbTab & "870" & vbTab & "96"})
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(f, New Runtime.CompilerServices.StrongBox(Of Integer))
            Dim viewer = DirectCast(dialog.SelectedViewer, IOsiControl)
            Assert.IsTrue(dialog.SelectedViewer.IsLoadSuccess)
            ' Point 1 of channel 0 is the second row's Pyrometer value, 870.
            Assert.AreEqual(870.0F, viewer.OsiChannel(0).PointArray(1).Y)
        End Using
    End Sub

    ''' <summary>
    ''' Preview from the file menu asks for the comment once and shows a page. A later fast print
    ''' must add one job to the printer queue, so the test needs an installed printer.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_PrintPreviewFromItsFileMenuAsksForTheCommentAndShowsThePage_AndAFastPrintAfterItReachesThePrinter()
        ' Without a printer NUnit marks the test inconclusive instead of failing it.
        Assume.That(Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0, "Mono previews only for an installed printer (.ci/run adds one)")
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(WriteDataLog(), New Runtime.CompilerServices.StrongBox(Of Integer))
            ' The preview item is searched for in all drop-down menus and must occur only once.
            Dim item = dialog.MenuStrip.Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolMenuItemCarSystemFilePreview)).Single()
            Dim printed As Boolean, asked As Integer, shown As New List(Of String), pagePixels As Integer = -1
            AddHandler dialog.FileManager._FilePrintEnd, Sub(s, e) printed = True
            ' The comment question is answered; once printed, the preview's page is looked at and the preview
            ' closed; any other window but the printing status (an error box) is closed and its title kept in shown.
            Dim answer As New Timer With {.Interval = 100}, until As Date = Date.Now.AddSeconds(30)
            AddHandler answer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot dialog AndAlso f.Visible).ToList()
                                            ' The comment question is accepted with its button and
                                            ' counted, so the test can check it came once.
                                            If TypeOf box Is PointStreamTrendCommentDialog Then
                                                asked += 1
                                                DirectCast(box.Controls("Button_Accept"), Button).PerformClick()
                                            ElseIf TypeOf box Is PrintPreviewDialog Then
                                                ' The preview is left open until _FilePrintEnd has
                                                ' run or the time limit has passed.
                                                If Not printed AndAlso Date.Now < until Then Continue For
                                                Dim page = box.Controls.OfType(Of PrintPreviewControl).Single()
                                                Try
                                                    Using image As New Bitmap(page.Width, page.Height)
                                                        page.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
                                                        ' White pixels of the page drawn into a bitmap; the
                                                        ' count tells whether a page is shown on the grey
                                                        ' background.
                                                        pagePixels = Enumerable.Range(0, image.Width * image.Height).Count(Function(i) image.GetPixel(i Mod image.Width, i \ image.Width).ToArgb = Color.White.ToArgb)
                                                    End Using
                                                Catch ex As Exception
                                                    shown.Add(ex.Message) ' a page the preview cannot paint
                                                End Try
                                                box.Close()
                                            ElseIf box.GetType().DeclaringType IsNot GetType(PrintControllerWithStatusDialog) Then
                                                shown.Add(box.Text) : box.Close()
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            ' Blocks in the modal loops until the timer has closed the preview.
            item.PerformClick()
            CollectionAssert.IsEmpty(shown)
            Assert.AreEqual(1, asked)
            ' The preview shows the page (white) on its grey ground.
            Assert.Greater(pagePixels, 1000)
            ' A fast print after the preview is a job of the printer (CUPS lists it).
            Dim jobs = Function() Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Split(ChrW(10)).Length
            Dim before As Integer = jobs()
            ' The fast print item is found the same way as the preview item and clicked while the
            ' timer still answers windows.
            dialog.MenuStrip.Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolMenuItemCarSystemFileFastPrint)).Single().PerformClick()
            ' The timer is stopped before the last checks, so it cannot close more windows.
            answer.Dispose()
            CollectionAssert.IsEmpty(shown)
            Assert.AreEqual(before + 1, jobs())
        End Using
    End Sub

    ''' <summary>
    ''' Temperature correction from the context menu asks for the wavelength and the new emissivity,
    ''' then reloads the same viewer with corrected temperatures.
    ''' </summary>
    <Test>
    Public Sub ViewerDialog_TemperatureCorrectionFromItsContextMenuReloadsTheFileCorrected()
        Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
        Using dialog As DaldatorPointStreamTrendViewerDialog = OpenInViewerDialog(WriteDataLog(), loads)
            Dim viewer = DirectCast(dialog.SelectedViewer, IOsiControl)
            ' Before the correction, point 2 of channel 0 is sample 3's value, 3*10+1 = 31.
            Assert.AreEqual(31.0F, viewer.OsiChannel(0).PointArray(2).Y)

            Dim item = dialog.ContextMenuStrip.Items.OfType(Of ToolMenuItemCarSystemFileViewHistoryForTemperatureCorrection).Single()
            ' Answers keyed by the exact prompt text of each InputBox.
            Dim answers As New Dictionary(Of String, String) From {{"Effective wavelength (>0):", "2.35"}, {"New emissivity (1..100):", "50"}}
            Dim asked As New List(Of String), shown As New List(Of String)
            ' Only boxes titled like the menu item are answered; anything else lands in shown.
            Using answer As Timer = AnswerDialogs(dialog, item.Text, answers, asked, shown)
                item.PerformClick()
                ' The reload is counted as a second load of the same viewer.
                PumpUntil(Function() loads.Value = 2)
            End Using
            ' Both prompts must have been asked, in the dictionary's order.
            CollectionAssert.AreEqual(answers.Keys, asked)
            CollectionAssert.IsEmpty(shown)
            ' The file is read again with each reading corrected from 100 % to 50 % emissivity at 2.35 µm.
            Assert.AreSame(viewer, dialog.SelectedViewer)
            Assert.AreEqual(3, viewer.OsiChannel(0).PointCount)
            ' The expected value comes from the same correction function applied to the old
            ' reading with the answers given.
            Assert.AreEqual(Pyrometry.Temperature.CorrectEmissivity(31.0F, 2.35F, 50.0F), viewer.OsiChannel(0).PointArray(2).Y)
            ' Only the temperature channel ("C"): the emissivity channel ("%") keeps its readings.
            Assert.AreEqual(32.0F, viewer.OsiChannel(1).PointArray(2).Y)
        End Using
    End Sub

    ''' <summary>
    ''' The polygon tool starts a two-point polygon on a mouse press and closes it to a triangle on
    ''' release without a move.
    ''' </summary>
    <Test>
    Public Sub PolygonTool_DrawsFromThePressAndClosesATriangleOnRelease()
        Dim area As New DALDATORDrawAreaFile
        Using form As Form = ShowOffScreen(area)
            ' The polygon tool is selected on the area before the mouse events.
            area.ActiveTool = DrawToolType.Polygon
            ' The mouse as the user works it: the area's own mouse events.
            Dim mouse = Sub(name As String) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(area, {New MouseEventArgs(MouseButtons.Left, 1, 50, 40, 0)})
            ' A press adds a polygon of two points at the pointer, drawn while the button is held.
            mouse("OnMouseDown")
            ' The press adds the polygon as the draw list's first item.
            Dim polygon = DirectCast(area.DrawList.Items(0), DrawPolygon)
            Assert.AreEqual(2, polygon.HandleCount)
            ' Painted while the button is still down, as a user would see it.
            area.Refresh()
            ' Released without a move, it is widened to a triangle below the press point.
            mouse("OnMouseUp")
            Assert.AreEqual(3, polygon.HandleCount)
            ' (50, 47) lies 7 px below the press point, inside the triangle made on release.
            Assert.IsTrue(polygon.PointInObject(50, 47))
        End Using
    End Sub

    ''' <summary>
    ''' Copy and paste must add a second, moved rectangle and leave the original where it was.
    ''' </summary>
    <Test>
    Public Sub DrawArea_CopyAndPasteAddAMovedCopyAndLeaveTheOriginal()
        Dim area As New DALDATORDrawAreaFile
        Using form As Form = ShowOffScreen(area)
            Dim original As New DrawRectangle(10, 10, 30, 30)
            area.AddNewDrawObject(original)
            ' Only a selected object is copied.
            original.Selected = True
            area.EditCopy()
            ' The pasted copy is placed at (50, 50).
            area.EditPaste(50, 50)
            Assert.AreEqual(2, area.DrawList.Count)
            ' The copy is the one object in the list that is not the original.
            Dim pasted = area.DrawList.Items.Cast(Of IDrawObject)().Single(Function(o) o IsNot original)
            Assert.IsTrue(pasted.PointInObject(65, 65))
            ' The original still covers (15, 15) but not the pasted copy's point (65, 65).
            Assert.IsTrue(original.PointInObject(15, 15) AndAlso Not original.PointInObject(65, 65))
        End Using
    End Sub

    ''' <summary>
    ''' A saved drawing must load back, and a file holding another serialized type must be refused
    ''' with an error that wraps the serializer's exception.
    ''' </summary>
    <Test>
    Public Sub DrawArea_OpensItsSavedDrawingButRefusesAFileHoldingAnotherType()
        Dim area As New DALDATORDrawAreaFile
        Using form As Form = ShowOffScreen(area)
            area.AddNewDrawObject(New DrawRectangle(10, 10, 30, 30))
            Dim saved As String = TempFile(".drw")
            ' Save, then load into the same area; afterwards a single rectangle must be left at
            ' its place.
            Assert.IsTrue(area.SaveFile(saved))
            Assert.IsTrue(area.LoadFromFile(saved))
            Assert.IsTrue(area.DrawList.Items.Cast(Of IDrawObject)().Single().PointInObject(15, 15))
            Dim foreign As String = TempFile(".drw")
            Using fs As New FileStream(foreign, FileMode.Create)
                ' A valid binary stream of a Hashtable, the wrong type for a drawing file.
                Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New Hashtable)
            End Using
            Dim ex = Assert.Throws(Of ExFileOpenException)(Sub() area.LoadFromFile(foreign))
            ' The inner exception shows the refusal comes from deserializing the content, not from
            ' opening the file.
            Assert.IsInstanceOf(Of Runtime.Serialization.SerializationException)(ex.InnerException)
        End Using
    End Sub

    ''' <summary>
    ''' When a viewer closes, a comments file it could not load must be left as it was.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_ClosingAViewerKeepsACommentsFileItCouldNotLoad()
        Dim f As String = WriteDataLog()
        Dim comments As String = f & DaldatorPointStreamTrendViewerComment.ConstComment
        _files.Add(comments)
        ' Text the comments reader cannot load, created before the file is opened in the explorer.
        File.WriteAllText(comments, "not a comments file")
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            explorer.LoadFile(f)
            PumpUntil(Function() loads.Value = 1)
            Assert.IsTrue(explorer.Explorer.Close())
        End Using
        ' Checked after the form is disposed: the file still holds the same text.
        Assert.AreEqual("not a comments file", File.ReadAllText(comments))
    End Sub

    ''' <summary>
    ''' While a comment label is being edited the form uses the label's own accept button; when
    ''' editing ends the form's own accept and cancel buttons must come back.
    ''' </summary>
    <Test>
    Public Sub CommentEdit_GivesTheFormItsOwnAcceptAndCancelButtonsBack()
        Dim area As New DALDATORDrawAreaCommentFile
        Using form As Form = ShowOffScreen(area)
            Dim ok As New Button, cancel As New Button
            form.Controls.AddRange({ok, cancel})
            form.AcceptButton = ok
            form.CancelButton = cancel
            Dim label As New CommentLabel
            area.AddNewDrawObject(label)
            label.ShowEdit(area)
            ' While editing, the form's AcceptButton is the label's.
            Assert.AreSame(label.AcceptButton, form.AcceptButton)
            label.HideEdit()
            ' Both buttons are restored as they were, not just the accept button.
            Assert.AreSame(ok, form.AcceptButton)
            Assert.AreSame(cancel, form.CancelButton)
        End Using
    End Sub

    ''' <summary>
    ''' CloseViewer must dispose the viewer and take it out of the explorer's list.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_CloseViewerClosesTheViewer()
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            Dim viewer = explorer.LoadFile(WriteDataLog())
            PumpUntil(Function() loads.Value = 1)
            explorer.CloseViewer(viewer)
            ' Disposal may come through queued messages, so they are pumped until the viewer
            ' reports it.
            PumpUntil(Function() viewer.IsDisposed)
            Assert.IsTrue(viewer.IsDisposed)
            Assert.AreEqual(0, explorer.Explorer.Viewers.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Comments fitted to an image of another size must keep their place relative to the chart
    ''' area.
    ''' </summary>
    <Test>
    Public Sub ExplorerEx_CommentsFittedToAnImageOfAnotherSizeLieOnItsChartArea()
        Dim explorer As New ExplorerEx
        Using form As Form = ShowOffScreen(explorer)
            Dim loads As New Runtime.CompilerServices.StrongBox(Of Integer)
            CountLoads(explorer.Explorer, loads)
            Dim viewer = DirectCast(explorer.LoadFile(WriteDataLog()), DaldatorPointStreamTrendViewerComment)
            PumpUntil(Function() loads.Value = 1)
            ' A rectangle on the unique channels' scale (channel 2), as the comment tools draw one.
            viewer.SelectChannel(viewer.OsiChannel(1))
            ' Marked unique by hand, the way the comment tools mark comments drawn on channel 2's
            ' scale.
            Dim rectangle As New CommentRectangle With {.Unique = True}
            viewer.DrawArea.AddNewDrawObject(rectangle)
            ' Moves the rectangle by (100, 50), then drags handle 5 to (200, 150), giving corners
            ' (100, 50) and (200, 150).
            DirectCast(rectangle, IDrawObject).Move(New Point(100, 50))
            DirectCast(rectangle, IDrawObject).MoveHandleTo(New Point(200, 150), 5)
            ' Records the comments' bounds against the current chart before fitting them to
            ' another size.
            viewer.FitCommentBounds()
            ' Fitted as CopyClipComment fits them to an image twice the chart's size, whose chart spans
            ' (0, 0) to its last pixel: the rectangle lies at twice its place.
            Dim chart = viewer.CarSysBounds
            ' The chart spans pixels 0..Width, so 2 * Width + 1 pixels make the last pixel 2 *
            ' Width and the scale exactly 2: (100, 50) becomes (200, 100) and (200, 150) becomes
            ' (400, 300).
            viewer.FitDrawObjects(New Size(2 * chart.Width + 1, 2 * chart.Height + 1), True)
            Assert.AreEqual(New Point(200, 100), rectangle.GetHandleLocation(1))
            Assert.AreEqual(New Point(400, 300), rectangle.GetHandleLocation(5))
        End Using
    End Sub

End Class
