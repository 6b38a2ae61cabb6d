' Holds a pair of Double bounds that may be stored reversed (Min greater than Max). `Outersect`,
' `Intersect`, `CC` and `Contains` honor that orientation by normalizing internally and then
' restoring or mirroring it. The mutating helpers (`Add`, `Subtract`, `Spread`, `Shrink`, `Shift`,
' `Reverse`) change the structure in place and return a copy of the result, while the shared
' operators build a new `RangeF` element by element. `myMin`, `myMax` and `Round` give integer
' views through `CInt`.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace Structures

    <TypeConverter(GetType(RangeConverterF))>
    <DebuggerDisplay("{ToString}")>
    <StructLayout(LayoutKind.Sequential)>
    <DebuggerNonUserCode()>
    Public Structure RangeF
        Public Max As Double
        Public Min As Double


        ''' <summary>
        ''' `CInt` rounds half to even, so Min=2.5 reads as 2 and 3.5 as 4; the setter stores the
        ''' integer as a Double.
        ''' </summary>
        Public Property myMin As Integer
            Get
                Return CInt(Min)
            End Get
            Set(ByVal Value As Integer)
                Min = Value
            End Set
        End Property

        Public Property myMax As Integer
            Get
                Return CInt(Max)
            End Get
            Set(ByVal Value As Integer)
                Max = Value
            End Set
        End Property

        Sub New(ByVal min As Double, ByVal max As Double)
            Me.Max = max
            Me.Min = min

        End Sub

        Public ReadOnly Property Round() As Range
            Get
                Return New Range(CInt(Min), CInt(Max))
            End Get
        End Property

        ''' <summary>
        ''' Changes this structure in place. Called on a copy, such as a property's return value,
        ''' only that copy changes. The `RangeF` overload pairs Min with Min and Max with Max.
        ''' </summary>
        Public Function Add(ByVal value As Double) As RangeF

            Max += value
            Min += value

            Return Me

        End Function
        Public Function Add(ByVal range As RangeF) As RangeF

            Max += range.Max
            Min += range.Min

            Return Me

        End Function

        Public Function Subtract(ByVal value As Double) As RangeF

            Max -= value
            Min -= value

            Return Me

        End Function
        Public Function Subtract(ByVal range As RangeF) As RangeF

            Max -= range.Max
            Min -= range.Min

            Return Me

        End Function

        ''' <summary>
        ''' Widens both ends, e.g. 2..8 with `Spread(1)` gives 1..9. On a reversed range the same
        ''' call narrows it.
        ''' </summary>
        Public Function Spread(ByVal value As Double) As RangeF

            Max += value
            Min -= value

            Return Me

        End Function

        ''' <summary>
        ''' Shrinking by more than half the width swaps the order, e.g. 0..10 with `Shrink(6)` gives
        ''' Min=6, Max=4.
        ''' </summary>
        Public Function Shrink(ByVal value As Double) As RangeF

            Max -= value
            Min += value

            Return Me

        End Function
        Public Function Shift(ByVal value As Double) As RangeF

            Max += value
            Min += value

            Return Me

        End Function

        ''' <summary>
        ''' True on or outside either bound. Max and Min are used as stored, without normalizing
        ''' orientation.
        ''' </summary>
        Public Function Critical(ByVal value As Double) As Boolean

            Return (value >= Max) OrElse (value <= Min)

        End Function

        ' Outersect = "union"
        Public Function Outersect(ByVal range As RangeF) As RangeF

            ' Example: this is Min=10, Max=0 (reversed) and the argument is 5..15. That normalizes
            ' to 0..10, the hull is 0..15, and the reversed order is restored as Min=15, Max=0.
            Dim reversed As Boolean = Me.Diff() < 0.0
            If (reversed = True) Then Me.Reverse()

            ' The argument is a ByVal copy, so reversing it leaves the caller's value unchanged.
            If (range.Diff < 0.0) Then range.Reverse()

            Dim lower As Double = If(Me.Min < range.Min, Me.Min, range.Min)
            Dim higher As Double = If(Me.Max > range.Max, Me.Max, range.Max)

            If (reversed = True) Then
                Me.Max = lower
                Me.Min = higher
            Else
                Me.Min = lower
                Me.Max = higher
            End If

            Return Me

        End Function

        ' Intersect = "Schnittmenge"
        Public Function Intersect(ByVal range As RangeF) As RangeF

            Dim reversed As Boolean = Me.Diff() < 0.0
            If (reversed = True) Then Me.Reverse()

            If (range.Diff < 0.0) Then range.Reverse()

            Dim lower As Double
            Dim higher As Double

            ' Disjoint ranges collapse to 0..0. Touching ranges such as 0..10 and 10..20 are not
            ' disjoint and give 10..10; overlapping 0..10 and 5..15 give 5..10.
            If ((Me.Min < range.Min AndAlso Me.Max < range.Min) _
                OrElse (Me.Min > range.Max AndAlso Me.Max > range.Max)) Then
                higher = 0.0
                lower = 0.0
            Else
                lower = If(Me.Min > range.Min, Me.Min, range.Min)
                higher = If(Me.Max < range.Max, Me.Max, range.Max)

            End If

            If (reversed = True) Then
                Me.Max = lower
                Me.Min = higher
            Else
                Me.Min = lower
                Me.Max = higher
            End If

            Return Me

        End Function

        ' cc = cut to range
        Public Function CC(ByVal value As Double) As Double

            ' Clamps into the range, treating the larger bound as the upper limit. Example: 0..10
            ' turns 12 into 10; reversed Min=10, Max=0 turns 12 into 10 and -3 into 0. A
            ' zero-width range returns the value unchanged.
            Dim i As Double = Me.Diff
            If (i > 0.0) Then

                If (value > Me.Max) Then
                    value = Me.Max
                    Return value
                End If

                If (value < Me.Min) Then
                    value = Me.Min
                    Return value
                End If
            ElseIf (i < 0.0) Then

                If (value > Me.Min) Then
                    value = Me.Min
                    Return value
                End If

                If (value < Me.Max) Then
                    value = Me.Max
                    Return value
                End If

            End If

            Return value

        End Function

        Public Function Reverse() As RangeF

            Dim temp As Double = Max
            Max = Min
            Min = temp

            Return Me

        End Function

        ''' <summary>
        ''' The Critical checks include the bound itself, while the Exceeded checks do not; e.g.
        ''' with Max=10, 10 is critical but not exceeded.
        ''' </summary>
        Public Function MaxCritical(ByVal value As Double) As Boolean

            Return (value >= Max)

        End Function
        Public Function MaxExceeded(ByVal value As Double) As Boolean

            Return (value > Max)

        End Function

        Public Function MinCritical(ByVal value As Double) As Boolean

            Return (value <= Min)

        End Function
        Public Function MinExceeded(ByVal value As Double) As Boolean

            Return (value < Min)

        End Function

        ' Abstand, Range
        Public Function Diff() As Double

            Return Max - Min

        End Function

        ' enthält
        Public Function Contains(ByVal value As Double) As Boolean

            ' A zero-width range takes the else branch, so Min=Max=5 contains only 5.
            If (Me.Diff > 0.0) Then
                Return (Min <= value) AndAlso (value <= Max)
            Else
                Return (Max <= value) AndAlso (value <= Min)
            End If

        End Function
        Public Function Contains(ByVal range As RangeF) As Boolean

            Return Contains(range.Min, range.Max)

        End Function
        Public Function Contains(ByVal min As Double, ByVal max As Double) As Boolean

            ' The tested pair must share this range's orientation. Example with 0..10: (0,10) is
            ' True, (3,3) and (10,12) are False; a zero-width range contains no pair.
            If (Me.Diff > 0.0) Then

                Return ((Me.Max > Me.Min) AndAlso (max > min) _
                    AndAlso (min >= Me.Min) AndAlso (min < Me.Max) _
                    AndAlso (max > Me.Min) AndAlso (max <= Me.Max))

            ElseIf (Me.Diff < 0.0) Then

                Return ((Me.Min > Me.Max) AndAlso (min > max) _
                        AndAlso (min <= Me.Min) AndAlso (min > Me.Max) _
                        AndAlso (max < Me.Min) AndAlso (max >= Me.Max))

            Else

                Return False

            End If

        End Function

        Overrides Function ToString() As String

            Return String.Format("Min={0}, Max={1}, diff={2}", Min, Max, Diff)

        End Function

        Shared Operator +(ByVal range1 As RangeF, ByVal range2 As RangeF) As RangeF
            Return New RangeF(range1.Min + range2.Min, range1.Max + range2.Max)
        End Operator


        Shared Operator -(ByVal range1 As RangeF, ByVal range2 As RangeF) As RangeF
            Return New RangeF(range1.Min - range2.Min, range1.Max - range2.Max)
        End Operator


        Shared Operator *(ByVal value As Double, ByVal range As RangeF) As RangeF
            Return New RangeF(value * range.Min, value * range.Max)
        End Operator


        Shared Operator *(ByVal range As RangeF, ByVal value As Double) As RangeF
            Return New RangeF(value * range.Min, value * range.Max)
        End Operator


        ''' <summary>
        ''' Divides the value by each bound, so a zero bound yields an infinite or NaN result under
        ''' Double arithmetic.
        ''' </summary>
        Shared Operator /(ByVal value As Double, ByVal range As RangeF) As RangeF
            Return New RangeF(value / range.Min, value / range.Max)
        End Operator


        Shared Operator /(ByVal range As RangeF, ByVal value As Double) As RangeF
            Return New RangeF(range.Min / value, range.Max / value)
        End Operator

        ''' <summary>
        ''' Exact floating-point comparison that respects orientation, so 0..10 differs from the
        ''' reversed 10..0.
        ''' </summary>
        Shared Operator =(ByVal range1 As RangeF, ByVal range2 As RangeF) As Boolean
            Return (range1.Min = range2.Min) _
                AndAlso (range1.Max = range2.Max)
        End Operator


        Shared Operator <>(ByVal range1 As RangeF, ByVal range2 As RangeF) As Boolean
            Return Not (range1 = range2)
        End Operator

    End Structure

End Namespace
