Imports NUnit.Framework

''' <summary>The Framework parts (022, 013, 023, 021) through their own classes.</summary>
<TestFixture>
Public Class FrameworkTests

    <Test>
    Public Sub MeasuringStep_ResumeKeepsTheFirstStartDateAndResetClears()
        Dim s As New DALDATOR.Framework.Core.Classes.MeasuringSTEP()
        s.Start()
        Dim first As Date = s.SampleStartDate
        Threading.Thread.Sleep(30)
        s.Stop()
        Assert.GreaterOrEqual(s.Duration, 20L)
        Assert.LessOrEqual(s.SampleStartDate, s.SampleStopDate)
        s.Start()
        Assert.AreEqual(first, s.SampleStartDate)
        s.Reset()
        Assert.AreEqual(0L, s.Duration)
    End Sub

    <Test>
    Public Sub DoubleTrackBar_StepsKeepLowBelowHighByMinDiff()
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl()
            t.SetDefaultValues(10, 0, 6, 4, 2)
            t.IncrementTHUMBLow()
            t.DecrementTHUMBHigh()
            Assert.AreEqual(4, t.ValueLow)
            Assert.AreEqual(6, t.ValueHigh)
            t.IncrementTHUMBDiff()
            Assert.AreEqual(5, t.InnerRange.Min)
            Assert.AreEqual(7, t.InnerRange.Max)
            t.IncrementTHUMBHigh()
            Assert.AreEqual(8, t.ValueHigh)
        End Using
    End Sub

    <Test>
    Public Sub DoubleTrackBar_RejectsLowAboveHighAndValuesOutsideTheRange()
        Using t As New DALDATOR.Framework.Core.Classes.DALDATORTrackBarDoubleControl()
            t.SetDefaultValues(10, 0, 6, 4, 2)
            Assert.Throws(Of ArgumentException)(Sub() t.ValueLow = 7)
            Assert.Throws(Of ArgumentException)(Sub() t.ValueHigh = 11)
            Assert.Throws(Of ArgumentException)(Sub() t.MinDiff = 0)
            Assert.AreEqual(4, t.ValueLow)
        End Using
    End Sub

End Class
