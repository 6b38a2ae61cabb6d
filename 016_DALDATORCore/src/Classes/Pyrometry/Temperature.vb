' Sorts pyrometer readings, given as numeric text, into flag codes or plain values, and turns them
' into display text, integers or emissivity-corrected temperatures. Every lookup goes through
' GetTemperatureFlagMethod, which rounds the text to an integer and matches it against fixed code
' numbers. Only the overloads that take a Range also check that range and report readings outside
' it as OVER or LOW. The IsFlag/IsNotFlag helpers and the converters differ mainly in which of
' these two lookups they use and which flags they single out.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Classes.Pyrometry
Public Class Temperature

#Region "Shared"

  ''' <summary>
  ''' This is the shared table of known codes, each with its name, number, display text and optional
  ''' icon. Threshold and LOST are listed here, but only the Select in
  ''' GetTemperatureFlagMethod decides what IsFlag recognises.
  ''' </summary>
  Public Shared FlagData As New OsiFlagCollection(New OsiFlagData() {OsiFlagData.NaN,
       New OsiFlagData(TemperatureFlag.BadRng.ToString, 10002, "BadRng"),
       New OsiFlagData(TemperatureFlag.Empty.ToString, 10000, "-"),
       New OsiFlagData(TemperatureFlag.Err1.ToString, 7555, "Err1", My.Resources.Err_16),
       New OsiFlagData(TemperatureFlag.Err2.ToString, 7444, "Err2", My.Resources.Err_16),
       New OsiFlagData(TemperatureFlag.LOW.ToString, 10001, "LOW", My.Resources.LOW_16),
       New OsiFlagData(TemperatureFlag.OVER.ToString, 8888, "OVER", My.Resources.OVER_16),
       New OsiFlagData(TemperatureFlag.Pause.ToString, 10003, "Pause", My.Resources.Pause_16, True),
       New OsiFlagData(TemperatureFlag.PILT.ToString, 8000, "PILT", My.Resources.Pilot_16),
       New OsiFlagData(TemperatureFlag.Threshold.ToString, 10004, "th", My.Resources.Threshold_16),
       New OsiFlagData(TemperatureFlag.WAIT.ToString, 7777, "WAIT", My.Resources.Wait_16),
       New OsiFlagData(TemperatureFlag.WAIT2.ToString, 9999, "WAIT", My.Resources.Wait_16),
       New OsiFlagData(TemperatureFlag.LOST.ToString, 9000, "LOST", My.Resources.ConnectionRemoved16x16)})


  ''' <remarks>Use FlagData function</remarks>
  Public Shared Function IsFlag(value As Single) As Boolean
    If Single.IsNaN(value) Then Return True
    ' The value is rounded to the nearest integer, with ties to even, and checked without a range.
    ' So 8888.4 is OVER and counts as a flag, while 1500 does not. A value beyond Integer's range
    ' makes CInt throw OverflowException.
    Return Temperature.IsFlag(Integer.Parse(CStr(CInt(value))))
  End Function

  Public Shared Function IsNotFlag(value As Integer) As Boolean
    Return Not IsFlag(value)
  End Function

  Public Shared Function IsNotFlag(value As Integer, range As Structures.Range) As Boolean
    Return Not IsFlag(value, range)
  End Function

  Public Shared Function IsFlag(value As Integer) As Boolean
    Return isFlagMethod(value, Nothing, False)
  End Function

  Public Shared Function IsFlag(value As Integer, range As Structures.Range) As Boolean
    ' With a range, readings outside it and an invalid range also count: 1500 with Max 1000 gives
    ' OVER, so it is a flag.
    Return isFlagMethod(value, range, True)
  End Function

  Private Shared Function isFlagMethod(value As Integer, range As Structures.Range, useRange As Boolean) As Boolean
    Dim flag As TemperatureFlag = If(useRange, GetTemperatureFlag(value, range), GetTemperatureFlag(value))
    ' Any result other than Unknown counts as a flag, including Pause.
    Return flag <> TemperatureFlag.Unknown
  End Function


  ''' <summary>
  ''' This uses the lookup without a range, so readings outside any range are still formatted as
  ''' numbers. A flagged reading gives the flag's name, such as OVER.
  ''' </summary>
  Public Shared Function FromTemperatureToText(temperature As String, unit As String, Optional format As String = "0.0") As String
    ' Empty text yields the enum name "Empty", not "-". Non-numeric text throws from the lookup.
    Dim mmode As TemperatureFlag = GetTemperatureFlag(temperature)
    Select Case mmode
      Case TemperatureFlag.BadRng,
           TemperatureFlag.Empty,
           TemperatureFlag.Err1,
           TemperatureFlag.Err2,
           TemperatureFlag.LOW,
           TemperatureFlag.OVER,
           TemperatureFlag.PILT,
           TemperatureFlag.WAIT,
           TemperatureFlag.WAIT2
        Return mmode.ToString()
      ' Pause is not listed above, so code 10003 is formatted like a reading. Example: "1234.56"
      ' with unit "°C" gives "1234.6°C".
      Case Else
        Return $"{Strings.Format(CDbl(temperature), format)}{unit}"
    End Select
  End Function

  ''' <summary>
  ''' A reading in °C taken at 100 % emissivity, recomputed for the user's emissivity (%) at the
  ''' detector's effective wavelength (µm) by Wien's law: 1/T = 1/Tm + λ/c2 · ln(ε/100), T in K.
  ''' Codes (flags) and an unset wavelength or emissivity (0) leave the value as it is.
  ''' </summary>
  Public Shared Function CorrectEmissivity(temperature As Single, detectorEffectiveWaveLength As Single, userEmissivity As Single) As Single
    ' This IsFlag is the Single overload, so codes and NaN are left untouched, but a reading
    ' outside some range is still corrected.
    If detectorEffectiveWaveLength <= 0 OrElse userEmissivity <= 0 OrElse IsFlag(temperature) Then Return temperature
    Const c2 As Double = 14388 ' second radiation constant, µm·K
    Dim kelvin As Double = temperature + 273.15
    ' Example: 1000 °C at 1 µm and 80 %: 1/1273.15 + (1/14388)·ln 0.8 ≈ 0.00076994, so T ≈ 1298.8
    ' K ≈ 1025.6 °C. At 100 %, ln 1 = 0 and the reading is unchanged.
    Return CSng(1 / (1 / kelvin + detectorEffectiveWaveLength / c2 * Math.Log(userEmissivity / 100)) - 273.15)
  End Function

  Public Shared Function GetTemperatureToString(value As String, range As Structures.Range, Optional returnFormat As String = "",
                                              Optional msgPILOT As String = "PILT",
                                              Optional msgEmpty As String = "-",
                                              Optional msgWAIT As String = "WAIT...",
                                              Optional msgErr1 As String = "Err1",
                                              Optional msgErr2 As String = "Err2",
                                              Optional msgErrRng As String = "ErrRng",
                                              Optional msgOVER As String = "OVER",
                                              Optional msgLOW As String = "LOW",
                                              Optional msgPause As String = "Pause") As String
    ' This is the ranged lookup, so an invalid range gives msgErrRng, and plain numbers above Max
    ' or below Min give msgOVER or msgLOW.
    Dim flag As TemperatureFlag = GetTemperatureFlag(value, range)
    Select Case flag
      Case TemperatureFlag.Empty : Return msgEmpty
      Case TemperatureFlag.Err1 : Return msgErr1
      Case TemperatureFlag.Err2 : Return msgErr2
      Case TemperatureFlag.BadRng : Return msgErrRng
      Case TemperatureFlag.LOW : Return msgLOW
      Case TemperatureFlag.OVER : Return msgOVER
      Case TemperatureFlag.PILT : Return msgPILOT
      Case TemperatureFlag.WAIT : Return msgWAIT
      Case TemperatureFlag.WAIT2 : Return msgWAIT
      Case TemperatureFlag.Pause : Return msgPause
      Case Else
        ' For "0", CInt rounds with ties to even ("25.7" gives 26) and the result is converted
        ' back to text.
        Select Case returnFormat
          Case Nothing, ""
            Return value
          Case "0"
            Return CInt(value)
          Case Else
            Return Format(value, returnFormat)
        End Select
    End Select
  End Function

  ''' <summary>
  ''' Flag codes return the enum's underlying value. Other text is rounded as the flag lookup
  ''' rounds it, so "25.3" gives 25.
  ''' </summary>
  Public Shared Function GetTemperature(value As String, range As Structures.Range) As Integer
    ' A reading outside the range returns OVER's or LOW's enum value instead of the reading, and
    ' an invalid range returns BadRng's.
    Dim flag As TemperatureFlag = GetTemperatureFlag(value, range)
    Select Case flag
      ' Pause is not listed, so code 10003 comes back as the number 10003.
      Case TemperatureFlag.BadRng,
           TemperatureFlag.Empty,
           TemperatureFlag.Err1,
           TemperatureFlag.Err2,
           TemperatureFlag.LOW,
           TemperatureFlag.OVER,
           TemperatureFlag.PILT,
           TemperatureFlag.WAIT,
           TemperatureFlag.WAIT2
        Return flag
      Case Else
        Return CInt(value)
    End Select
  End Function

  Public Shared Function GetTemperature(value As String) As Integer
    ' Only the fixed codes are translated here; any other reading, however large, comes back
    ' rounded.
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
        Return flag
      Case Else
        Return CInt(value)
    End Select
  End Function

  Public Shared Function GetTemperatureFlag(value As String) As TemperatureFlag
    Return GetTemperatureFlagMethod(value, Nothing, True)
  End Function

  Public Shared Function GetTemperatureFlag(value As String, range As Structures.Range) As TemperatureFlag
    Return GetTemperatureFlagMethod(value, range, False)
  End Function

  Friend Shared Function GetTemperatureFlagMethod(value As String, range As Structures.Range, ignoreRange As Boolean) As TemperatureFlag

    ' Empty text or Nothing is tested before the numeric check, so it gives Empty instead of
    ' throwing.
    If String.IsNullOrEmpty(value) Then Return TemperatureFlag.Empty
    If Not IsNumeric(value) Then Throw New Exception("Bad input nummeric temperature")

    ' The range is validated before code matching, so a range whose Diff() is zero or less returns
    ' BadRng even for 8888.
    If Not ignoreRange AndAlso range.Diff() <= 0 Then
      Return TemperatureFlag.BadRng
    End If

    ' CType rounds fractional text with ties to even, so "8887.6" becomes 8888 and is read as
    ' OVER.
    Dim t As Integer = CType(value, Integer)

    ' Codes are matched before the range check, so 8888 inside a range with Max 10000 is still
    ' OVER.
    Select Case t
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
      Case Else
        ' The bounds themselves are in range: with Min 0 and Max 1000, 1000 is Unknown and 1001 is
        ' OVER. When the range is ignored, out-of-range values fall through to Unknown.
        If t > range.Max Then
          If Not ignoreRange Then Return TemperatureFlag.OVER
        ElseIf t < range.Min Then
          If Not ignoreRange Then Return TemperatureFlag.LOW
        End If
    End Select
    Return TemperatureFlag.Unknown
  End Function

#End Region


End Class


End Namespace
