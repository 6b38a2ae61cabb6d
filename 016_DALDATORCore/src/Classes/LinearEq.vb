' Maps x linearly from the span rangeX onto rangeY, giving the y at the same relative position.
' Range arguments become RangeF through RoundF. They, like the shorter overloads, end in the
' six-argument RangeF overload, with the class constants filling in any options left out. That
' overload screens out zero-width spans, picks a slope helper by the sign of rangeY.Diff, and
' rounds last. No state is kept between calls.
Namespace Classes
Public Class LinearEq

#Region "CONST, ENUMS"
    Private Const default_ylimited As Boolean = False
    ''' <summary>
    ''' -1 means no rounding, because GetY only calls Math.Round when digits is 0 or more.
    ''' </summary>
    Private Const default_digits As Integer = -1
    Private Const default_mode As MidpointRounding = MidpointRounding.ToEven
#End Region

    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.Range, ByVal rangeY As Structures.Range) As Double
        Return GetY(x, rangeX, rangeY, default_ylimited)
    End Function
    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.Range, ByVal rangeY As Structures.Range, ByVal yLimited As Boolean) As Double
        Return GetY(x, rangeX, rangeY, yLimited, default_digits, default_mode)
    End Function
    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.Range, ByVal rangeY As Structures.Range, ByVal yLimited As Boolean, ByVal digits As Integer, ByVal mode As MidpointRounding) As Double
        Return GetY(x, rangeX.RoundF, rangeY.RoundF, yLimited, digits, mode)
    End Function
    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.RangeF, ByVal rangeY As Structures.RangeF) As Double
        Return GetY(x, rangeX, rangeY, default_ylimited)
    End Function
    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.RangeF, ByVal rangeY As Structures.RangeF, ByVal yLimited As Boolean) As Double
        Return GetY(x, rangeX, rangeY, yLimited, default_digits, default_mode)
    End Function
    Public Function GetY(ByVal x As Double, ByVal rangeX As Structures.RangeF, ByVal rangeY As Structures.RangeF, ByVal yLimited As Boolean, ByVal digits As Integer, ByVal mode As MidpointRounding) As Double
        ' A flat y span or a zero-width x span returns rangeY.Min at once and skips the rounding
        ' step. The x check also keeps the helpers from dividing by a zero dx.
        If rangeY.Diff = 0 Then Return rangeY.Min
        If rangeX.Diff = 0 Then Return rangeY.Min
        Dim result As Double = 0
        If rangeY.Diff > 0 Then
            result = Me.GetY_PosSlope(x, rangeX, rangeY, yLimited)
        ElseIf rangeY.Diff < 0 Then
            result = Me.GetY_NegSlope(x, rangeX, rangeY, yLimited)
        End If
        ' Math.Round accepts digits from 0 to 15 and throws ArgumentOutOfRangeException above
        ' that.
        If digits > -1 Then result = Math.Round(result, digits, mode)
        Return result
    End Function
    Protected Function GetY_PosSlope(ByVal x As Double, ByVal rangeX As Structures.RangeF, ByVal rangeY As Structures.RangeF, ByVal yLimited As Boolean) As Double
        Dim dx As Double = rangeX.Diff
        Dim scX As Double = x - rangeX.Min 'scaled x = actual value scaled to x start
        ' Example: x span 0..10, y span 100..200 and x=5 give 5*(100/10)+100 = 150. An x outside
        ' the span gives a y outside it before any yLimited step.
        Dim result As Double = (scX * (rangeY.Diff / dx)) + rangeY.Min
        If yLimited Then result = rangeY.CC(result) 'limit y to rangeY
        Return result
    End Function
    Protected Function GetY_NegSlope(ByVal x As Double, ByVal rangeX As Structures.RangeF, ByVal rangeY As Structures.RangeF, ByVal yLimited As Boolean) As Double
        Dim dx As Double = rangeX.Diff
        Dim scX As Double = x - rangeX.Min 'scaled x = actual value scaled to x start
        rangeY.Reverse()
        ' The formula is written for rangeY after Reverse. With Min=100 and Max=200 afterwards and
        ' an x span of 0..10, x=0 gives -100*(0-1)+100 = 200 and x=10 gives 100, so y falls as x
        ' rises.
        Dim result As Double = -rangeY.Diff * (scX / dx - 1) + rangeY.Min
        If yLimited Then result = rangeY.CC(result) 'limit y to rangeY
        Return result
    End Function

End Class
End Namespace
