Imports DALDATOR.Core.Structures
Namespace Classes
Public Class t90Builder
    ' Der t90 ist eine Konstante.
    ' Die Berechnung ist einfacher als beim faktor.
    ' Jeder Abfragewert - action - fließt normal über 4*t90 ein.
    ' Er wird danach jedoch auch wieder Subtrahiert.

    Private _total As Double
    Private _result As Double
    Private _init As Boolean
    Private _lastDate As Date
    Private _lastDurationSample2Sample As Int64
    ''' <summary>
    ''' For the first second after construction, the timed overload returns the raw sample. Reset
    ''' does not restart this delay.
    ''' </summary>
    Private _init_delay As Date = Date.Now.AddMilliseconds(Helper.Constants.MillisecondProSecond)

    Public Sub New()
    End Sub

    ' Directly use t90 in milliseconds and calculate durationSample2Sample
    Public Function GetAvg(ByVal sample As Double, ByVal t90 As Int64) As Double
        Try
            If Date.Now < _init_delay Then Return sample
            ' Der Durchschnitt muß über die geschätzte Anzahl von Werten pro Sekunde berechnet werden.
            ' Diese Summe wird jedoch mit dem invertierten Faktor geteilt (Messung self), daher keine default_faktor.
            If _lastDate.Ticks = 0 Then Return sample
            If _init = False Then
                ' The measured time between two samples, as the fps overload uses 1000 / fps.
                _lastDurationSample2Sample = CLng((Date.Now - _lastDate).TotalMilliseconds)

            End If
            If t90 = 0 Then Return sample
            Return GetAvg(sample, t90, _lastDurationSample2Sample)
        Finally
            ' This runs on every exit, including the early returns, so the gap is always measured
            ' from the previous call.
            _lastDate = Date.Now
        End Try
    End Function

    ' Calculate durationSample2Sample by framesPerSecond
    Public Function GetAvg(ByVal sample As Double, ByVal t90 As Int64, ByVal fps As Int32) As Double
        If t90 = 0 Then Return sample
        If fps <= 0 Then Throw New ArgumentException(New ArgumentException().Message, "fps")
        ' Worked example: t90 = 1000 and fps = 10 give 4000 / (10 * 100) = 4.
        Return GetAvg(sample, (4 * t90) / ((10 * (1000 / fps))))
    End Function

    ' Directly use durationSample2Sample 
    Public Function GetAvg(ByVal sample As Double, ByVal t90 As Int64, ByVal durationSample2Sample As Int64) As Double
        If durationSample2Sample <= 0 Then Throw New ArgumentException(New ArgumentException().Message, "durationSample2Sample")
        ' Worked example: t90 = 5000 and durationSample2Sample = 100 give 20000 / 1000 = 20.
        Return GetAvg(sample, ((4 * t90) / (10 * durationSample2Sample)))
    End Function

    Public Function GetAvg(ByVal sample As Double, ByVal faktor As Double) As Double
        Try
            ' Der Parameter "faktor" sieht zwar wie ein Wachstumsfaktor aus, ist es aber nicht.
            ' Er wird als Hohe Zahl übermiittelt, teilt somit einem Wert einen kleinen Gewichtungsanteil zu.
            ' Wird er nun direkt als Faktor eigesetzt, erhält man ein leichtes Oszillieren.
            If faktor <= 0 Then Return sample
            ' The seed is sample * faktor so the first result equals the sample. After that,
            ' result moves 1/faktor of the way to each sample. With faktor 4, result 10 and sample
            ' 14: total 40 - 10 + 14 = 44, result 11.
            If _init = False Then
                _total = sample * faktor
                _result = sample
            Else
                _total = _total - _result + sample
                _result = _total / faktor
            End If
            _init = True
            ' wird nur angezeigt
            Return _result

        Catch ex As Exception
            ' After the break, the function returns the Double default, 0.
            Debugger.Break()
        End Try
    End Function

    Public Sub Reset()
        _init = False
        _lastDate = Nothing
    End Sub
End Class
End Namespace
