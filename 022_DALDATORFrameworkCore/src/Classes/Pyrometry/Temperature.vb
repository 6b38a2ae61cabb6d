' Classifies temperature readings that may carry fixed sentinel codes instead of a measurement.
' Every helper funnels into GetTemperatureFlagMethod, which handles empty and non-numeric input,
' optionally checks a Range, then maps the rounded reading to a TemperatureFlag, with -1 meaning
' an ordinary value. The other helpers then report whether a flag exists, substitute a name or
' message, or return the reading itself.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Classes

Namespace Classes.Pyrometry
    Public Class Temperature

        ''' <summary>
        ''' Each entry pairs a TemperatureFlag name with a code written in hex, a short text and an
        ''' icon resource. For example, &amp;H2712 is the 10002 that GetTemperatureFlagMethod maps
        ''' to BadRng.
        ''' </summary>
        Public Shared FlagData As New OsiFlagCollection({
            OsiFlagData.NaN,
        New OsiFlagData(TemperatureFlag.BadRng.ToString, &H2712, "BadRng", Nothing, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.Empty.ToString, &H2710, "-", Nothing, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.Err1.ToString, &H1D83, "Err1", My.Resources.Err_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.Err2.ToString, &H1D14, "Err2", My.Resources.Err_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.LOW.ToString, &H2711, "LOW", My.Resources.LOW_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.OVER.ToString, &H22B8, "OVER", My.Resources.OVER_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.Pause.ToString, &H2713, "Pause", My.Resources.Pause_16, True, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.PILT.ToString, &H1F40, "PILT", My.Resources.Pilot_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.Threshold.ToString, &H2714, "th", My.Resources.Threshold_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.WAIT.ToString, &H1E61, "WAIT", My.Resources.Wait_16, False, OsiFlagParam.All),
        New OsiFlagData(TemperatureFlag.WAIT2.ToString, &H270F, "WAIT", My.Resources.Wait_16, False, OsiFlagParam.All)
   })

        ''' <summary>
        ''' NaN counts as a flag without any lookup. Any other value is rounded by CInt, which
        ''' throws outside the Integer range, and is checked against the codes with no range. So
        ''' 7776.6 becomes 7777, which is WAIT.
        ''' </summary>
        Public Shared Function IsFlag(value As Single) As Boolean

            If Single.IsNaN(value) Then Return True

            Return (IsFlag(Integer.Parse(CInt(value))))
        End Function

        Public Shared Function IsNotFlag(value As Integer) As Boolean
            Return Not IsFlag(value)
        End Function
        Public Shared Function IsNotFlag(value As Integer,
                       range As Range) As Boolean
            Return Not IsFlag(value, range)
        End Function
        Public Shared Function IsFlag(value As Integer) As Boolean
            Return isFlagMethod(value, Nothing, False)
        End Function
        Public Shared Function IsFlag(value As Integer,
                       range As Range) As Boolean
            Return isFlagMethod(value, range, True)
        End Function
        ''' <summary>
        ''' useRange picks the GetTemperatureFlag overload. Only the -1 no-flag result gives False,
        ''' so Pause and every other flag give True.
        ''' </summary>
        Private Shared Function isFlagMethod(value As Integer,
                      range As Range,
                      useRange As Boolean) As Boolean
            Dim flag As TemperatureFlag
            If useRange Then
                flag = GetTemperatureFlag(value, range)
            Else
                flag = GetTemperatureFlag(value)
            End If

            Return Not (flag = -1)
        End Function
        ''' <summary>
        ''' No range is applied here, so only the fixed codes and empty input become text. The
        ''' listed flags return their enum name: "7555" gives "Err1". Any other result, Pause
        ''' included, is formatted and followed by unit.
        ''' </summary>
        Public Shared Function FromTemperatureToText(ByVal temperature As String,
                      ByVal unit As String,
                      Optional format As String = "0.0") As String

            Dim flag As TemperatureFlag = GetTemperatureFlag(temperature)

            Select Case flag
                Case TemperatureFlag.BadRng,
          TemperatureFlag.Empty,
          TemperatureFlag.Err1,
          TemperatureFlag.Err2,
          TemperatureFlag.LOW,
          TemperatureFlag.OVER,
          TemperatureFlag.PILT,
          TemperatureFlag.WAIT,
          TemperatureFlag.WAIT2
                    Return flag.ToString()

            End Select

            Return String.Format("{0}{1}", Strings.Format(temperature, format), unit)
        End Function

        ''' <summary>
        ''' Empty input yields msgEmpty before the range is examined. A Range whose Diff is not
        ''' positive yields msgErrRng, and WAIT and WAIT2 share msgWAIT. Flags without a message,
        ''' such as Pause, fall through to the formatting.
        ''' </summary>
        Public Shared Function GetTemperatureToString(ByVal value As String,
        ByVal range As Range,
        Optional returnFormat As String = "",
        Optional msgPILOT As String = "PILT",
        Optional msgEmpty As String = "-",
        Optional msgWAIT As String = "WAIT...",
        Optional msgErr1 As String = "Err1",
        Optional msgErr2 As String = "Err2",
        Optional msgErrRng As String = "ErrRng",
        Optional msgOVER As String = "OVER",
        Optional msgLOW As String = "LOW",
        Optional msgPause As String = "Pause"
        ) As String

            Select Case GetTemperatureFlag(value, range)
                Case TemperatureFlag.Empty : Return msgEmpty
                Case TemperatureFlag.Err1 : Return msgErr1
                Case TemperatureFlag.Err2 : Return msgErr2
                Case TemperatureFlag.BadRng : Return msgErrRng
                Case TemperatureFlag.LOW : Return msgLOW
                Case TemperatureFlag.OVER : Return msgOVER
                Case TemperatureFlag.PILT : Return msgPILOT
                Case TemperatureFlag.WAIT : Return msgWAIT
                Case TemperatureFlag.WAIT2 : Return msgWAIT
            End Select

            Select Case returnFormat
                Case Nothing, ""
                    Return value
                ' CInt rounds halves to even, so "12.5" with format "0" gives "12".
                Case "0"
                    Return CInt(value)
                Case Else
                    Return Format(value, returnFormat)
            End Select

        End Function
        ''' <summary>
        ''' A listed flag returns the TemperatureFlag's numeric enum value instead of a reading.
        ''' Empty input therefore returns CInt(TemperatureFlag.Empty).
        ''' </summary>
        Public Shared Function GetTemperature(ByVal value As String,
        ByVal range As Range) As Integer

            Dim flag As TemperatureFlag = GetTemperatureFlag(value, range)

            Select Case flag
                Case TemperatureFlag.BadRng,
          TemperatureFlag.Empty,
          TemperatureFlag.Err1,
          TemperatureFlag.Err2,
          TemperatureFlag.LOW,
          TemperatureFlag.OVER,
          TemperatureFlag.PILT,
          TemperatureFlag.WAIT,
          TemperatureFlag.WAIT2
                    Return CInt(flag)
            End Select

            ' A fraction such as "12.7" is rounded as the flag lookup rounds it, giving 13.
            Return CInt(value)
        End Function
        ''' <summary>
        ''' Works like the overload above but skips the range checks, so an out-of-bounds reading
        ''' comes back as a plain rounded number.
        ''' </summary>
        Public Shared Function GetTemperature(ByVal value As String) As Integer

            Dim flag As TemperatureFlag = GetTemperatureFlag(value)

            Select Case flag
                Case TemperatureFlag.BadRng,
          TemperatureFlag.Empty,
          TemperatureFlag.Err1,
          TemperatureFlag.Err2,
          TemperatureFlag.LOW,
          TemperatureFlag.OVER,
          TemperatureFlag.PILT,
          TemperatureFlag.WAIT,
          TemperatureFlag.WAIT2
                    Return CInt(flag)
            End Select

            Return CInt(value)
        End Function
        ''' <summary>
        ''' This overload passes ignoreRange True and the next one passes False, the opposite sense
        ''' of useRange in isFlagMethod.
        ''' </summary>
        Public Shared Function GetTemperatureFlag(value As String) As TemperatureFlag
            Return GetTemperatureFlagMethod(value, Nothing, True)
        End Function
        Public Shared Function GetTemperatureFlag(value As String,
                        range As Range) As TemperatureFlag
            Return GetTemperatureFlagMethod(value, range, False)
        End Function
        Friend Shared Function GetTemperatureFlagMethod(value As String,
                             range As Range,
                               ignoreRange As Boolean) As TemperatureFlag
            ' Emptiness is tested before IsNumeric, so an empty reading maps to Empty instead of
            ' throwing.
            If String.IsNullOrEmpty(value) Then Return TemperatureFlag.Empty

            If Not IsNumeric(value) Then Throw New Exception("Bad input nummeric temperature")

            ' The range is checked before the codes, so with a Diff of zero or less even 7555
            ' reports BadRng.
            If Not ignoreRange Then If Not (range.Diff > 0) Then Return TemperatureFlag.BadRng

            ' The fixed codes win over the bounds. With Min 0 and Max 1000, 1200 gives OVER, -5
            ' gives LOW, and 1000 is no flag. When ignoreRange is True, a matching bounds case
            ' returns nothing and control falls through to -1.
            Select Case CInt(value)
                Case 10002 : Return TemperatureFlag.BadRng
                Case 10000 : Return TemperatureFlag.Empty
                Case 7555 : Return TemperatureFlag.Err1
                Case 7444 : Return TemperatureFlag.Err2
                Case 8888 : Return TemperatureFlag.OVER
                Case 10001 : Return TemperatureFlag.LOW
                Case 8000 : Return TemperatureFlag.PILT
                Case 7777 : Return TemperatureFlag.WAIT
                Case 9999 : Return TemperatureFlag.WAIT2
                Case 10003 : Return TemperatureFlag.Pause
                Case Is > range.Max
                    If Not ignoreRange Then Return TemperatureFlag.OVER
                Case Is < range.Min
                    If Not ignoreRange Then Return TemperatureFlag.LOW
                Case Else
            End Select

            ' -1 is not a named flag; isFlagMethod reads it as an ordinary reading.
            Return -1
        End Function
    End Class
End Namespace
