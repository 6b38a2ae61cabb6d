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

    Private Class Caption
        Inherits DALDATOR.Framework.Core.Classes.LanguageProperty
    End Class

    <Test>
    Public Sub LanguageProperty_RaisesForANewLanguageAndOnRequestOnly()
        Dim c As New Caption()
        Dim seen As New List(Of DALDATOR.Core.INTERFACEs.ILanguage)
        AddHandler c._LanguageChanged, Sub(s, e) seen.Add(e.Language)
        Dim language As New DALDATOR.Core.Classes.Language()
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
            t.Start(40)
            Assert.IsTrue(t.IsRunning)
            Assert.Throws(Of Exception)(Sub() t.SetTimeOut(10))
            t.Start()
            Threading.Thread.Sleep(60)
            Assert.IsTrue(t.TimeOutExceeded())
            Assert.IsFalse(CBool(t.Start()))
            t.Start(1000)
            t.Ignore()
            Assert.IsFalse(t.IsRunning)
            CollectionAssert.AreEqual(New String() {"begin", "exceeding", "exceeded", "begin", "ignored"}, raised)
        End Using
    End Sub

End Class
