' Checks t90Builder, which seeds its average with the first sample and moves it a 1/faktor share
' toward each later sample; Reset reseeds it, and the timed overloads turn t90 and frame rate into
' that faktor.
Imports DALDATOR.Core.Classes
Imports NUnit.Framework

''' <summary>005's averaging builders as the trend and measurement code calls them.</summary>
<TestFixture>
Public Class CoreAveragingTests

    <Test>
    Public Sub T90Builder_FirstSampleSeedsThenMovesOneFaktorOfTheWay()
        Dim b As New t90Builder()
        Assert.AreEqual(10.0, b.GetAvg(10.0, 4.0))
        ' 10 + (14 − 10) / 4 = 11.
        Assert.AreEqual(11.0, b.GetAvg(14.0, 4.0))
        b.Reset()
        Assert.AreEqual(20.0, b.GetAvg(20.0, 4.0))
    End Sub

    <Test>
    Public Sub T90Builder_TimedOverloadsConvertT90AndRejectBadRates()
        Dim b As New t90Builder()
        ' t90 = 1000 ms at 10 fps: faktor 4
        Assert.AreEqual(10.0, b.GetAvg(10.0, 1000L, 10))
        Assert.AreEqual(11.0, b.GetAvg(14.0, 1000L, 10))
        Assert.AreEqual(99.0, b.GetAvg(99.0, 0L, 10))
        Assert.Throws(Of ArgumentException)(Sub() b.GetAvg(1.0, 1000L, 0))
        Assert.Throws(Of ArgumentException)(Sub() b.GetAvg(1.0, 1000L, 0L))
    End Sub

End Class
