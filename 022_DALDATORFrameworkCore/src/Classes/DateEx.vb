' Turns durations into short readable text and provides millisecond constants per time unit. The
' public ElapsedTimeToString overloads all lead to one private worker that takes a TimeSpan, the
' start date it is measured from and a grid value. The worker removes whole years, months and
' weeks by calendar arithmetic from the start date, then chooses a text pattern from the largest
' non-zero unit. A grid of -1 means no grid; any other value selects a more detailed pattern when
' its absolute size is under five seconds or five minutes.
Namespace Classes
    <DebuggerNonUserCode()>
    Public Class DateEx

        Public Const MillisecondProSecond As Integer = 1000
        Public Const MillisecondProMinute As Integer = 60 * 1000
        Public Const MillisecondProHour As Integer = 60 * 60 * 1000
        Public Const MillisecondProDay As Integer = 24 * 60 * 60 * 1000
        ''' <summary>
        ''' 604,800,000 ms still fits in Integer.
        ''' </summary>
        Public Const MillisecondProWeek As Integer = 7 * 24 * 60 * 60 * 1000
        ''' <summary>
        ''' Four weeks, 2,419,200,000 ms, exceed the Integer range, so 4L makes the whole product
        ''' Int64; this is a fixed 28 days, not a calendar month.
        ''' </summary>
        Public Const MillisecondProMonth As Int64 = 4L * 7 * 24 * 60 * 60 * 1000

        ''' <summary>
        ''' Converting the date to its short date string and back under the current culture drops
        ''' the time of day and yields midnight of the same day; 01:30:00 gives 5,400,000.
        ''' </summary>
        Public Shared Function GetTotalElapsedMillisecondsAfterMidnight(ByVal [date] As Date) As Int64
            Dim midNight As Date = [date].ToShortDateString()
            Return ([date] - midNight).TotalMilliseconds
        End Function

        ''' <summary>
        ''' A grid of -1 selects the compact two-unit patterns.
        ''' </summary>
        Public Shared Function ElapsedTimeToString(ByVal startDate As Date, ByVal curDate As Date) As String
            Return ElapsedTimeToString(startDate, curDate, -1)
        End Function
        ''' <summary>
        ''' Negative spans are clamped to zero, and the start date is the default Date value, so
        ''' calendar units are counted from the first day of year 1.
        ''' </summary>
        Public Shared Function ElapsedTimeToString(ByVal timeSpan As TimeSpan) As String
            Return ElapsedTimeToString(If(timeSpan < TimeSpan.Zero, TimeSpan.Zero, timeSpan), Nothing, -1)
        End Function
        ''' <summary>
        ''' The span is curDate minus startDate; a curDate before startDate gives a negative span,
        ''' which ends in 00s:00ms because every count is then below one.
        ''' </summary>
        Public Shared Function ElapsedTimeToString(ByVal startDate As Date, ByVal curDate As Date, ByVal grid As Double) As String
            Return ElapsedTimeToString(curDate - startDate, startDate, grid)
        End Function
        Private Shared Function ElapsedTimeToString(ByVal timeSpan As TimeSpan, ByVal startDate As Date, ByVal grid As Double) As String

            '   Rather than handle each timespecific datediff individually 
            '   and adjust out of them in the routine, we retract from the
            '   real end once a datediff is applied to it so that the proceeding
            '   datediffs are not skewed.  (i.e. - we make calculations recursive by
            '   re-calculating the timespan with a retracted end at the end of each loop)

            Dim years As Integer = 0
            Dim months As Integer = 0
            Dim weeks As Integer = 0

            Dim testDate As Date = Nothing
            ' endDate is rebuilt as startDate plus the span, so each calendar step can be tested
            ' against real dates.
            Dim endDate As Date = startDate.AddMilliseconds(timeSpan.TotalMilliseconds)


            'years
            If timeSpan.TotalMilliseconds >= 365L * MillisecondProDay Then
                ' Only spans of at least 365 days get here. DateDiff counts calendar year
                ' boundaries crossed, which can exceed the full years elapsed, so the loop lowers
                ' years until startDate plus years no longer passes endDate.
                years = Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Year, startDate, endDate, Microsoft.VisualBasic.FirstDayOfWeek.System, Microsoft.VisualBasic.FirstWeekOfYear.System)

                Do
                    testDate = startDate
                    testDate = testDate.AddYears(years)
                    If testDate <= endDate Then
                        Exit Do
                    Else
                        years -= 1
                    End If
                Loop

                ' Moving endDate back by the counted years leaves less than one year for the month
                ' step.
                endDate = endDate.AddYears(-years)
                timeSpan = endDate - startDate

            End If

            'months
            months = Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Month, startDate, endDate)

            ' Months use the same boundary count and correction but no minimum span; a count of 0
            ' or below skips the step.
            If months > 0 Then
                Do
                    testDate = startDate
                    testDate = testDate.AddMonths(months)
                    If testDate <= endDate Then
                        Exit Do
                    Else
                        months -= 1
                    End If
                Loop

                If months > 0 Then
                    endDate = endDate.AddMonths(-months)
                    timeSpan = endDate - startDate
                End If
            End If

            'weeks
            If timeSpan.TotalMilliseconds >= MillisecondProWeek Then
                ' With DateInterval.Weekday, DateDiff counts whole weeks between the dates. The
                ' loop again guards against one too many, and removing the weeks leaves fewer than
                ' seven days.
                weeks = Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Weekday, startDate, endDate, Microsoft.VisualBasic.FirstDayOfWeek.System, Microsoft.VisualBasic.FirstWeekOfYear.System)

                Do
                    testDate = startDate
                    testDate = testDate.AddDays(weeks * 7)
                    If testDate <= endDate Then
                        Exit Do
                    Else
                        weeks -= 1
                    End If
                Loop

                endDate = endDate.AddDays(-weeks * 7)
                timeSpan = endDate - startDate

            End If

            Dim s_years As String = years.ToString()
            Dim s_months As String = months.ToString()
            Dim s_weeks As String = weeks.ToString()
            Dim days As Integer = timeSpan.Days
            Dim hours As Integer = timeSpan.Hours
            Dim minutes As Integer = timeSpan.Minutes
            Dim seconds As Integer = timeSpan.Seconds
            Dim milliseconds As Integer = timeSpan.Milliseconds
            Dim s_days As String = days.ToString()
            ' Lower units are zero-padded only when a higher unit is present: 1 h 5 min 3 s gives
            ' hours 1, minutes 05 and seconds 03.
            Dim s_hours As String = hours.ToString(IIf(timeSpan.TotalDays >= 1, "00", ""))
            Dim s_minutes As String = minutes.ToString(IIf(timeSpan.TotalHours >= 1, "00", ""))
            Dim s_seconds As String = seconds.ToString(IIf(timeSpan.TotalMinutes >= 1, "00", ""))
            Dim s_milliseconds As String = milliseconds.ToString(IIf(timeSpan.TotalSeconds >= 1, "000", ""))

            ' Grid thresholds: under 5 * 1000 ms gives the pattern with milliseconds, under 5 *
            ' 60000 ms the pattern down to seconds; larger grids fall through to the compact text.
            Dim nbrOfGridParts As Integer = 5

            ' Branches run from the largest non-zero unit down, and each compact pattern shows
            ' that unit plus the next non-zero smaller one. For example, 1 h 5 min 3 s with no
            ' grid reaches the hours branch and returns 1h:05min.
            If years > 0 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * DateEx.MillisecondProSecond)
                            Return String.Format("{0}Y {1}M {2}W {3}d {4}:{5}:{6} {7}", s_years, s_months, s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                        Case Is < (nbrOfGridParts * DateEx.MillisecondProMinute)
                            Return String.Format("{0}Y {1}M {2}W {3}d {4}:{5}:{6}", s_years, s_months, s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                If months > 0 Then
                    Return String.Format("{0}Y {1}M", s_years, s_months)
                ElseIf weeks > 0 Then
                    Return String.Format("{0}Y {1}W", s_years, s_weeks)
                ElseIf days > 0 Then
                    Return String.Format("{0}Y {1}d", s_years, s_days)
                ElseIf timeSpan.Hours > 0 Then
                    Return String.Format("{0}Y {1}h", s_years, s_hours)
                ElseIf timeSpan.Minutes > 0 Then
                    Return String.Format("{0}Y {1}min", s_years, s_minutes)
                ElseIf timeSpan.Seconds > 0 Then
                    Return String.Format("{0}Y {1}s", s_years, s_seconds)
                Else
                    Return String.Format("{0}Y", s_years)
                End If
            ElseIf months > 0 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * MillisecondProSecond)
                            Return String.Format("{0}M {1}W {2}d {3}:{4}:{5} {6}", s_months, s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                        Case Is < (nbrOfGridParts * MillisecondProMinute)
                            Return String.Format("{0}M {1}W {2}d {3}:{4}:{5}", s_months, s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                If weeks > 0 Then
                    Return String.Format("{0}M {1}W", s_months, s_weeks)
                ElseIf days > 0 Then
                    Return String.Format("{0}M {1}d", s_months, s_days)
                ElseIf timeSpan.Hours > 0 Then
                    Return String.Format("{0}M {1}h", s_months, s_hours)
                ElseIf timeSpan.Minutes > 0 Then
                    Return String.Format("{0}M {1}min", s_months, s_minutes)
                ElseIf timeSpan.Seconds > 0 Then
                    Return String.Format("{0}M {1}s", s_months, s_seconds)
                Else
                    Return String.Format("{0}M", s_months)
                End If
            ElseIf weeks > 0 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * MillisecondProSecond)
                            Return String.Format("{0}W {1}d {2}:{3}:{4} {5}", s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                        Case Is < (nbrOfGridParts * MillisecondProMinute)
                            Return String.Format("{0}W {1}d {2}:{3}:{4}", s_weeks, s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                If days > 0 Then
                    Return String.Format("{0}W {1}d", s_weeks, s_days)
                ElseIf timeSpan.Hours > 0 Then
                    Return String.Format("{0}W {1}h", s_weeks, s_hours)
                ElseIf timeSpan.Minutes > 0 Then
                    Return String.Format("{0}W {1}min", s_weeks, s_minutes)
                ElseIf timeSpan.Seconds > 0 Then
                    Return String.Format("{0}W {1}s", s_weeks, s_seconds)
                Else
                    Return String.Format("{0}W", s_weeks)
                End If
            ElseIf days >= 1 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * DateEx.MillisecondProSecond)
                            Return String.Format("{0}d {1}:{2}:{3} {4}", s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                        Case Is < (nbrOfGridParts * DateEx.MillisecondProMinute)
                            Return String.Format("{0}d {1}:{2}:{3}", s_days, s_hours, s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                If timeSpan.Hours > 0 Then
                    Return String.Format("{0}d {1}h", s_days, s_hours)
                ElseIf timeSpan.Minutes > 0 Then
                    Return String.Format("{0}d {1}min", s_days, s_minutes)
                ElseIf timeSpan.Seconds > 0 Then
                    Return String.Format("{0}d {1}s", s_days, s_seconds)
                Else
                    Return String.Format("{0}d", s_days)
                End If
            ElseIf hours >= 1 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * MillisecondProSecond)
                            ' Below one day only the finer grid applies; a grid of five seconds or
                            ' more gives the compact text.
                            Return String.Format("{0}:{1}:{2} {3}", s_hours, s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                If timeSpan.Minutes > 0 Then
                    Return String.Format("{0}h:{1}min", s_hours, s_minutes)
                Else
                    Return String.Format("{0}h:{1}s", s_hours, s_seconds)
                End If
            ElseIf minutes >= 1 Then
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * MillisecondProSecond)
                            Return String.Format("{0}:{1} {2}", s_minutes, s_seconds, s_milliseconds)
                    End Select
                End If

                Return String.Format("{0}min:{1}s", s_minutes, s_seconds)
            ElseIf seconds >= 1 Then
                ' With no grid, spans under five seconds show seconds and milliseconds: 3.5 s
                ' gives 3s:500ms, while 7.25 s gives 0min:7s, the same text a grid of five seconds
                ' or more produces.
                If Not grid = (-1) Then
                    Select Case Math.Abs(grid)
                        Case Is < (nbrOfGridParts * MillisecondProSecond)
                            Return String.Format("{0}s:{1}ms", s_seconds, s_milliseconds)
                    End Select
                Else
                    If timeSpan.TotalMilliseconds < (nbrOfGridParts * MillisecondProSecond) Then
                        Return String.Format("{0}s:{1}ms", s_seconds, s_milliseconds)
                    End If
                End If

                Return String.Format("{0}min:{1}s", s_minutes, s_seconds)
            ElseIf milliseconds >= 1 Then
                ' Below one second the seconds value is 0 and milliseconds are unpadded: 250 ms
                ' gives 0s:250ms.
                Return String.Format("{0}s:{1}ms", s_seconds, s_milliseconds)
            Else
                ' Reached for a zero span and for any negative span, whose parts are all below
                ' one.
                Return "00s:00ms"
            End If
        End Function
    End Class
End Namespace
