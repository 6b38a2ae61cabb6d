' Turns durations into short readable text and supplies a few millisecond constants. Every public
' ElapsedTimeToString overload ends in the private one, which takes the span together with a start
' date so that years and months are counted on the real calendar. That method peels whole years,
' then months, then weeks off the end moment, recomputing the remaining span after each step. It
' then picks a format from the largest non-zero unit, and a grid argument other than -1 can switch
' it to a fuller clock-style format.
Namespace Classes
    <DebuggerNonUserCode()> _
    Public Class DateEx

        Public Const MillisecondProSecond As Integer = 1 * 1000
        Public Const MillisecondProMinute As Integer = 60 * MillisecondProSecond
        Public Const MillisecondProHour As Integer = 60 * MillisecondProMinute
        Public Const MillisecondProDay As Integer = 24 * MillisecondProHour
        Public Const MillisecondProWeek As Integer = 7 * MillisecondProDay
        ''' <summary>
        ''' A month here is a fixed four weeks (28 days), which is 2,419,200,000 ms; that exceeds
        ''' the Integer maximum of 2,147,483,647, so 4L forces Long arithmetic, while a week at
        ''' 604,800,000 ms still fits in Integer.
        ''' </summary>
        Public Const MillisecondProMonth As Long = 4L * MillisecondProWeek

        Public Shared Function GetTotalElapsedMillisecondsAfterMidnight([date] As DateTime) As Long
            ' Round-tripping through the short date string in the current culture drops the time
            ' of day and leaves midnight of the same day; for 13:30:00.250 the result is
            ' 48,600,250.
            Dim dateMidnight As DateTime = CDate([date].ToShortDateString())
            Dim midnightElapsed As Long = CLng(([date] - dateMidnight).TotalMilliseconds)

            Return midnightElapsed
        End Function

        Public Shared Function ElapsedTimeToString(startDate As DateTime, curDate As DateTime) As String
            ' A grid of -1 selects the compact output, which shows the largest unit plus at most
            ' one smaller unit.
            Return ElapsedTimeToString(startDate, curDate, -1)
        End Function

        ''' <summary>
        ''' to String
        ''' </summary>
        Public Shared Function ElapsedTimeToString(timeSpan As TimeSpan) As String
            ' Negative spans are clamped to zero, and DateTime.MinValue serves as the start, so
            ' years and months are counted from the first day of year 1.
            Return ElapsedTimeToString(If(timeSpan < TimeSpan.Zero, TimeSpan.Zero, timeSpan), DateTime.MinValue, -1)
        End Function

        Public Shared Function ElapsedTimeToString(startDate As DateTime, curDate As DateTime, grid As Double) As String
            ' When curDate is before startDate the span is negative, so no year, month or week
            ' step runs, every component is zero or negative, and the result is "00s:00ms".
            Return ElapsedTimeToString(curDate - startDate, startDate, grid)
        End Function

        Private Shared Function ElapsedTimeToString(timeSpan As TimeSpan, startDate As DateTime, grid As Double) As String

            ' Threshold factor for the grid: an absolute grid below 5,000 ms gives the full format
            ' with milliseconds, and below 300,000 ms the full format without them.
            Dim amount As Integer = 5

            Dim D As Integer
            Dim H As Integer
            Dim M As Integer
            Dim S As Integer
            Dim MS As Integer
            Dim yearDif As Integer
            Dim monthDif As Integer
            Dim WDif As Integer

            yearDif = 0
            monthDif = 0
            WDif = 0

            Dim newDate As DateTime = New DateTime()
            Dim d0 As DateTime = startDate
            ' d0 is the end moment; the year, month and week steps move it back toward startDate
            ' so that the remaining span keeps shrinking.
            d0 = d0.AddMilliseconds(timeSpan.TotalMilliseconds)


            ' ********************* calculate years
            If timeSpan.TotalMilliseconds >= 365.0 * MillisecondProDay Then
                ' DateDiff counts calendar-year boundaries and can overshoot: from the last day of
                ' one year to the first day two years later it returns 2, but startDate plus 2
                ' years lies after d0, so the loop lowers the count to 1.
                yearDif = DateDiff(DateInterval.Year, startDate, d0, FirstDayOfWeek.System, FirstWeekOfYear.System)


                Do
                    newDate = startDate
                    newDate = newDate.AddYears(yearDif)

                    If newDate <= d0 Then
                        Exit Do
                    End If
                    yearDif -= 1
                Loop

                ' Taking the years off d0, instead of adding them to startDate, keeps startDate
                ' fixed as the base for the month and week steps.
                d0 = d0.AddYears(-yearDif)
                timeSpan = d0 - startDate
            End If

            ' ********************* calculate months
            monthDif = DateDiff(DateInterval.Month, startDate, d0)

            If monthDif > 0 Then
                Do
                    newDate = startDate
                    newDate = newDate.AddMonths(monthDif)

                    If newDate <= d0 Then
                        Exit Do
                    End If
                    monthDif -= 1
                Loop

                If monthDif > 0 Then
                    d0 = d0.AddMonths(-monthDif)
                    timeSpan = d0 - startDate
                End If
            End If

            ' ********************* calculate weeks
            If timeSpan.TotalMilliseconds >= MillisecondProWeek Then
                ' Only spans of at least seven days reach this step; the loop keeps the largest
                ' count of whole weeks whose end is still at or before d0.
                WDif = DateDiff(DateInterval.Weekday, startDate, d0, FirstDayOfWeek.System, FirstWeekOfYear.System)


                Do
                    newDate = startDate
                    newDate = newDate.AddDays(7 * WDif)

                    If newDate <= d0 Then
                        Exit Do
                    End If
                    WDif -= 1
                Loop

                d0 = d0.AddDays(-7 * WDif)
                timeSpan = d0 - startDate
            End If

            Dim yDif As String = yearDif.ToString()
            Dim mDif As String = monthDif.ToString()
            Dim wDiff As String = WDif.ToString()
            ' These parts come from the span that remains after years, months and weeks were
            ' removed, so D counts only the days beyond the whole weeks taken.
            D = timeSpan.Days
            H = timeSpan.Hours
            M = timeSpan.Minutes
            S = timeSpan.Seconds
            MS = timeSpan.Milliseconds

            Dim dayText As String = D.ToString()
            ' Lower units are zero-padded only when a larger unit exists: 3:04:05 gives hourText
            ' "3", minuteText "04" and secondText "05", while 1 day 3 hours pads the hour to "03".
            Dim hourText As String = H.ToString((If(timeSpan.TotalDays >= 1, "00", "")))
            Dim minuteText As String = M.ToString((If(timeSpan.TotalHours >= 1, "00", "")))
            Dim secondText As String = S.ToString((If(timeSpan.TotalMinutes >= 1, "00", "")))
            Dim millisecondText As String = MS.ToString((If(timeSpan.TotalSeconds >= 1, "000", "")))


            Dim vResult As String

            If yearDif > 0 Then
                ' Any grid other than -1 is judged by its absolute value: below 5,000 ms the full
                ' breakdown with milliseconds is returned, below 300,000 ms the same without
                ' milliseconds, and larger values fall through to the compact form.
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}Y {1}M {2}W {3}d {4}:{5}:{6} {7}", yDif, mDif, wDiff, dayText, hourText, minuteText, secondText, _
                                                    millisecondText)
                            Return vResult
                        Case Is < amount * MillisecondProMinute
                            vResult = String.Format("{0}Y {1}M {2}W {3}d {4}:{5}:{6}", yDif, mDif, wDiff, dayText, hourText, minuteText, secondText)
                            Return vResult
                    End Select
                End If
                ' The compact form shows years plus only the first non-zero smaller unit, so 1
                ' year 2 months 3 weeks prints "1Y 2M" and the weeks are dropped.
                If monthDif > 0 Then
                    vResult = String.Format("{0}Y {1}M", yDif, mDif)
                ElseIf WDif > 0 Then
                    vResult = String.Format("{0}Y {1}W", yDif, wDiff)
                ElseIf D > 0 Then
                    vResult = String.Format("{0}Y {1}d", yDif, dayText)
                ElseIf timeSpan.Hours > 0 Then
                    vResult = String.Format("{0}Y {1}h", yDif, hourText)
                ElseIf timeSpan.Minutes > 0 Then
                    vResult = String.Format("{0}Y {1}min", yDif, minuteText)
                ElseIf timeSpan.Seconds > 0 Then
                    vResult = String.Format("{0}Y {1}s", yDif, secondText)
                Else
                    vResult = String.Format("{0}Y", yDif)
                End If
            ElseIf monthDif > 0 Then
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}M {1}W {2}d {3}:{4}:{5} {6}", mDif, wDiff, dayText, hourText, minuteText, secondText, _
                                                    millisecondText)
                            Return vResult
                        Case Is < amount * MillisecondProMinute
                            vResult = String.Format("{0}M {1}W {2}d {3}:{4}:{5}", mDif, wDiff, dayText, hourText, minuteText, secondText)
                            Return vResult
                        Case Else
                    End Select
                End If
                If WDif > 0 Then
                    vResult = String.Format("{0}M {1}W", mDif, wDiff)
                ElseIf D > 0 Then
                    vResult = String.Format("{0}M {1}d", mDif, dayText)
                ElseIf timeSpan.Hours > 0 Then
                    vResult = String.Format("{0}M {1}h", mDif, hourText)
                ElseIf timeSpan.Minutes > 0 Then
                    vResult = String.Format("{0}M {1}min", mDif, minuteText)
                ElseIf timeSpan.Seconds > 0 Then
                    vResult = String.Format("{0}M {1}s", mDif, secondText)
                Else
                    vResult = String.Format("{0}M", mDif)
                End If
            ElseIf WDif > 0 Then
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}W {1}d {2}:{3}:{4} {5}", wDiff, dayText, hourText, minuteText, secondText, millisecondText)
                            Return vResult
                        Case Is < amount * MillisecondProMinute
                            vResult = String.Format("{0}W {1}d {2}:{3}:{4}", wDiff, dayText, hourText, minuteText, secondText)
                            Return vResult
                        Case Else
                    End Select
                End If
                If D > 0 Then
                    vResult = String.Format("{0}W {1}d", wDiff, dayText)
                ElseIf timeSpan.Hours > 0 Then
                    vResult = String.Format("{0}W {1}h", wDiff, hourText)
                ElseIf timeSpan.Minutes > 0 Then
                    vResult = String.Format("{0}W {1}min", wDiff, minuteText)
                ElseIf timeSpan.Seconds > 0 Then
                    vResult = String.Format("{0}W {1}s", wDiff, secondText)
                Else
                    vResult = String.Format("{0}W", wDiff)
                End If
            ElseIf D >= 1 Then
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}d {1}:{2}:{3} {4}", dayText, hourText, minuteText, secondText, millisecondText)
                            Return vResult
                        Case Is < amount * MillisecondProMinute
                            vResult = String.Format("{0}d {1}:{2}:{3}", dayText, hourText, minuteText, secondText)
                            Return vResult
                        Case Else
                            ' ignore
                    End Select
                End If
                If timeSpan.Hours > 0 Then
                    vResult = String.Format("{0}d {1}h", dayText, hourText)
                ElseIf timeSpan.Minutes > 0 Then
                    vResult = String.Format("{0}d {1}min", dayText, minuteText)
                ElseIf timeSpan.Seconds > 0 Then
                    vResult = String.Format("{0}d {1}s", dayText, secondText)
                Else
                    vResult = String.Format("{0}d", dayText)
                End If
            ElseIf H >= 1 Then
                ' >=1 Hour....
                If grid <> -1 Then
                    ' The hour branch has no 5-minute case, so a grid from 5,000 ms upward gives
                    ' the same compact output as no grid at all.
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}:{1}:{2} {3}", hourText, minuteText, secondText, millisecondText)
                            Return vResult
                        Case Else
                    End Select
                End If
                If timeSpan.Minutes > 0 Then
                    vResult = String.Format("{0}h:{1}min", hourText, minuteText)
                Else
                    ' With no minutes, the seconds are shown instead: 1 h 0 min 20 s prints
                    ' "1h:20s".
                    vResult = String.Format("{0}h:{1}s", hourText, secondText)
                End If
            ElseIf M >= 1 Then
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}:{1} {2}", minuteText, secondText, millisecondText)
                            Return vResult
                        Case Else
                    End Select
                End If
                ' For 2 min 5 s this prints "2min:05s"; the seconds are padded because the span
                ' exceeds a minute.
                vResult = String.Format("{0}min:{1}s", minuteText, secondText)
            ElseIf S >= 1 Then
                ' >=1 second
                If grid <> -1 Then
                    Select Case System.Math.Abs(grid)
                        Case Is < amount * MillisecondProSecond
                            vResult = String.Format("{0}s:{1}ms", secondText, millisecondText)
                            Return vResult
                        Case Else
                            ' ignore
                    End Select
                ElseIf timeSpan.TotalMilliseconds < amount * MillisecondProSecond Then
                    ' Without a grid, spans under 5 s keep their milliseconds, padded to three
                    ' digits: 3.05 s prints "3s:050ms".
                    vResult = String.Format("{0}s:{1}ms", secondText, millisecondText)
                    Return vResult
                End If
                ' Reached by spans from 5 s up to a minute, and by any grid of 5,000 ms or more;
                ' 12 s prints "0min:12s".
                vResult = String.Format("{0}min:{1}s", minuteText, secondText)
            ElseIf MS >= 1 Then
                ' Under one second nothing is padded: 7 ms prints "0s:7ms".
                vResult = String.Format("{0}s:{1}ms", secondText, millisecondText)
            Else
                ' Reached by a zero span and by negative spans, whose components are all zero or
                ' negative.
                vResult = "00s:00ms"
            End If

            Return vResult
        End Function

    End Class


End Namespace
