Namespace Structures
''' <summary>
''' Range Struct with Min;Max; and functions
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.ComponentModel.TypeConverter(GetType(RangeConverter))> _
Public Structure Range

    ''' <summary>
    ''' Gets/Sets the Range Maximum
    ''' </summary>
    Public Max As Integer
    ''' <summary>
    ''' Gets/Sets the Range Minimum
    ''' </summary>
    Public Min As Integer

    ''' <summary>
    ''' Gets or sets the Minimum
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>Sets or returns the current minimum</remarks>
    Public Property myMin() As Integer
        Get
            ' myMin and myMax read and write the same fields as Min and Max.
            Return Min
        End Get
        Set(ByVal value As Integer)
            Min = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Maximum
    ''' </summary>
    ''' <remarks>Sets or returns the current maximum</remarks>
    Public Property myMax() As Integer
        Get
            Return Max
        End Get
        Set(ByVal value As Integer)
            Max = value
        End Set
    End Property

    ''' <summary>
    ''' Initializes new range data
    ''' </summary>
    ''' <param name="min">Min value</param>
    ''' <param name="max">Max value</param>
    Public Sub New(ByVal min As Integer, ByVal max As Integer)
        ' Order is not enforced. Min may exceed Max, and Contains, CC, Intersect and Outersect
        ' handle such reversed ranges.
        Me.Max = max
        Me.Min = min
    End Sub

    ''' <summary>
    ''' Returns a RangeF struct with the same values as Range
    ''' </summary>
    Public ReadOnly Property RoundF() As RangeF
        Get
            ' Only converts to RangeF; the integer values carry over exactly.
            Return New RangeF(Min, Max)
        End Get
    End Property

    ''' <summary>
    ''' Increases range by value amounts
    ''' </summary>
    ''' <param name="value">Increase by</param>
    Public Function Add(ByVal value As Integer) As Range
        ' The mutating methods change this instance and return the new value. Called on a copy,
        ' such as a property result, they change only the copy. Add(value) and Shift(value) act
        ' the same.
        Me.Max += value
        Me.Min += value
        Return Me
    End Function

    ''' <summary>
    ''' Increases range by another range setting values(min,min) (max,max)
    ''' </summary>
    ''' <param name="range">Increase by</param>
    Public Function Add(ByVal range As Range) As Range
        ' Bounds are added pairwise, so (0,10).Add((2,5)) gives (2,15).
        Me.Max += range.Max
        Me.Min += range.Min
        Return Me
    End Function


    ''' <summary>
    ''' Reduces range by value amounts
    ''' </summary>
    ''' <param name="value">Decrease by</param>
    Public Function Subtract(ByVal value As Integer) As Range
        Me.Max -= value
        Me.Min -= value
        Return Me
    End Function

    ''' <summary>
    ''' Reduces range by another range setting values(min,min) (max,max)
    ''' </summary>
    ''' <param name="range">Decrease by</param>
    Public Function Subtract(ByVal range As Range) As Range
        ' Bounds are subtracted pairwise, so (0,10).Subtract((2,5)) gives (-2,5).
        Me.Max -= range.Max
        Me.Min -= range.Min
        Return Me
    End Function

    ''' <summary>
    ''' Widens range by value on both sides
    ''' </summary>
    ''' <param name="value">Widen by</param>
    Public Function Spread(ByVal value As Integer) As Range
        ' (0,10).Spread(3) gives (-3,13). On a reversed range it narrows instead.
        Me.Max += value
        Me.Min -= value
        Return Me
    End Function

    ''' <summary>
    ''' Narrows range by value on both sides
    ''' </summary>
    ''' <param name="value">Narrow by</param>
    Public Function Shrink(ByVal value As Integer) As Range
        ' Shrinking by more than half the width reverses the range, so (0,10).Shrink(6) gives
        ' (6,4).
        Me.Max -= value
        Me.Min += value
        Return Me
    End Function

    ''' <summary>
    ''' Shifts range by value amounts
    ''' </summary>
    ''' <param name="value">Shift by</param>
    Public Function Shift(ByVal value As Integer) As Range
        Me.Max += value
        Me.Min += value
        Return Me
    End Function


    ''' <summary>
    ''' Tests if a value reached or exceeded one of the range limits
    ''' </summary>
    ''' <param name="value">The value to compare</param>
    ''' <returns>True if at or beyond a limit</returns>
    Public Function Critical(ByVal value As Integer) As Boolean
        ' Both limits count as critical. On a reversed range every value is critical.
        Return value >= Max OrElse value <= Min
    End Function

    ''' <summary>
    ''' Union between two ranges
    ''' </summary>
    ''' <param name="range">Range to add</param>
    ''' <returns>newRange</returns>
    Public Function Outersect(ByVal range As Range) As Range
        ' Both ranges are made ascending, the lowest Min and highest Max are taken, and then this
        ' range's orientation is restored. Any gap is covered, so (0,5) with (8,12) gives (0,12).
        Dim flagReversed As Boolean = (Diff() < 0)
        If flagReversed Then Reverse()
        ' range is a ByVal structure copy, so reversing it leaves the caller's value alone.
        If range.Diff() < 0 Then range.Reverse()
        Dim newMin As Integer = If(Me.Min < range.Min, Me.Min, range.Min)
        Dim newMax As Integer = If(Me.Max > range.Max, Me.Max, range.Max)
        If flagReversed Then
            Me.Max = newMin
            Me.Min = newMax
        Else
            Me.Min = newMin
            Me.Max = newMax
        End If
        Return Me
    End Function

    ''' <summary>
    ''' Intersection between two ranges
    ''' </summary>
    ''' <param name="range">Range to check</param>
    ''' <returns>newRange</returns>
    Public Function Intersect(ByVal range As Range) As Range
        Dim flagReversed As Boolean = (Diff() < 0)
        If flagReversed Then Reverse()
        If range.Diff() < 0 Then range.Reverse()
        Dim newMin, newMax As Integer
        ' AndAlso binds tighter than OrElse. Disjoint ranges give (0,0), since Nothing is 0 for
        ' Integer. For example, (0,5) and (3,10) give (3,5).
        If Me.Min < range.Min AndAlso Me.Max < range.Min OrElse Me.Min > range.Max AndAlso Me.Max > range.Max Then
            newMax = Nothing
            newMin = Nothing
        Else
            If Me.Min > range.Min Then
                newMin = Me.Min
            Else
                newMin = range.Min
            End If
            If Me.Max < range.Max Then
                newMax = Me.Max
            Else
                newMax = range.Max
            End If
        End If
        If flagReversed Then
            Me.Max = newMin
            Me.Min = newMax
        Else
            Me.Min = newMin
            Me.Max = newMax
        End If
        Return Me
    End Function

    ''' <summary>
    ''' function describes a feature of a value in relation to the current range
    ''' </summary>
    ''' <param name="value">Value to check</param>
    ''' <returns>Value correction</returns>
    Public Function CC(ByVal value As Integer) As Integer
        ' Clamps value into the range in either orientation. (0,10).CC(15) gives 10, (10,0).CC(-3)
        ' gives 0, and a zero-width range always gives Min.
        Dim rb As Integer = Diff()
        If rb = 0 Then
            value = Min
        ElseIf rb > 0 Then
            If value > Max Then
                value = Max
                Return value
            ElseIf value < Min Then
                value = Min
                Return value
            End If
        ElseIf rb < 0 Then
            If value > Min Then
                value = Min
                Return value
            ElseIf value < Max Then
                value = Max
                Return value
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reverses Min and Max
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Reverse() As Range
        Dim V As Integer = Max
        Max = Min
        Min = V
        Return Me
    End Function

    ''' <summary>
    ''' Tests if a value reached/exceeded the Maximum
    ''' </summary>
    ''' <param name="value">value to test</param>
    ''' <returns>True if exceeded maximum</returns>
    Public Function MaxCritical(ByVal value As Integer) As Boolean
        Return value >= Max
    End Function

    ''' <summary>
    ''' Tests if a value exceeded the Maximum
    ''' </summary>
    ''' <param name="value">value to test</param>
    ''' <returns>True if exceeded maximum</returns>
    Public Function MaxExceeded(ByVal value As Integer) As Boolean
        Return value > Max
    End Function

    ''' <summary>
    ''' Tests if a value reached/exceeded the Minimum
    ''' </summary>
    ''' <param name="value">value to test</param>
    ''' <returns>True if exceeded minimum</returns>
    Public Function MinCritical(ByVal value As Integer) As Boolean
        Return value <= Min
    End Function

    ''' <summary>
    ''' Tests if a value exceeded the Minimum
    ''' </summary>
    ''' <param name="value">value to test</param>
    ''' <returns>True if exceeded minimum</returns>
    Public Function MinExceeded(ByVal value As Integer) As Boolean
        Return value < Min
    End Function

    ''' <summary>
    ''' Returns the difference of max-min
    ''' </summary>
    Public Function Diff() As Integer
        Return (Max - Min)
    End Function

    ''' <summary>
    ''' tests if the range contains a value
    ''' </summary>
    ''' <param name="value">Value to test</param>
    ''' <returns>If condition is true returns a boolean value True, otherwise False.</returns>
    Public Function Contains(ByVal value As Integer) As Boolean
        ' Both ends are inclusive. A zero-width range takes the else branch and contains only its
        ' single value.
        If Diff() > 0 Then
            Return Min <= value AndAlso value <= Max
        Else
            Return Max <= value AndAlso value <= Min
        End If
    End Function

    ''' <summary>
    ''' Tests if the range contains another range
    ''' </summary>
    ''' <param name="range">Range to test</param>
    ''' <returns>If condition is true returns a boolean value True, otherwise False.</returns>
    Public Function Contains(ByVal range As Range) As Boolean
        Return Contains(range.Min, range.Max)
    End Function

    ''' <summary>
    ''' Tests if the range contains another range
    ''' </summary>
    ''' <param name="min">Minimium of range to test</param>
    ''' <param name="max">Maximum of range to test</param>
    ''' <returns>If condition is true returns a boolean value True, otherwise False.</returns>
    Public Function Contains(ByVal min As Integer, ByVal max As Integer) As Boolean
        ' Both ranges must have the same orientation and non-zero width, and both ends are
        ' inclusive. (0,10) contains (0,10) but not (2,2).
        If Diff() > 0 Then
            Return Me.Max > Me.Min AndAlso max > min AndAlso min >= Me.Min AndAlso
                    min < Me.Max AndAlso max > Me.Min AndAlso Not max > Me.Max
        ElseIf Diff() < 0 Then
            Return Me.Min > Me.Max AndAlso min > max AndAlso min <= Me.Min AndAlso
                    min > Me.Max AndAlso max < Me.Min AndAlso Not max < Me.Max
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a String that represents the current Object.
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        Return (String.Format("Min={0}, Max={1}, diff={2}", Min, Max, diff()))
    End Function
    ''' <summary>
    ''' implements addition to class Range
    ''' </summary>
    ''' <param name="range1">left range</param>
    ''' <param name="range2">right range</param>
    Public Shared Operator +(ByVal range1 As Range, ByVal range2 As Range) As Range
        ' Operators return new ranges and leave their operands unchanged.
        Return New Range(range1.Min + range2.Min, range1.Max + range2.Max)
    End Operator
    ''' <summary>
    ''' implements subtraction to class Range
    ''' </summary>
    ''' <param name="range1">left range</param>
    ''' <param name="range2">right range</param>
    Public Shared Operator -(ByVal range1 As Range, ByVal range2 As Range) As Range
        Return New Range(range1.Min - range2.Min, range1.Max - range2.Max)
    End Operator
    ''' <summary>
    ''' implements multiplication to class Range
    ''' </summary>
    ''' <param name="value">left value</param>
    ''' <param name="range">right range</param>
    Public Shared Operator *(ByVal value As Single, ByVal range As Range) As Range
        ' The Single product is converted back to Integer with banker's rounding, so 0.5 * (3,5)
        ' gives (2,2).
        Return New Range(value * range.Min, value * range.Max)
    End Operator
    ''' <summary>
    ''' implements multiplication to class Range
    ''' </summary>
    ''' <param name="range">left value</param>
    ''' <param name="value">right value</param>
    Public Shared Operator *(ByVal range As Range, ByVal value As Single) As Range
        Return New Range(value * range.Min, value * range.Max)
    End Operator
    ''' <summary>
    ''' implements multiplication to class Range
    ''' </summary>
    ''' <param name="value">left value</param>
    ''' <param name="range">right range</param>
    Public Shared Operator *(ByVal value As Integer, ByVal range As Range) As Range
        Return New Range(value * range.Min, value * range.Max)
    End Operator
    ''' <summary>
    ''' implements multiplication to class Range
    ''' </summary>
    ''' <param name="range">left value</param>
    ''' <param name="value">right value</param>
    Public Shared Operator *(ByVal range As Range, ByVal value As Integer) As Range
        Return New Range(value * range.Min, value * range.Max)
    End Operator
    ''' <summary>
    ''' implements division to class Range
    ''' </summary>
    ''' <param name="value">left value</param>
    ''' <param name="range">right range</param>
    Public Shared Operator /(ByVal value As Integer, ByVal range As Range) As Range
        ' / yields a Double that is rounded back to Integer. A zero divisor gives Infinity, and
        ' that conversion throws OverflowException.
        Return New Range(value / range.Min, value / range.Max)
    End Operator
    ''' <summary>
    ''' implements division to class Range
    ''' </summary>
    ''' <param name="range">left value</param>
    ''' <param name="value">right value</param>
    Public Shared Operator /(ByVal range As Range, ByVal value As Integer) As Range
        ' For example, (3,7) / 2 gives (2,4), since 1.5 rounds to 2 and 3.5 rounds to 4.
        Return New Range(range.Min / value, range.Max / value)
    End Operator

    ''' <summary>
    ''' implements equality to class Range
    ''' </summary>
    ''' <param name="range1">left range</param>
    ''' <param name="range2">right range</param>
    Public Shared Operator =(ByVal range1 As Range, ByVal range2 As Range) As Boolean
        ' Orientation matters, so (0,10) is not equal to (10,0).
        Return range1.Min = range2.Min AndAlso range1.Max = range2.Max
    End Operator
    ''' <summary>
    ''' implements not equality to class Range
    ''' </summary>
    ''' <param name="range1">left range</param>
    ''' <param name="range2">right range</param>
    Public Shared Operator <>(ByVal range1 As Range, ByVal range2 As Range) As Boolean
        Return Not range1 = range2
    End Operator

End Structure
End Namespace
