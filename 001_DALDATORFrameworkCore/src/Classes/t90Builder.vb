' Smooths a sample stream with a first-order filter whose weight comes from a response time t90 in
' milliseconds and the spacing between samples. The time-based GetAvg measures that spacing
' itself. The fps and duration overloads turn the spacing into a factor, and the factor overload
' holds the running state in _total and _result. Reset clears the start flag and the last
' timestamp, so smoothing restarts from the next sample.
Namespace Classes
Public Class t90Builder

    Dim _total As Double
    Dim _result As Double
    Dim _init As Boolean
    Dim _lastDate As Date
    Dim _lastDurationSample2Sample As Long

    ''' <summary>
    ''' For the first second after construction, the time-based overload passes samples through
    ''' unchanged.
    ''' </summary>
    Dim _init_delay As Date = Now.AddMilliseconds(1000)

    Function GetAvg(ByVal sample As Double, ByVal t90 As Long) As Double
        Try
            If Now < _init_delay Then Return sample

            ' With no earlier call, or after Reset, the sample passes through. The Finally block
            ' then stamps _lastDate so the next call can measure the spacing.
            If _lastDate.Ticks = 0 Then Return sample

            ' The spacing is re-measured on each call until a call with a positive factor has
            ' seeded the state.
            If _init = False Then
                ' beim initialisieren die dauer zwischen sample ermitteln
                _lastDurationSample2Sample = CLng((Now - _lastDate).TotalMilliseconds)
            End If

            If t90 = 0 Then Return sample
            ' _lastDurationSample2Sample is a Long, so this call picks the duration overload,
            ' which throws ArgumentException for a spacing of 0 ms.
            GetAvg = GetAvg(sample, t90, _lastDurationSample2Sample)

        Finally
            _lastDate = Now
        End Try
    End Function

    Function GetAvg(ByVal sample As Double, ByVal t90 As Long, ByVal fps As Integer) As Double
        If t90 = 0 Then Return sample
        If fps <= 0 Then Throw New ArgumentException(New ArgumentException().Message, "fps")
        ' One sample lasts 1000/fps ms. Example: t90 1000 at 25 fps gives 4000 / (10 * 40) = 10.
        GetAvg = Me.GetAvg(sample, ((4 * t90) / (10 * (1000 / fps))))
    End Function

    Function GetAvg(ByVal sample As Double, ByVal t90 As Long, ByVal durationSample2Sample As Long) As Double
        If durationSample2Sample <= 0 Then Throw New ArgumentException(New ArgumentException().Message, "durationSample2Sample")
        ' Example: t90 1000 with samples 100 ms apart gives 4000 / 1000 = 4.
        GetAvg = Me.GetAvg(sample, ((4 * t90) / (10 * durationSample2Sample)))
    End Function

    ''' <summary>
    ''' _total holds faktor times the current result, and each step swaps one result's worth for the
    ''' new sample. Example with faktor 4: sample 10 seeds _total at 40 and returns 10. Sample 20
    ''' then gives _total 50 and returns 12.5.
    ''' </summary>
    Function GetAvg(ByVal sample As Double, ByVal faktor As Double) As Double
        Try
            If faktor <= 0 Then Return sample

            If _init = False Then
                _total = sample * faktor
                _result = sample
            Else
                _total -= _result
                _total += sample
                _result = _total / faktor
            End If
            _init = True
            Return _result
        Catch ex As Exception
            Stop
        End Try
    End Function

    Sub Reset()
        _init = False
        _lastDate = Nothing
    End Sub

End Class
End Namespace
