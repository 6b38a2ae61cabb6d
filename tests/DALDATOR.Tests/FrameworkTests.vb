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

End Class
