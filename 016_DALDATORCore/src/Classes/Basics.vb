' Supplies shared helpers for the Basics class. It builds palette colour tables of 256 RGB rows
' once, when the class is first used, by blending linearly between a few key colours. It provides
' waits of milliseconds or microseconds that spin on a Stopwatch instead of yielding, so they keep
' a core busy but do not depend on the thread scheduler's granularity. It formats a nanosecond
' count into groups of seconds, milliseconds, microseconds and nanoseconds. Win32 cursor
' identifiers and user32 imports are declared alongside.
Imports DALDATOR.Core.Functions
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports DALDATOR.HEBL
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Interfaces
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.Win32
Namespace Classes
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Partial Public Class Basics : Inherits DALDATOR.Core.Classes.Pyrometry.Basics

#Region " COLORMAPS "

    ' The colour tables of the palettes (256 rows of red, green, blue): each runs evenly through
    ' the colours its name and the Palettes enum describe, from the lowest to the highest value.
    Public Shared GRAYSCALE(,) As Byte = colorRamp(Color.Black, Color.White)
    Public Shared MIKROSCAN(,) As Byte = colorRamp(Color.Black, Color.Blue, Color.Magenta, Color.Red, Color.Yellow, Color.White)
    Public Shared SHINE(,) As Byte = colorRamp(Color.Blue, Color.MediumBlue, Color.LightBlue, Color.Yellow, Color.Red)
    ''' <summary>
    ''' RAIN7200 and RAIN use the same key colours, as GRAYSCALE and BRIGHTNESS do, yet each field
    ''' gets its own array from colorRamp, so writing into one table leaves the other unchanged.
    ''' </summary>
    Public Shared RAIN7200(,) As Byte = colorRamp(Color.MediumBlue, Color.LightBlue, Color.Yellow)
    Public Shared RAIN(,) As Byte = colorRamp(Color.MediumBlue, Color.LightBlue, Color.Yellow)
    Public Shared PRISM2(,) As Byte = colorRamp(Color.Blue, Color.Magenta, Color.Red)
    Public Shared SATURN(,) As Byte = colorRamp(Color.LightBlue, Color.MediumBlue, Color.LightBlue, Color.Yellow, Color.LightCoral)
    Public Shared BRIGHTNESS(,) As Byte = colorRamp(Color.Black, Color.White)
    Public Shared FINE(,) As Byte = colorRamp(Color.Black, Color.Blue, Color.Gold, Color.White)
    Public Shared HOTMETAL(,) As Byte = colorRamp(Color.Black, Color.Red, Color.Yellow, Color.White)
    Public Shared HOTIRON(,) As Byte = colorRamp(Color.Black, Color.DarkRed, Color.Red, Color.Orange, Color.Yellow, Color.White)
    Public Shared HOTIRON2(,) As Byte = colorRamp(Color.Black, Color.Purple, Color.Red, Color.Yellow, Color.White)
    Public Shared FIRE(,) As Byte = colorRamp(Color.Black, Color.Red, Color.Yellow)
    Public Shared RAINBOW(,) As Byte = colorRamp(Color.Blue, Color.Cyan, Color.Lime, Color.Yellow, Color.Red)
    Public Shared GREYRAI2(,) As Byte = colorRamp(Color.Black, Color.Gray, Color.Blue, Color.Lime, Color.Yellow, Color.Red)
    Public Shared GREYRAI3(,) As Byte = colorRamp(Color.Black, Color.DimGray, Color.Gray, Color.Blue, Color.Lime, Color.Yellow, Color.Red)
    Public Shared GREYRAI4(,) As Byte = colorRamp(Color.Black, Color.DimGray, Color.Gray, Color.Silver, Color.Blue, Color.Lime, Color.Yellow, Color.Red)
    Public Shared MEDICAL1(,) As Byte = colorRamp(Color.Black, Color.Blue, Color.Lime, Color.Yellow, Color.Red, Color.White)

    ''' <summary>
    ''' Spreads the given colours evenly over 256 rows and blends each channel between the two
    ''' neighbouring colours; it needs at least two colours. Example with black and white: row 128
    ''' lies 128/255 = 0.502 of the way, so each channel becomes 0 + 255 × 0.502, rounded to 128.
    ''' </summary>
    Private Shared Function colorRamp(ParamArray colors As Color()) As Byte(,)
        Dim table(255, 2) As Byte
        For i As Integer = 0 To 255
            Dim position As Double = i * (colors.Length - 1) / 255
            ' The clamp matters only for row 255, where position equals the last index: low drops
            ' to the index before it and part becomes 1, so the final row is exactly the last
            ' colour and low + 1 stays in range.
            Dim low As Integer = Math.Min(CInt(Math.Floor(position)), colors.Length - 2)
            Dim part As Double = position - low
            table(i, 0) = CByte(colors(low).R + (CInt(colors(low + 1).R) - colors(low).R) * part)
            table(i, 1) = CByte(colors(low).G + (CInt(colors(low + 1).G) - colors(low).G) * part)
            table(i, 2) = CByte(colors(low).B + (CInt(colors(low + 1).B) - colors(low).B) * part)
        Next
        Return table
    End Function

#End Region

#Region "Declarations"
    ''' <summary>
    ''' Standard Win32 identifiers of the system cursors, the kind of id SetSystemCursor takes.
    ''' </summary>
    Private Const IDC_APPSTARTING As UInt32 = 32650
    Private Const IDC_ARROW As UInt32 = 32512
    Private Const IDC_HAND As UInt32 = 32649
    Private Const IDC_CROSS As UInt32 = 32515
    Private Const IDC_HELP As UInt32 = 32651
    Private Const IDC_IBEAM As UInt32 = 32513
    Private Const IDC_NO As UInt32 = 32648
    Private Const IDC_SIZEALL As UInt32 = 32646
    Private Const IDC_SIZENESW As UInt32 = 32643
    Private Const IDC_SIZENS As UInt32 = 32645
    Private Const IDC_SIZENWSE As UInt32 = 32642
    Private Const IDC_SIZEWE As UInt32 = 32644
    Private Const IDC_UP As UInt32 = 32516
    Private Const IDC_WAIT As UInt32 = 32514

#End Region

    Private Shared SavedCursor_ICON As System.Drawing.Icon

    Private Shared ListOfEvents As List(Of DALDATOREventDelegateArgs)
    Private Declare Function GetCursor Lib "user32" () As Long
    Private Declare Function SetSystemCursor Lib "user32.dll" (ByVal hCursor As IntPtr, ByVal id As Integer) As Boolean
    Private Declare Function LoadCursorFromFile Lib "user32.dll" Alias "LoadCursorFromFileA" (ByVal lpFileName As String) As IntPtr

    ''' <summary>
    ''' ExactSleep spins through the Stopwatch-based Sleep, while MicrosoftSleep hands the wait to
    ''' Thread.Sleep and so yields the thread; any other mode returns at once. The result is -1 in
    ''' every case, so the measured time is not passed on.
    ''' </summary>
    Public Shared Function Sleep(ByVal ms As Integer, ByVal vMode As SleepMode) As Long
        Select Case vMode
            Case SleepMode.ExactSleep
                Sleep(ms)
            Case SleepMode.MicrosoftSleep
                System.Threading.Thread.Sleep(ms)
        End Select
        Return -1
    End Function

    Public Shared Sub Sleepµs(ByVal µs As Integer)
        ' A zero or negative wait returns at once, without starting a Stopwatch.
        If µs <= 0 Then Return

        ' The stopwatch and the tick count are local to each call, so concurrent callers each
        ' wait their own time. Example: with a frequency of 10,000,000 ticks per second, 250 µs
        ' gives 2500 ticks.
        Dim microTicks As Long = CLng(µs * Stopwatch.Frequency / 1000000.0)
        Dim microWatch As Stopwatch = Stopwatch.StartNew()
        ' The empty loop keeps the thread busy until the tick target is reached and never yields
        ' to other threads.
        While microWatch.ElapsedTicks < microTicks
        End While
        microWatch.Stop()
    End Sub

    ''' <summary>
    ''' Busy-waits like Sleepµs but on a millisecond scale, returning the whole milliseconds the
    ''' Stopwatch measured, or 0 at once for zero or negative input. Example: 5 ms at 10,000,000
    ''' ticks per second is a target of 50,000 ticks.
    ''' </summary>
    Public Shared Function Sleep(ByVal ms As Integer) As Long
        If ms <= 0 Then Return 0

        Dim milliTicks As Long = CLng(ms * Stopwatch.Frequency / 1000)
        Dim milliWatch As Stopwatch = Stopwatch.StartNew()
        While milliWatch.ElapsedTicks < milliTicks
        End While
        milliWatch.Stop()

        Return milliWatch.ElapsedMilliseconds
    End Function
    ''' <summary>
    ''' Pads the count with zeros on the left and reads its last twelve digits in groups of three,
    ''' labelled from the left as s, ms, µs and ns; digits beyond twelve are dropped. Example:
    ''' 1234567 gives "000 s : 001 ms : 234 µs : 567 ns".
    ''' </summary>
    Public Shared Function GetStopwatchString(ByVal ns As Long) As String
        Dim S_MUE As String
        Dim S_MIL As String
        Dim S_SEK As String
        Dim S_NAN As String = CStr(ns)
        S_MUE = Right(S_NAN, 3)
        While S_MUE.Length < 3
            S_MUE = "0" & S_MUE
        End While
        S_MIL = Right(S_NAN, 6)
        While S_MIL.Length < 6
            S_MIL = "0" & S_MIL
        End While
        ' Mid keeps the first three of the six rightmost digits, the microsecond group; the second
        ' and third Mid calls below take the millisecond and second groups the same way.
        S_MIL = Mid(S_MIL, 1, 3)
        While S_MIL.Length < 3
            S_MIL = "0" & S_MIL
        End While
        S_SEK = Right(S_NAN, 9)
        While S_SEK.Length < 9
            S_SEK = "0" & S_SEK
        End While
        S_SEK = Mid(S_SEK, 1, 3)
        While S_SEK.Length < 3
            S_SEK = "0" & S_SEK
        End While

        Dim S_MIN As String = Right(S_NAN, 12)
        While S_MIN.Length < 12
            S_MIN = "0" & S_MIN
        End While
        S_MIN = Mid(S_MIN, 1, 3)
        While S_MIN.Length < 3
            S_MIN = "0" & S_MIN
        End While


        GetStopwatchString = S_MIN & " s : " & S_SEK & " ms : " & S_MIL & " µs : " & S_MUE & " ns"
    End Function
End Class
End Namespace
