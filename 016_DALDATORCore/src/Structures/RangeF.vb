' Describes a span of Double values by two bounds whose order gives its direction. It offers
' arithmetic, clipping, containment and set operations that keep that direction. Most instance
' methods change the structure in place and then return it; because it is a value type, calling
' them on a copy leaves the original untouched. Intersect, Outersect and CC read direction from
' the sign of Diff. RangeConverterF lets design-time tools edit a value and parses the text
' produced by ToString back into a RangeF.
Imports System.ComponentModel

Namespace Structures
''' <summary>
''' The direction rule is the same as for Range: Max below Min is a descending range.
''' </summary>
<TypeConverter(GetType(RangeConverterF)), DebuggerNonUserCodeAttribute(), DebuggerDisplay("{ToString}")> _
Public Structure RangeF

    ''' <summary>
    ''' Plain fields with no check on their order, so Max may be set below Min; that ordering is
    ''' what marks a descending range.
    ''' </summary>
    Public Max As Double
    Public Min As Double

    ''' <summary>
    ''' The getter rounds half to even (2.5 gives 2, 3.5 gives 4). The setter takes whole numbers
    ''' only.
    ''' </summary>
    Public Property myMin() As Integer
        Get
            ' A bound outside the Integer range throws OverflowException here.
            Return CInt(Me.Min)
        End Get
        Set(ByVal value As Integer)
            Me.Min = value
        End Set
    End Property
    Public Property myMax() As Integer
        Get
            Return CInt(Me.Max)
        End Get
        Set(ByVal value As Integer)
            Me.Max = value
        End Set
    End Property

    ''' <summary>
    ''' CInt rounds half to even, so (0.5,2.5) gives (0,2). Bounds outside the Integer range throw
    ''' OverflowException.
    ''' </summary>
    Public ReadOnly Property Round() As Range
        Get
            Return New Range(CInt(Me.Min), CInt(Me.Max))
        End Get
    End Property

    ''' <summary>
    ''' Arguments come min first, then max, which is the order ConvertFrom and the operators use;
    ''' passing a larger min builds a descending range.
    ''' </summary>
    Public Sub New(ByVal min As Double, ByVal max As Double)
        Me.Max = max
        Me.Min = min
    End Sub

    ''' <summary>
    ''' Each method changes this instance and returns the changed copy, as in Range.
    ''' </summary>
    Public Function Add(ByVal value As Double) As RangeF
        Me.Max += value
        Me.Min += value
        Return Me
    End Function
    ''' <summary>
    ''' Adds bounds pairwise, so (0,1) plus (2,5) gives (2,6); the + operator gives the same result
    ''' without changing either operand.
    ''' </summary>
    Public Function Add(ByVal range As RangeF) As RangeF
        Me.Max += range.Max
        Me.Min += range.Min
        Return Me
    End Function
    Public Function Subtract(ByVal value As Double) As RangeF
        Me.Max -= value
        Me.Min -= value
        Return Me
    End Function
    ''' <summary>
    ''' Subtracts pairwise and can flip direction: (0,1) minus (2,5) gives Min=-2, Max=-4, a
    ''' descending range.
    ''' </summary>
    Public Function Subtract(ByVal range As RangeF) As RangeF
        Me.Max -= range.Max
        Me.Min -= range.Min
        Return Me
    End Function


    ''' <summary>
    ''' Moves the bounds apart only in ascending terms; on a descending range with Min=10 and Max=0,
    ''' Spread(1) gives Min=9 and Max=1, so it narrows it.
    ''' </summary>
    Public Function Spread(ByVal value As Double) As RangeF
        Me.Max += value
        Me.Min -= value
        Return Me
    End Function
    ''' <summary>
    ''' Shrinking past half the width reverses direction: (0,10) with Shrink(6) gives Min=6 and
    ''' Max=4.
    ''' </summary>
    Public Function Shrink(ByVal value As Double) As RangeF
        Me.Max -= value
        Me.Min += value
        Return Me
    End Function
    ''' <summary>
    ''' Identical in effect to Add(Double).
    ''' </summary>
    Public Function Shift(ByVal value As Double) As RangeF
        Me.Max += value  'shift 
        Me.Min += value  'shift
        Return Me
    End Function

    ''' <summary>
    ''' Boundaries count as critical. The test ignores direction: with Max below Min, every value
    ''' meets one of the two conditions, so the result is True.
    ''' </summary>
    Public Function Critical(ByVal value As Double) As Boolean
        Return (value >= Me.Max OrElse value <= Me.Min)
    End Function
    ''' <summary>
    ''' Example: (0,1.5) with (1,3) gives (0,3).
    ''' </summary>
    Public Function Outersect(ByVal range As RangeF) As RangeF
        ' Only this instance's direction decides the result's direction; the argument is a copy,
        ' so reversing it below does not reach the caller.
        Dim desc As Boolean = (Me.Diff < 0)
        If desc Then Me.Reverse()
        If range.Diff < 0 Then range.Reverse()
        Dim minVal As Double
        If Me.Min < range.Min Then
            minVal = Me.Min
        Else
            minVal = range.Min
        End If
        Dim maxVal As Double
        If Me.Max > range.Max Then
            maxVal = Me.Max
        Else
            maxVal = range.Max
        End If
        ' A descending instance gets the larger bound in Min: Min=3, Max=1 with (2,5) gives Min=5,
        ' Max=1.
        If desc Then
            Me.Max = minVal
            Me.Min = maxVal
        Else
            Me.Min = minVal
            Me.Max = maxVal
        End If
        Return Me
    End Function
    ''' <summary>
    ''' Disjoint ranges give (0,0). Example: (0.5,2) with (1,3) gives (1,2).
    ''' </summary>
    Public Function Intersect(ByVal range As RangeF) As RangeF
        Dim desc As Boolean = (Me.Diff < 0)
        If desc Then Me.Reverse()
        If range.Diff < 0 Then range.Reverse()

        Dim maxVal As Double = 0
        Dim minVal As Double = 0

        ' Both tests use strict comparisons, so ranges that only touch fall through to the overlap
        ' branch and give a zero-width result: (0,1) with (1,2) gives (1,1).
        If Me.Min < range.Min AndAlso Me.Max < range.Min Then

            '                 Me.Min----Me.Max
            'range.Min---range.Max

        ElseIf Me.Min > range.Max AndAlso Me.Max > range.Max Then

            'Me.Min----Me.Max
            '                 range.Min---range.Max

        Else

            ' Takes the larger of the two lower bounds and the smaller of the two upper bounds.
            If Me.Min > range.Min Then
                minVal = Me.Min
            Else
                minVal = range.Min
            End If

            If Me.Max < range.Max Then
                maxVal = Me.Max
            Else
                maxVal = range.Max
            End If

        End If

        ' Restores the direction the same way Outersect does, so a descending instance stays
        ' descending.
        If desc Then
            Me.Max = minVal
            Me.Min = maxVal
        Else
            Me.Min = minVal
            Me.Max = maxVal
        End If

        Return Me
    End Function

    ''' <summary>
    ''' Unlike Range.CC, a zero-width range returns the value unchanged. GetY returns before
    ''' reaching this with zero width.
    ''' </summary>
    Public Function CC(ByVal value As Double) As Double 'value cropped to range
        Dim delta As Double = Me.Diff
        ' For a descending range the limits swap roles: with Min=5 and Max=1, a value of 7 becomes
        ' 5 and -2 becomes 1.
        If delta > 0 Then
            If value > Me.Max Then value = Me.Max : Return value
            If value < Me.Min Then value = Me.Min : Return value
        ElseIf delta < 0 Then
            If value > Me.Min Then value = Me.Min : Return value
            If value < Me.Max Then value = Me.Max : Return value
        End If
        Return value
    End Function
    ''' <summary>
    ''' Returns Me after swapping, so Intersect and Outersect can call it for its effect alone and
    ''' ignore the result.
    ''' </summary>
    Public Function Reverse() As RangeF 'min->max, max->min
        Dim val As Double = Me.Max
        Me.Max = Me.Min
        Me.Min = val
        Return Me
    End Function

#Region "VALUE LIMIT"
    ''' <summary>
    ''' The Critical checks include the bound and the Exceeded checks exclude it: with Max=10, a
    ''' value of 10 is critical but not exceeded.
    ''' </summary>
    Public Function MaxCritical(ByVal value As Double) As Boolean
        Return (value >= Me.Max)
    End Function
    Public Function MaxExceeded(ByVal value As Double) As Boolean
        Return (value > Me.Max)
    End Function
    Public Function MinCritical(ByVal value As Double) As Boolean
        Return (value <= Me.Min)
    End Function
    Public Function MinExceeded(ByVal value As Double) As Boolean
        Return (value < Me.Min)
    End Function
#End Region

    ''' <summary>
    ''' The sign gives direction: positive means ascending, negative means descending, and zero
    ''' means a single point.
    ''' </summary>
    Public Function Diff() As Double
        Return Me.Max - Me.Min
    End Function
    Public Function Contains(ByVal value As Double) As Boolean
        ' The Else branch also covers zero width, so a range with Min=Max=2 contains only 2.
        If Me.Diff > 0 Then
            Return (value >= Me.Min AndAlso value <= Me.Max)
        Else
            Return (value >= Me.Max AndAlso value <= Me.Min)
        End If
    End Function
    Public Function Contains(ByVal range As RangeF) As Boolean
        ' Passes the argument's Min and then its Max, so the inner range must run in the same
        ' direction as this one.
        Return Me.Contains(range.Min, range.Max)
    End Function
    ''' <summary>
    ''' The rules match Range.Contains: same direction, a non-empty inner span, and nothing inside a
    ''' zero-width range. All comparisons are exact.
    ''' </summary>
    Public Function Contains(ByVal min As Double, ByVal max As Double) As Boolean

        ' With (0,10), the pairs (0,10) and (2,5) are contained. The pair (5,5) is not, since its
        ' width is zero, and (10,0) is not, since it is descending.
        If Me.Diff > 0 Then
            If Me.Max > Me.Min AndAlso max > min AndAlso _
                min >= Me.Min AndAlso min < Me.Max AndAlso _
                max > Me.Min AndAlso max <= Me.Max Then
                Return True
            Else
                Return False
            End If
        ElseIf Me.Diff < 0 Then
            If Me.Min > Me.Max AndAlso min > max AndAlso _
                min <= Me.Min AndAlso min > Me.Max AndAlso _
                max < Me.Min AndAlso max >= Me.Max Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' ConvertFrom splits this text on comma-space and reads what follows each '=' as Min and then
    ''' Max, so this format and order must stay in step with it. The numbers use the current
    ''' culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("Min={0}, Max={1}, diff={2}", Me.Min, Me.Max, Me.Diff)
    End Function

    Public Shared Operator +(ByVal range1 As RangeF, ByVal range2 As RangeF) As RangeF
        Return New RangeF(range1.Min + range2.Min, range1.Max + range2.Max)
    End Operator
    Public Shared Operator -(ByVal range1 As RangeF, ByVal range2 As RangeF) As RangeF
        Return New RangeF(range1.Min - range2.Min, range1.Max - range2.Max)
    End Operator

    ''' <summary>
    ''' A negative factor swaps the bound order: -1 times (1,2) gives Min=-1 and Max=-2, a
    ''' descending range.
    ''' </summary>
    Public Shared Operator *(ByVal value As Double, ByVal range As RangeF) As RangeF
        Return New RangeF(value * range.Min, value * range.Max)
    End Operator
    Public Shared Operator *(ByVal range As RangeF, ByVal value As Double) As RangeF
        Return New RangeF(value * range.Min, value * range.Max)
    End Operator

    ''' <summary>
    ''' A zero bound gives infinity or NaN here, not an exception.
    ''' </summary>
    Public Shared Operator /(ByVal value As Double, ByVal range As RangeF) As RangeF
        ' Divides the value by each bound; for positive bounds this reverses direction: 4 / (1,2)
        ' gives Min=4 and Max=2.
        Return New RangeF(value / range.Min, value / range.Max)
    End Operator
    Public Shared Operator /(ByVal range As RangeF, ByVal value As Double) As RangeF
        Return New RangeF(range.Min / value, range.Max / value)
    End Operator

    ''' <summary>
    ''' Doubles are compared exactly; 0.1+0.2 and 0.3 differ, so computed ends may not compare
    ''' equal.
    ''' </summary>
    Public Shared Operator =(ByVal range1 As RangeF, ByVal range2 As RangeF) As Boolean
        Return (range1.Min = range2.Min AndAlso range1.Max = range2.Max)
    End Operator
    Public Shared Operator <>(ByVal range1 As RangeF, ByVal range2 As RangeF) As Boolean
        Return Not (range1 = range2)
    End Operator

End Structure

''' <summary>
''' This is an expandable converter, so a property grid lists the public properties (myMin, myMax,
''' RoundF) as sub-entries.
''' </summary>
Public Class RangeConverterF
    Inherits ComponentModel.ExpandableObjectConverter
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Lets text typed into a property grid be parsed through ConvertFrom.
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(RangeF) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overrides Function ConvertTo(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(Integer) AndAlso TypeOf value Is RangeF Then
            Dim r As RangeF = DirectCast(value, RangeF)
            r.ToString()
        End If
        ' A RangeF asked to become a RangeF is returned unchanged; other targets, including
        ' String, go to the base converter.
        If destinationType Is GetType(RangeF) AndAlso TypeOf value Is RangeF Then Return value
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        ' An Integer is returned as it is, not turned into a RangeF.
        If TypeOf value Is Integer Then Return value
        If TypeOf value Is String Then
            ' Splitting on comma-space, not on a lone comma, keeps a decimal comma inside a number
            ' intact: "Min=1,5, Max=2" splits into two parts. Parts beyond the second, such as
            ' diff, are ignored.
            Dim parts() As String = DirectCast(value, String).Split(New String() {", "}, StringSplitOptions.None)
            If parts.Length >= 2 Then
                ' If a part has no '=', IndexOf gives -1 and the whole part is parsed. Text that
                ' is not a number makes Double.Parse throw FormatException, and a Nothing culture
                ' means the current culture is used.
                Return New RangeF(Double.Parse(parts(0).Substring(parts(0).IndexOf("="c) + 1), culture), _
                                  Double.Parse(parts(1).Substring(parts(1).IndexOf("="c) + 1), culture))
            End If
        End If
        ' Strings with fewer than two parts, and values of other types, go to the base converter.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
End Class
End Namespace
