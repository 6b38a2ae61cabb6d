' Maps an x value linearly from an x range onto a y range, with optional clamping and rounding of
' the result. Every GetY overload ends in the six-argument RangeF version, filling in defaults: no
' clamping, no rounding, banker's midpoint mode. Range arguments are first converted with RoundF.
' That version returns rangeY.Min for a zero-width range, then picks the positive- or
' negative-slope helper by the sign of rangeY.Diff.
Option Explicit On
Option Strict On
Option Infer On

Imports DALDATOR.Framework.Core.Structures 'A nonimal value has its maxims and mins 

' *****************************************************************************************
' This Class implement a simple linear equation function, which is totally independent of
' any sample coordinate mathematics and contains only a few this neccessary values and their 
' structure. So you can easily test training or compare equation values with pupose-defined.

' Y-Axe is orientated to the top.
' *****************************************************************************************
Namespace Classes
Public Class LinearEq
    Const default_ylimited As Boolean = False
    ''' <summary>
    ''' -1 means no rounding, because the final GetY rounds only when digits is greater than -1.
    ''' </summary>
    Const default_digits As Integer = -1 'Do not round ...
    Const default_mode As MidpointRounding = MidpointRounding.ToEven 'Use the bankers rounding by default

    Public Function GetY(ByVal x As Double, ByVal rangeX As Range, ByVal rangeY As Range) As Double

        Return GetY(x, rangeX, rangeY, default_ylimited)
    End Function

    Public Function GetY(ByVal x As Double, ByVal rangeX As Range, ByVal rangeY As Range, ByVal yLimited As Boolean) As Double

        Return GetY(x, rangeX, rangeY, yLimited, default_digits, default_mode)
    End Function

    Public Function GetY(ByVal x As Double, ByVal rangeX As Range, ByVal rangeY As Range, ByVal yLimited As Boolean, ByVal digits As Integer, ByVal mode As MidpointRounding) As Double

        Return GetY(x, rangeX.RoundF, rangeY.RoundF, yLimited, digits, mode)
    End Function

    Public Function GetY(ByVal x As Double, ByVal rangeX As RangeF, ByVal rangeY As RangeF) As Double

        Return GetY(x, rangeX, rangeY, default_ylimited)
    End Function

    Public Function GetY(ByVal x As Double, ByVal rangeX As RangeF, ByVal rangeY As RangeF, ByVal yLimited As Boolean) As Double

        Return GetY(x, rangeX, rangeY, yLimited, default_digits, default_mode)
    End Function

    Public Function GetY(ByVal x As Double, ByVal rangeX As RangeF, ByVal rangeY As RangeF, ByVal yLimited As Boolean, ByVal digits As Integer, ByVal mode As MidpointRounding) As Double

        ' A zero-width x range would put diffX in a denominator, so either zero Diff
        ' short-circuits to rangeY.Min before any division happens.
        If rangeY.Diff = 0 Then Return rangeY.Min
        If rangeX.Diff = 0 Then Return rangeY.Min

        Dim y As Double = 0
        If rangeY.Diff > 0 Then
            y = GetY_PosSlope(x, rangeX, rangeY, yLimited)
        ElseIf rangeY.Diff < 0 Then
            y = GetY_NegSlope(x, rangeX, rangeY, yLimited)
        End If

        ' Digits of 0 or more round with the given midpoint mode; the default of -1 returns the
        ' raw value.
        If digits > -1 Then y = Math.Round(y, digits, mode)

        Return y
    End Function

    Protected Function GetY_PosSlope(ByVal x As Double, ByVal rangeX As RangeF, ByVal rangeY As RangeF, ByVal yLimited As Boolean) As Double

        Dim diffX As Double = rangeX.Diff
        Dim diffxToZero As Double = x - rangeX.Min
        Dim diffY As Double = rangeY.Diff
        ' Worked example: rangeX.Diff 10, x three units above rangeX.Min, rangeY.Diff 100 and
        ' rangeY.Min 20 give 3 * (100 / 10) + 20 = 50.
        Dim result As Double = diffxToZero * (diffY / diffX) + rangeY.Min
        If yLimited Then result = rangeY.CC(result)

        Return result
    End Function

    Protected Function GetY_NegSlope(ByVal x As Double, ByVal rangeX As RangeF, ByVal rangeY As RangeF, ByVal yLimited As Boolean) As Double

        Dim diffX As Double = rangeX.Diff
        Dim diffxToMax As Double = x - rangeX.Min

        ' Reverse runs before Diff and Min are read, so both the slope term and the offset below
        ' come from the reversed range.
        rangeY.Reverse()
        Dim diffY As Double = rangeY.Diff
        ' With t = (x - rangeX.Min) / diffX, this is -diffY * (t - 1) + Min. For reversed Diff 100
        ' and Min 20, t = 0 gives 120 and t = 1 gives 20.
        Dim result As Double = -diffY * (diffxToMax / diffX - 1) + rangeY.Min
        If yLimited Then result = rangeY.CC(result)

        Return result
    End Function
End Class
End Namespace
